Namespace GUI.OLAPControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MDXEditor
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

    Friend WithEvents txtMDX As System.Windows.Forms.TextBox
    Friend WithEvents splitter As System.Windows.Forms.Splitter
    Friend WithEvents FunctionsTree1 As Brinolin.FunctionsTree

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtMDX = New System.Windows.Forms.TextBox
        Me.splitter = New System.Windows.Forms.Splitter
        Me.FunctionsTree1 = New Brinolin.FunctionsTree
        Me.SuspendLayout()
        '
        'txtMDX
        '
        Me.txtMDX.AcceptsReturn = True
        Me.txtMDX.AcceptsTab = True
        Me.txtMDX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMDX.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.txtMDX.HideSelection = False
        Me.txtMDX.Location = New System.Drawing.Point(0, 0)
        Me.txtMDX.Multiline = True
        Me.txtMDX.Name = "txtMDX"
        Me.txtMDX.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMDX.Size = New System.Drawing.Size(297, 250)
        Me.txtMDX.TabIndex = 0
        Me.txtMDX.Text = ""
        Me.txtMDX.WordWrap = False
        '
        'splitter
        '
        Me.splitter.Dock = System.Windows.Forms.DockStyle.Right
        Me.splitter.Location = New System.Drawing.Point(297, 0)
        Me.splitter.Name = "splitter"
        Me.splitter.Size = New System.Drawing.Size(3, 250)
        Me.splitter.TabIndex = 1
        Me.splitter.TabStop = False
        '
        'FunctionsTree1
        '
        Me.FunctionsTree1.Dock = System.Windows.Forms.DockStyle.Right
        Me.FunctionsTree1.Location = New System.Drawing.Point(300, 0)
        Me.FunctionsTree1.Name = "FunctionsTree1"
        Me.FunctionsTree1.Size = New System.Drawing.Size(200, 250)
        Me.FunctionsTree1.TabIndex = 2
        '
        'MDXEditor
        '
        Me.Controls.Add(Me.txtMDX)
        Me.Controls.Add(Me.splitter)
        Me.Controls.Add(Me.FunctionsTree1)
        Me.Name = "MDXEditor"
        Me.Size = New System.Drawing.Size(500, 250)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
