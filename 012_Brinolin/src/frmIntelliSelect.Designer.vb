Option Strict Off
Option Explicit On

Imports Brinolin.GUI.Controls

Partial Class frmIntelliSelect
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents DescriptionPanel As Brinolin.GUI.Controls.DescriptionPanel
    Friend WithEvents chkColorMembers As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepMembers As System.Windows.Forms.CheckBox
    Friend WithEvents cmbColor As Brinolin.GUI.Controls.ColorComboBox
    Friend WithEvents cmdCancel As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents lblMeasure As System.Windows.Forms.Label
    Friend WithEvents cmbMeasure As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DescriptionPanel = New Brinolin.GUI.Controls.DescriptionPanel()
        Me.chkColorMembers = New System.Windows.Forms.CheckBox()
        Me.chkKeepMembers = New System.Windows.Forms.CheckBox()
        Me.cmbColor = New Brinolin.GUI.Controls.ColorComboBox()
        Me.cmdCancel = New Brinolin.GUI.Controls.CustomButton()
        Me.cmdOK = New Brinolin.GUI.Controls.CustomButton()
        Me.lblMeasure = New System.Windows.Forms.Label()
        Me.cmbMeasure = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Description = "IntelliSelect"
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionPanel.ForeGradientColor = System.Drawing.Color.Tan
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(354, 48)
        Me.DescriptionPanel.TabIndex = 7
        '
        'chkColorMembers
        '
        Me.chkColorMembers.Location = New System.Drawing.Point(8, 80)
        Me.chkColorMembers.Name = "chkColorMembers"
        Me.chkColorMembers.Size = New System.Drawing.Size(192, 24)
        Me.chkColorMembers.TabIndex = 1
        Me.chkColorMembers.Text = "Color members with data"
        '
        'chkKeepMembers
        '
        Me.chkKeepMembers.Location = New System.Drawing.Point(8, 56)
        Me.chkKeepMembers.Name = "chkKeepMembers"
        Me.chkKeepMembers.Size = New System.Drawing.Size(192, 24)
        Me.chkKeepMembers.TabIndex = 0
        Me.chkKeepMembers.Text = "Keep members with data"
        '
        'cmbColor
        '
        Me.cmbColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColor.Location = New System.Drawing.Point(24, 112)
        Me.cmbColor.Name = "cmbColor"
        Me.cmbColor.Size = New System.Drawing.Size(121, 21)
        Me.cmbColor.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(272, 84)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.cmdOK.Location = New System.Drawing.Point(272, 56)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(78, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'lblMeasure
        '
        Me.lblMeasure.Location = New System.Drawing.Point(8, 152)
        Me.lblMeasure.Name = "lblMeasure"
        Me.lblMeasure.Size = New System.Drawing.Size(120, 16)
        Me.lblMeasure.TabIndex = 13
        Me.lblMeasure.Text = "Measure to filter on:"
        '
        'cmbMeasure
        '
        Me.cmbMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeasure.Location = New System.Drawing.Point(8, 176)
        Me.cmbMeasure.Name = "cmbMeasure"
        Me.cmbMeasure.Size = New System.Drawing.Size(192, 21)
        Me.cmbMeasure.TabIndex = 3
        '
        'frmIntelliSelect
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(354, 207)
        Me.Controls.Add(Me.cmbMeasure)
        Me.Controls.Add(Me.lblMeasure)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbColor)
        Me.Controls.Add(Me.chkKeepMembers)
        Me.Controls.Add(Me.chkColorMembers)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIntelliSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Claudia 2005"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
