Imports Brinolin.OLAP.Data

''' <summary>
''' The task pane's math evaluator. It evaluates an MDX expression such as 2*(3+4) or
''' [Measures].[Unit Sales]/12 on a cube and shows the result. BeforeComputing supplies the cube
''' through e.OLAPData, or cancels.
''' </summary>
Public Class QuickMath
    Inherits System.Windows.Forms.UserControl

    Public Event BeforeComputing(ByVal sender As Object, ByVal e As ComputeEventArgs)

    Private WithEvents txtExpression As TextBox
    Private WithEvents cmdCompute As Button
    Private txtResult As TextBox

    Public Sub New()
        MyBase.New()
        txtExpression = New TextBox
        txtExpression.Dock = DockStyle.Top
        cmdCompute = New Button
        cmdCompute.Text = "Compute"
        cmdCompute.Dock = DockStyle.Top
        txtResult = New TextBox
        txtResult.Dock = DockStyle.Top
        txtResult.ReadOnly = True
        ' Docked top in reverse order: expression, then the button, then the result.
        Me.Controls.AddRange(New Control() {txtResult, cmdCompute, txtExpression})
    End Sub

    Private Sub Compute()
        Try
            If txtExpression.Text.Trim.Length = 0 Then Exit Sub
            Dim e As New ComputeEventArgs
            RaiseEvent BeforeComputing(Me, e)
            If e.Cancel OrElse e.OLAPData Is Nothing Then Exit Sub
            Dim value As Double
            If MDXBuilder.GetCalculatedValue(e.OLAPData, value, txtExpression.Text) Then
                txtResult.Text = value.ToString
            Else
                txtResult.Text = "The expression cannot be evaluated."
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Private Sub cmdCompute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCompute.Click
        Compute()
    End Sub

    Private Sub txtExpression_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtExpression.KeyDown
        If e.KeyCode = Keys.Enter Then Compute()
    End Sub

End Class

''' <summary>
''' Set Cancel to stop the computation, or OLAPData to the cube it runs on.
''' </summary>
Public Class ComputeEventArgs
    Inherits System.EventArgs

    Private _bCancel As Boolean
    Private _od As OLAPData

    Public Property Cancel() As Boolean
        Get
            Return _bCancel
        End Get
        Set(ByVal Value As Boolean)
            _bCancel = Value
        End Set
    End Property

    Public Property OLAPData() As OLAPData
        Get
            Return _od
        End Get
        Set(ByVal Value As OLAPData)
            _od = Value
        End Set
    End Property
End Class
