Namespace GUI.OLAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSort
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Friend WithEvents chkKeepOrdering As System.Windows.Forms.CheckBox
    Friend WithEvents picSelectTuple As System.Windows.Forms.PictureBox
    Friend WithEvents lblTuple As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbOrderDirection As System.Windows.Forms.ComboBox
    Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdClose As Brinolin.GUI.Controls.CustomButton
    Public WithEvents txtTuple As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSort))
        Me.lblTuple = New System.Windows.Forms.Label
        Me.txtTuple = New System.Windows.Forms.TextBox
        Me.chkKeepOrdering = New System.Windows.Forms.CheckBox
        Me.picSelectTuple = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbOrderDirection = New System.Windows.Forms.ComboBox
        Me.cmdApply = New Brinolin.GUI.Controls.CustomButton
        Me.cmdClose = New Brinolin.GUI.Controls.CustomButton
        Me.SuspendLayout()
        '
        'lblTuple
        '
        Me.lblTuple.Location = New System.Drawing.Point(8, 60)
        Me.lblTuple.Name = "lblTuple"
        Me.lblTuple.Size = New System.Drawing.Size(100, 16)
        Me.lblTuple.TabIndex = 0
        Me.lblTuple.Text = "Sort Rows By:"
        '
        'txtTuple
        '
        Me.txtTuple.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTuple.Location = New System.Drawing.Point(10, 80)
        Me.txtTuple.Name = "txtTuple"
        Me.txtTuple.Size = New System.Drawing.Size(212, 20)
        Me.txtTuple.TabIndex = 0
        Me.txtTuple.Text = ""
        '
        'chkKeepOrdering
        '
        Me.chkKeepOrdering.Location = New System.Drawing.Point(7, 171)
        Me.chkKeepOrdering.Name = "chkKeepOrdering"
        Me.chkKeepOrdering.Size = New System.Drawing.Size(187, 24)
        Me.chkKeepOrdering.TabIndex = 2
        Me.chkKeepOrdering.Text = "Keep Natural Ordering"
        '
        'picSelectTuple
        '
        Me.picSelectTuple.Image = CType(resources.GetObject("picSelectTuple.Image"), System.Drawing.Image)
        Me.picSelectTuple.Location = New System.Drawing.Point(226, 81)
        Me.picSelectTuple.Name = "picSelectTuple"
        Me.picSelectTuple.Size = New System.Drawing.Size(18, 19)
        Me.picSelectTuple.TabIndex = 6
        Me.picSelectTuple.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 113)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Order Direction:"
        '
        'cmbOrderDirection
        '
        Me.cmbOrderDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderDirection.Items.AddRange(New Object() {"Ascending", "Descending", "None"})
        Me.cmbOrderDirection.Location = New System.Drawing.Point(11, 134)
        Me.cmbOrderDirection.Name = "cmbOrderDirection"
        Me.cmbOrderDirection.Size = New System.Drawing.Size(126, 21)
        Me.cmbOrderDirection.TabIndex = 1
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(272, 54)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(78, 24)
        Me.cmdApply.TabIndex = 3
        Me.cmdApply.Text = "Apply"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(272, 82)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'frmSort
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(355, 199)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmbOrderDirection)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picSelectTuple)
        Me.Controls.Add(Me.chkKeepOrdering)
        Me.Controls.Add(Me.txtTuple)
        Me.Controls.Add(Me.lblTuple)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSort"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
