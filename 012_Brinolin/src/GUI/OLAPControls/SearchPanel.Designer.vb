Namespace GUI.OLAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSearchText As System.Windows.Forms.TextBox
    Friend WithEvents picSearch As System.Windows.Forms.PictureBox
    Public WithEvents chkClearResult As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSearchAlt As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SearchPanel))
        Me.txtSearchText = New System.Windows.Forms.TextBox
        Me.picSearch = New System.Windows.Forms.PictureBox
        Me.cmbSearchAlt = New System.Windows.Forms.ComboBox
        Me.chkClearResult = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'txtSearchText
        '
        Me.txtSearchText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchText.Location = New System.Drawing.Point(4, 4)
        Me.txtSearchText.Name = "txtSearchText"
        Me.txtSearchText.Size = New System.Drawing.Size(206, 20)
        Me.txtSearchText.TabIndex = 0
        Me.txtSearchText.Text = ""
        '
        'picSearch
        '
        Me.picSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSearch.Image = CType(resources.GetObject("picSearch.Image"), System.Drawing.Image)
        Me.picSearch.Location = New System.Drawing.Point(214, 3)
        Me.picSearch.Name = "picSearch"
        Me.picSearch.Size = New System.Drawing.Size(22, 22)
        Me.picSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picSearch.TabIndex = 1
        Me.picSearch.TabStop = False
        '
        'cmbSearchAlt
        '
        Me.cmbSearchAlt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSearchAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchAlt.Items.AddRange(New Object() {"Starts With", "Ends With", "Contains"})
        Me.cmbSearchAlt.Location = New System.Drawing.Point(4, 28)
        Me.cmbSearchAlt.Name = "cmbSearchAlt"
        Me.cmbSearchAlt.Size = New System.Drawing.Size(132, 21)
        Me.cmbSearchAlt.TabIndex = 1
        '
        'chkClearResult
        '
        Me.chkClearResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkClearResult.Location = New System.Drawing.Point(144, 32)
        Me.chkClearResult.Name = "chkClearResult"
        Me.chkClearResult.Size = New System.Drawing.Size(86, 16)
        Me.chkClearResult.TabIndex = 2
        Me.chkClearResult.Text = "Clear result"
        '
        'SearchPanel
        '
        Me.Controls.Add(Me.chkClearResult)
        Me.Controls.Add(Me.cmbSearchAlt)
        Me.Controls.Add(Me.picSearch)
        Me.Controls.Add(Me.txtSearchText)
        Me.Name = "SearchPanel"
        Me.Size = New System.Drawing.Size(240, 52)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
