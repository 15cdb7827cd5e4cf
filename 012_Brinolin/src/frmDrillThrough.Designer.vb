Partial Class frmDrillThrough
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
        Finally

        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents flex As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDrillThrough))
        Me.flex = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flex
        '
        Me.flex.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flex.AllowEditing = False
        Me.flex.BackColor = System.Drawing.SystemColors.Window
        Me.flex.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flex.ColumnInfo = "10,0,0,0,0,75,Columns:"
        Me.flex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flex.Location = New System.Drawing.Point(0, 0)
        Me.flex.Name = "flex"
        Me.flex.Rows.Count = 2
        Me.flex.Size = New System.Drawing.Size(464, 421)
        Me.flex.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flex.TabIndex = 0
        '
        'frmDrillThrough
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 421)
        Me.Controls.Add(Me.flex)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDrillThrough"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Drill To Detail"
        CType(Me.flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
