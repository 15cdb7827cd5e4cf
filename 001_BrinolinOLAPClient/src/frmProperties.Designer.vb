Partial Class frmProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents flxProperties As C1.Win.C1FlexGrid.C1FlexGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.flxProperties = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flxProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flxProperties
        '
        Me.flxProperties.BackColor = System.Drawing.SystemColors.Window
        Me.flxProperties.ColumnInfo = "10,1,0,0,0,85,Columns:0{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{TextAlign:RightCenter;T" & _
        "extAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "5{Te" & _
        "xtAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "6{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "7{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "8{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "9{TextAlign:RightCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flxProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxProperties.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flxProperties.Location = New System.Drawing.Point(0, 0)
        Me.flxProperties.Name = "flxProperties"
        Me.flxProperties.Size = New System.Drawing.Size(320, 277)
        Me.flxProperties.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flxProperties.TabIndex = 0
        '
        'frmProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 277)
        Me.Controls.Add(Me.flxProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Properties"
        CType(Me.flxProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
