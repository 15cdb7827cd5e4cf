Partial Public Class frmIntelliMath
    Inherits System.Windows.Forms.Form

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

#Region " Variables "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents flxIntelliMath As C1.Win.C1FlexGrid.C1FlexGrid
#End Region

#Region " Design "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.flxIntelliMath = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.flxIntelliMath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flxIntelliMath
        '
        Me.flxIntelliMath.AllowEditing = False
        Me.flxIntelliMath.BackColor = System.Drawing.SystemColors.Window
        Me.flxIntelliMath.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.flxIntelliMath.ColumnInfo = "2,1,0,0,0,75,Columns:"
        Me.flxIntelliMath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flxIntelliMath.Location = New System.Drawing.Point(0, 0)
        Me.flxIntelliMath.Name = "flxIntelliMath"
        Me.flxIntelliMath.Rows.Count = 1
        Me.flxIntelliMath.Rows.Fixed = 0
        Me.flxIntelliMath.Size = New System.Drawing.Size(184, 216)
        Me.flxIntelliMath.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flxIntelliMath.TabIndex = 0
        '
        'frmIntelliMath
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(184, 216)
        Me.Controls.Add(Me.flxIntelliMath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "frmIntelliMath"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "IntelliMath"
        CType(Me.flxIntelliMath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
