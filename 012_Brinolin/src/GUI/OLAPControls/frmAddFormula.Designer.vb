Namespace GUI.OLAPControls

   Partial Class frmAddFormula
      Inherits System.Windows.Forms.Form

      'Form overrides dispose to clean up the component list.
      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
         If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
         End If
         MyBase.Dispose(disposing)
      End Sub

      Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
      Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
      Friend WithEvents lblVariables As System.Windows.Forms.Label
      Friend WithEvents flxVariables As C1.Win.C1FlexGrid.C1FlexGrid
      Friend WithEvents lblDimensions As System.Windows.Forms.Label
      Friend WithEvents lblFormulaName As System.Windows.Forms.Label
      Friend WithEvents txtFomulaName As System.Windows.Forms.TextBox
      Friend WithEvents imgList As System.Windows.Forms.ImageList
      Friend WithEvents txtParentMember As System.Windows.Forms.TextBox
      Friend WithEvents lblParentMember As System.Windows.Forms.Label
      Friend WithEvents picParentMember As System.Windows.Forms.PictureBox
      Friend WithEvents pnlParentMember As System.Windows.Forms.Panel
      Friend WithEvents chkDisplayFormat As System.Windows.Forms.CheckBox
      Friend WithEvents cmbDisplayFormat As System.Windows.Forms.ComboBox
      Friend WithEvents chkSolveOrder As System.Windows.Forms.CheckBox
      Friend WithEvents txtSolveOrder As System.Windows.Forms.TextBox
      Public WithEvents cmbDimensions As System.Windows.Forms.ComboBox

      'Required by the Windows Form Designer
      Private components As System.ComponentModel.IContainer

      'NOTE: The following procedure is required by the Windows Form Designer
      'It can be modified using the Windows Form Designer.  
      'Do not modify it using the code editor.
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
         Me.components = New System.ComponentModel.Container
         Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddFormula))
         Me.lblVariables = New System.Windows.Forms.Label
         Me.flxVariables = New C1.Win.C1FlexGrid.C1FlexGrid
         Me.cmdOK = New Brinolin.GUI.Controls.CustomButton
         Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton
         Me.lblDimensions = New System.Windows.Forms.Label
         Me.cmbDimensions = New System.Windows.Forms.ComboBox
         Me.lblFormulaName = New System.Windows.Forms.Label
         Me.txtFomulaName = New System.Windows.Forms.TextBox
         Me.imgList = New System.Windows.Forms.ImageList(Me.components)
         Me.txtParentMember = New System.Windows.Forms.TextBox
         Me.lblParentMember = New System.Windows.Forms.Label
         Me.picParentMember = New System.Windows.Forms.PictureBox
         Me.pnlParentMember = New System.Windows.Forms.Panel
         Me.chkDisplayFormat = New System.Windows.Forms.CheckBox
         Me.cmbDisplayFormat = New System.Windows.Forms.ComboBox
         Me.chkSolveOrder = New System.Windows.Forms.CheckBox
         Me.txtSolveOrder = New System.Windows.Forms.TextBox
         CType(Me.flxVariables, System.ComponentModel.ISupportInitialize).BeginInit()
         Me.pnlParentMember.SuspendLayout()
         Me.SuspendLayout()
         '
         'lblVariables
         '
         Me.lblVariables.Location = New System.Drawing.Point(8, 216)
         Me.lblVariables.Name = "lblVariables"
         Me.lblVariables.Size = New System.Drawing.Size(100, 16)
         Me.lblVariables.TabIndex = 0
         Me.lblVariables.Text = "Variables:"
         '
         'flxVariables
         '
         Me.flxVariables.Anchor = CType(15, System.Windows.Forms.AnchorStyles)
         Me.flxVariables.BackColor = System.Drawing.SystemColors.Window
         Me.flxVariables.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
         Me.flxVariables.ColumnInfo = "2,0,0,0,0,85,Columns:"
         Me.flxVariables.ExtendLastCol = True
         Me.flxVariables.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
         Me.flxVariables.ForeColor = System.Drawing.SystemColors.WindowText
         Me.flxVariables.Location = New System.Drawing.Point(8, 240)
         Me.flxVariables.Name = "flxVariables"
         Me.flxVariables.Rows.Count = 1
         Me.flxVariables.Size = New System.Drawing.Size(458, 160)
         Me.flxVariables.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
         Me.flxVariables.TabIndex = 4
         '
         'cmdOK
         '
         Me.cmdOK.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
         Me.cmdOK.Location = New System.Drawing.Point(480, 4)
         Me.cmdOK.Name = "cmdOK"
         Me.cmdOK.Size = New System.Drawing.Size(78, 24)
         Me.cmdOK.TabIndex = 5
         Me.cmdOK.Text = "OK"
         '
         'cmdCancel
         '
         Me.cmdCancel.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
         Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
         Me.cmdCancel.Location = New System.Drawing.Point(480, 32)
         Me.cmdCancel.Name = "cmdCancel"
         Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
         Me.cmdCancel.TabIndex = 6
         Me.cmdCancel.Text = "Cancel"
         '
         'lblDimensions
         '
         Me.lblDimensions.Location = New System.Drawing.Point(8, 64)
         Me.lblDimensions.Name = "lblDimensions"
         Me.lblDimensions.Size = New System.Drawing.Size(100, 16)
         Me.lblDimensions.TabIndex = 15
         Me.lblDimensions.Text = "Dimensions:"
         '
         'cmbDimensions
         '
         Me.cmbDimensions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
         Me.cmbDimensions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
         Me.cmbDimensions.Location = New System.Drawing.Point(8, 88)
         Me.cmbDimensions.Name = "cmbDimensions"
         Me.cmbDimensions.Size = New System.Drawing.Size(304, 21)
         Me.cmbDimensions.TabIndex = 1
         '
         'lblFormulaName
         '
         Me.lblFormulaName.Location = New System.Drawing.Point(8, 8)
         Me.lblFormulaName.Name = "lblFormulaName"
         Me.lblFormulaName.Size = New System.Drawing.Size(100, 16)
         Me.lblFormulaName.TabIndex = 17
         Me.lblFormulaName.Text = "Function Name:"
         '
         'txtFomulaName
         '
         Me.txtFomulaName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
         Me.txtFomulaName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
         Me.txtFomulaName.Location = New System.Drawing.Point(8, 32)
         Me.txtFomulaName.Name = "txtFomulaName"
         Me.txtFomulaName.Size = New System.Drawing.Size(304, 20)
         Me.txtFomulaName.TabIndex = 0
         Me.txtFomulaName.Text = ""
         '
         'imgList
         '
         Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
         Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
         Me.imgList.TransparentColor = System.Drawing.Color.Transparent
         '
         'txtParentMember
         '
         Me.txtParentMember.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
         Me.txtParentMember.Dock = System.Windows.Forms.DockStyle.Fill
         Me.txtParentMember.Location = New System.Drawing.Point(0, 0)
         Me.txtParentMember.Name = "txtParentMember"
         Me.txtParentMember.Size = New System.Drawing.Size(304, 20)
         Me.txtParentMember.TabIndex = 0
         Me.txtParentMember.Text = ""
         '
         'lblParentMember
         '
         Me.lblParentMember.Location = New System.Drawing.Point(8, 120)
         Me.lblParentMember.Name = "lblParentMember"
         Me.lblParentMember.Size = New System.Drawing.Size(100, 16)
         Me.lblParentMember.TabIndex = 20
         Me.lblParentMember.Text = "Parent Member:"
         '
         'picParentMember
         '
         Me.picParentMember.Dock = System.Windows.Forms.DockStyle.Right
         Me.picParentMember.Image = CType(resources.GetObject("picParentMember.Image"), System.Drawing.Image)
         Me.picParentMember.Location = New System.Drawing.Point(304, 0)
         Me.picParentMember.Name = "picParentMember"
         Me.picParentMember.Size = New System.Drawing.Size(24, 24)
         Me.picParentMember.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
         Me.picParentMember.TabIndex = 21
         Me.picParentMember.TabStop = False
         '
         'pnlParentMember
         '
         Me.pnlParentMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
         Me.pnlParentMember.Controls.Add(Me.txtParentMember)
         Me.pnlParentMember.Controls.Add(Me.picParentMember)
         Me.pnlParentMember.Location = New System.Drawing.Point(8, 144)
         Me.pnlParentMember.Name = "pnlParentMember"
         Me.pnlParentMember.Size = New System.Drawing.Size(328, 24)
         Me.pnlParentMember.TabIndex = 22
         '
         'chkDisplayFormat
         '
         Me.chkDisplayFormat.Location = New System.Drawing.Point(8, 184)
         Me.chkDisplayFormat.Name = "chkDisplayFormat"
         Me.chkDisplayFormat.TabIndex = 23
         Me.chkDisplayFormat.Text = "Display Format"
         '
         'cmbDisplayFormat
         '
         Me.cmbDisplayFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
         Me.cmbDisplayFormat.Enabled = False
         Me.cmbDisplayFormat.Items.AddRange(New Object() {"#", "#,#", "#,#.0", "#,#.00", "#,0.0", "#,0.00", "Standard", "Currency", "Short Date", "Short Time", "Percent"})
         Me.cmbDisplayFormat.Location = New System.Drawing.Point(112, 188)
         Me.cmbDisplayFormat.Name = "cmbDisplayFormat"
         Me.cmbDisplayFormat.Size = New System.Drawing.Size(112, 21)
         Me.cmbDisplayFormat.TabIndex = 2
         '
         'chkSolveOrder
         '
         Me.chkSolveOrder.Location = New System.Drawing.Point(240, 186)
         Me.chkSolveOrder.Name = "chkSolveOrder"
         Me.chkSolveOrder.Size = New System.Drawing.Size(88, 24)
         Me.chkSolveOrder.TabIndex = 25
         Me.chkSolveOrder.Text = "Solve Order"
         '
         'txtSolveOrder
         '
         Me.txtSolveOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
         Me.txtSolveOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
         Me.txtSolveOrder.Enabled = False
         Me.txtSolveOrder.Location = New System.Drawing.Point(328, 190)
         Me.txtSolveOrder.Name = "txtSolveOrder"
         Me.txtSolveOrder.Size = New System.Drawing.Size(136, 20)
         Me.txtSolveOrder.TabIndex = 3
         Me.txtSolveOrder.Text = ""
         '
         'frmAddFormula
         '
         Me.AcceptButton = Me.cmdOK
         Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
         Me.CancelButton = Me.cmdCancel
         Me.ClientSize = New System.Drawing.Size(562, 407)
         Me.Controls.Add(Me.txtSolveOrder)
         Me.Controls.Add(Me.txtFomulaName)
         Me.Controls.Add(Me.flxVariables)
         Me.Controls.Add(Me.chkSolveOrder)
         Me.Controls.Add(Me.cmbDisplayFormat)
         Me.Controls.Add(Me.chkDisplayFormat)
         Me.Controls.Add(Me.pnlParentMember)
         Me.Controls.Add(Me.lblParentMember)
         Me.Controls.Add(Me.lblFormulaName)
         Me.Controls.Add(Me.cmbDimensions)
         Me.Controls.Add(Me.lblDimensions)
         Me.Controls.Add(Me.cmdCancel)
         Me.Controls.Add(Me.cmdOK)
         Me.Controls.Add(Me.lblVariables)
         Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
         Me.MaximizeBox = False
         Me.Name = "frmAddFormula"
         Me.ShowInTaskbar = False
         Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
         Me.Text = "Claudia 2005"
         CType(Me.flxVariables, System.ComponentModel.ISupportInitialize).EndInit()
         Me.pnlParentMember.ResumeLayout(False)
         Me.ResumeLayout(False)

      End Sub

   End Class

End Namespace
