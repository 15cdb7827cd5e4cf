Namespace GUI.OLAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilter
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                'globals
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmbFilterTypes As System.Windows.Forms.ComboBox
    Friend WithEvents txtLowerValue As System.Windows.Forms.TextBox
    Friend WithEvents txtUpperValue As System.Windows.Forms.TextBox
    Friend WithEvents chkRemoveEmptyCols As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveEmptyRows As System.Windows.Forms.CheckBox
    Friend WithEvents lblTuple As System.Windows.Forms.Label
    Friend WithEvents lblMeasure As System.Windows.Forms.Label
    Friend WithEvents cmbMeasures As System.Windows.Forms.ComboBox
    Friend WithEvents picSelectTuple As System.Windows.Forms.PictureBox
    Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdClose As Brinolin.GUI.Controls.CustomButton
    Public WithEvents txtTuple As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFilter))
        Me.cmbFilterTypes = New System.Windows.Forms.ComboBox
        Me.chkRemoveEmptyCols = New System.Windows.Forms.CheckBox
        Me.chkRemoveEmptyRows = New System.Windows.Forms.CheckBox
        Me.txtLowerValue = New System.Windows.Forms.TextBox
        Me.txtUpperValue = New System.Windows.Forms.TextBox
        Me.txtTuple = New System.Windows.Forms.TextBox
        Me.lblTuple = New System.Windows.Forms.Label
        Me.picSelectTuple = New System.Windows.Forms.PictureBox
        Me.cmbMeasures = New System.Windows.Forms.ComboBox
        Me.lblMeasure = New System.Windows.Forms.Label
        Me.cmdApply = New Brinolin.GUI.Controls.CustomButton
        Me.cmdClose = New Brinolin.GUI.Controls.CustomButton
        Me.SuspendLayout()
        '
        'cmbFilterTypes
        '
        Me.cmbFilterTypes.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cmbFilterTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterTypes.Location = New System.Drawing.Point(8, 56)
        Me.cmbFilterTypes.Name = "cmbFilterTypes"
        Me.cmbFilterTypes.Size = New System.Drawing.Size(136, 21)
        Me.cmbFilterTypes.TabIndex = 0
        '
        'chkRemoveEmptyCols
        '
        Me.chkRemoveEmptyCols.Location = New System.Drawing.Point(8, 240)
        Me.chkRemoveEmptyCols.Name = "chkRemoveEmptyCols"
        Me.chkRemoveEmptyCols.Size = New System.Drawing.Size(152, 24)
        Me.chkRemoveEmptyCols.TabIndex = 5
        Me.chkRemoveEmptyCols.Text = "Remove Empty Columns"
        '
        'chkRemoveEmptyRows
        '
        Me.chkRemoveEmptyRows.Location = New System.Drawing.Point(8, 264)
        Me.chkRemoveEmptyRows.Name = "chkRemoveEmptyRows"
        Me.chkRemoveEmptyRows.Size = New System.Drawing.Size(152, 24)
        Me.chkRemoveEmptyRows.TabIndex = 6
        Me.chkRemoveEmptyRows.Text = "Remove Empty Rows"
        '
        'txtLowerValue
        '
        Me.txtLowerValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLowerValue.Location = New System.Drawing.Point(8, 88)
        Me.txtLowerValue.Name = "txtLowerValue"
        Me.txtLowerValue.Size = New System.Drawing.Size(136, 20)
        Me.txtLowerValue.TabIndex = 1
        Me.txtLowerValue.Text = ""
        '
        'txtUpperValue
        '
        Me.txtUpperValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUpperValue.Location = New System.Drawing.Point(152, 88)
        Me.txtUpperValue.Name = "txtUpperValue"
        Me.txtUpperValue.Size = New System.Drawing.Size(136, 20)
        Me.txtUpperValue.TabIndex = 2
        Me.txtUpperValue.Text = ""
        '
        'txtTuple
        '
        Me.txtTuple.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTuple.Location = New System.Drawing.Point(8, 144)
        Me.txtTuple.Name = "txtTuple"
        Me.txtTuple.Size = New System.Drawing.Size(256, 20)
        Me.txtTuple.TabIndex = 3
        Me.txtTuple.Text = ""
        '
        'lblTuple
        '
        Me.lblTuple.Location = New System.Drawing.Point(8, 120)
        Me.lblTuple.Name = "lblTuple"
        Me.lblTuple.Size = New System.Drawing.Size(100, 16)
        Me.lblTuple.TabIndex = 9
        Me.lblTuple.Text = "Based On:"
        '
        'picSelectTuple
        '
        Me.picSelectTuple.Image = CType(resources.GetObject("picSelectTuple.Image"), System.Drawing.Image)
        Me.picSelectTuple.Location = New System.Drawing.Point(272, 144)
        Me.picSelectTuple.Name = "picSelectTuple"
        Me.picSelectTuple.Size = New System.Drawing.Size(20, 20)
        Me.picSelectTuple.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picSelectTuple.TabIndex = 10
        Me.picSelectTuple.TabStop = False
        '
        'cmbMeasures
        '
        Me.cmbMeasures.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeasures.Location = New System.Drawing.Point(8, 200)
        Me.cmbMeasures.Name = "cmbMeasures"
        Me.cmbMeasures.Size = New System.Drawing.Size(256, 21)
        Me.cmbMeasures.TabIndex = 4
        '
        'lblMeasure
        '
        Me.lblMeasure.Location = New System.Drawing.Point(8, 176)
        Me.lblMeasure.Name = "lblMeasure"
        Me.lblMeasure.Size = New System.Drawing.Size(80, 16)
        Me.lblMeasure.TabIndex = 12
        Me.lblMeasure.Text = "Measures:"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(336, 54)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(78, 24)
        Me.cmdApply.TabIndex = 7
        Me.cmdApply.Text = "Apply"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(336, 82)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 24)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "Close"
        '
        'frmFilter
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(418, 295)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.lblMeasure)
        Me.Controls.Add(Me.cmbMeasures)
        Me.Controls.Add(Me.picSelectTuple)
        Me.Controls.Add(Me.lblTuple)
        Me.Controls.Add(Me.txtTuple)
        Me.Controls.Add(Me.txtUpperValue)
        Me.Controls.Add(Me.txtLowerValue)
        Me.Controls.Add(Me.chkRemoveEmptyRows)
        Me.Controls.Add(Me.chkRemoveEmptyCols)
        Me.Controls.Add(Me.cmbFilterTypes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
