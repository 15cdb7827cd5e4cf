' Lets the user choose how a DimensionManager marks and keeps members with data, then runs that
' selection. The constructor fills the measure list, the properties read and write the controls
' directly, and OK copies the control values onto the manager before calling IntelliSelect and
' then Refresh. Cancel leaves the manager untouched.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Brinolin.GUI.Controls

Public Class frmIntelliSelect
    Inherits System.Windows.Forms.Form
    Dim _dimensionManager As GUI.OLAPControls.DimensionManager

    Public Sub New(ByVal dm As GUI.OLAPControls.DimensionManager, ByVal measures As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _dimensionManager = dm

        Dim strMeasure As String

        ' Each ArrayList entry is assigned to a String, which compiles only because Option Strict
        ' is off.
        For Each strMeasure In measures
            cmbMeasure.Items.Add(strMeasure)
        Next
        ' Appended last, so with an empty measures list this is the only choice.
        cmbMeasure.Items.Add("[Measures].DefaultMember")

        ' Index 0 is the first caller-supplied measure, or the default member if none were passed.
        cmbMeasure.SelectedIndex = 0
    End Sub

#Region " Custom code "

    Public Property KeepMembers() As Boolean
        Get
            KeepMembers = chkKeepMembers.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkKeepMembers.Checked = Value
        End Set
    End Property

    Public Property ColorMembers() As Boolean
        Get
            ColorMembers = chkColorMembers.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkColorMembers.Checked = Value
        End Set
    End Property

    Public Property MemberColor() As System.Drawing.Color
        Get
            ' The combo holds colour names, so the colour is rebuilt by name on each read.
            MemberColor = Color.FromName(CType(cmbColor.SelectedItem, String))
        End Get
        Set(ByVal Value As System.Drawing.Color)
            cmbColor.SelectedItem = Value.Name
        End Set
    End Property

    Public Property MeasureFilter() As String
        Get
            MeasureFilter = CStr(cmbMeasure.SelectedItem)
        End Get
        Set(ByVal Value As String)
            cmbMeasure.SelectedItem = Value
        End Set
    End Property

    Private Sub Save()
        Try
            _dimensionManager.MarkMembersWithData = chkColorMembers.Checked
            _dimensionManager.KeepMembersWithData = chkKeepMembers.Checked
            _dimensionManager.ColorMemberWithData = Color.FromName(CType(cmbColor.SelectedItem, String))
            _dimensionManager.IntelliSelectMeasure = CStr(cmbMeasure.SelectedItem)

            _dimensionManager.IntelliSelect()
            _dimensionManager.Refresh()
        Catch ex As Exception
            ' The error is handled and not rethrown, so cmdOK_Click still closes the form after a
            ' failed save.
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Save()
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#End Region

End Class
