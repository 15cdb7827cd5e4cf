Namespace GUI.OLAPControls
Partial Class OLAPFilterSlider
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterType As System.Windows.Forms.Panel
    Friend WithEvents cmbFilterTypes As System.Windows.Forms.ComboBox
    Friend WithEvents picBox As System.Windows.Forms.PictureBox
    Friend WithEvents lblFilterTuple As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Public WithEvents clSlider As Brinolin.GUI.OLAPControls.ColorSlider

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OLAPFilterSlider))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.picBox = New System.Windows.Forms.PictureBox
        Me.pnlFilterType = New System.Windows.Forms.Panel
        Me.lblFilterTuple = New System.Windows.Forms.RichTextBox
        Me.cmbFilterTypes = New System.Windows.Forms.ComboBox
        Me.clSlider = New Brinolin.GUI.OLAPControls.ColorSlider
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.pnlFilterType.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 24)
        Me.Panel1.TabIndex = 2
        '
        'picBox
        '
        Me.picBox.Image = CType(resources.GetObject("picBox.Image"), System.Drawing.Image)
        Me.picBox.Location = New System.Drawing.Point(4, 4)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(16, 16)
        Me.picBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBox.TabIndex = 0
        Me.picBox.TabStop = False
        '
        'pnlFilterType
        '
        Me.pnlFilterType.Controls.Add(Me.lblFilterTuple)
        Me.pnlFilterType.Controls.Add(Me.cmbFilterTypes)
        Me.pnlFilterType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilterType.Location = New System.Drawing.Point(0, 24)
        Me.pnlFilterType.Name = "pnlFilterType"
        Me.pnlFilterType.Size = New System.Drawing.Size(160, 56)
        Me.pnlFilterType.TabIndex = 3
        '
        'lblFilterTuple
        '
        Me.lblFilterTuple.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblFilterTuple.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblFilterTuple.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFilterTuple.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFilterTuple.Location = New System.Drawing.Point(4, 28)
        Me.lblFilterTuple.Multiline = False
        Me.lblFilterTuple.Name = "lblFilterTuple"
        Me.lblFilterTuple.ReadOnly = True
        Me.lblFilterTuple.Size = New System.Drawing.Size(152, 24)
        Me.lblFilterTuple.TabIndex = 1
        Me.lblFilterTuple.Text = ""
        '
        'cmbFilterTypes
        '
        Me.cmbFilterTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cmbFilterTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterTypes.Location = New System.Drawing.Point(2, 2)
        Me.cmbFilterTypes.Name = "cmbFilterTypes"
        Me.cmbFilterTypes.Size = New System.Drawing.Size(156, 21)
        Me.cmbFilterTypes.TabIndex = 0
        '
        'clSlider
        '
        Me.clSlider.BackColor = System.Drawing.Color.White
        Me.clSlider.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clSlider.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clSlider.Location = New System.Drawing.Point(0, 80)
        Me.clSlider.LockedMax = False
        Me.clSlider.LockedMin = False
        Me.clSlider.MaxColor = System.Drawing.Color.Transparent
        Me.clSlider.MinColor = System.Drawing.Color.Transparent
        Me.clSlider.Name = "clSlider"
        Me.clSlider.Size = New System.Drawing.Size(160, 264)
        Me.clSlider.TabIndex = 4
        '
        'OLAPFilterSlider
        '
        Me.Controls.Add(Me.clSlider)
        Me.Controls.Add(Me.pnlFilterType)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "OLAPFilterSlider"
        Me.Size = New System.Drawing.Size(160, 344)
        Me.Panel1.ResumeLayout(False)
        Me.pnlFilterType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
