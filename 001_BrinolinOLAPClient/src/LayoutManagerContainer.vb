Imports Brinolin.GUI.OLAPControls

''' <summary>
''' Holds the layout managers of the reports, the selected one in front, above two check boxes
''' for removing empty rows and columns. Either box raises RemoveEmptyChanged, also when set
''' from code.
''' </summary>
Public Class LayoutManagerContainer
    Inherits System.Windows.Forms.UserControl

    Public Event RemoveEmptyChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private pnlLayoutManagers As Panel
    Private WithEvents chkRemoveEmptyRows As CheckBox
    Private WithEvents chkRemoveEmptyCols As CheckBox

    Public Sub New()
        MyBase.New()
        pnlLayoutManagers = New Panel
        pnlLayoutManagers.Dock = DockStyle.Fill
        chkRemoveEmptyRows = New CheckBox
        chkRemoveEmptyRows.Text = "Remove empty rows"
        chkRemoveEmptyRows.Dock = DockStyle.Bottom
        chkRemoveEmptyCols = New CheckBox
        chkRemoveEmptyCols.Text = "Remove empty columns"
        chkRemoveEmptyCols.Dock = DockStyle.Bottom
        Me.Controls.AddRange(New Control() {pnlLayoutManagers, chkRemoveEmptyRows, chkRemoveEmptyCols})
    End Sub

    Public Sub AddLayoutManager(ByVal layoutManager As LayoutManager)
        pnlLayoutManagers.Controls.Add(layoutManager)
        layoutManager.BringToFront()
    End Sub

    Public Property RemoveEmptyRows() As Boolean
        Get
            Return chkRemoveEmptyRows.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkRemoveEmptyRows.Checked = Value
        End Set
    End Property

    Public Property RemoveEmptyCols() As Boolean
        Get
            Return chkRemoveEmptyCols.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkRemoveEmptyCols.Checked = Value
        End Set
    End Property

    Public Property RemoveEmptyRowsEnabled() As Boolean
        Get
            Return chkRemoveEmptyRows.Enabled
        End Get
        Set(ByVal Value As Boolean)
            chkRemoveEmptyRows.Enabled = Value
        End Set
    End Property

    Public Property RemoveEmptyColsEnabled() As Boolean
        Get
            Return chkRemoveEmptyCols.Enabled
        End Get
        Set(ByVal Value As Boolean)
            chkRemoveEmptyCols.Enabled = Value
        End Set
    End Property

    Private Sub chkRemoveEmpty_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRemoveEmptyRows.CheckedChanged, chkRemoveEmptyCols.CheckedChanged
        RaiseEvent RemoveEmptyChanged(Me, New System.EventArgs)
    End Sub

End Class
