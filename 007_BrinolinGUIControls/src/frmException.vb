' Shows an exception in a dialog, with the base exception's message in one box and, in another,
' the outer and base exceptions' source and stack trace joined by blank lines. It opens at the
' contracted height of 184, so only the message shows. The details button sets the height to 184
' when it is exactly 352 and to 352 otherwise, so any other height expands on the first click. OK
' closes the dialog. A failure during construction is rethrown, wrapped with the same message.
Partial Public Class frmException

    Private Const m_iExpandedHeight As Integer = 352, m_iContractedHeight As Integer = 184

    Public Sub New(ByVal ex As Exception)
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            Dim sDetail As New System.Text.StringBuilder
            sDetail.Append("Source: " & ex.Source & ControlChars.Lf & ControlChars.Lf)
            sDetail.Append("StackTrace: " & ex.StackTrace & ControlChars.Lf & ControlChars.Lf)
            sDetail.Append("Base exception:" & ex.GetBaseException().Source & ControlChars.Lf & ControlChars.Lf)
            sDetail.Append("Base StackTrace:" & ex.GetBaseException().StackTrace)

            Me.txtException.Text = ex.GetBaseException().Message
            Me.txtExceptionDetailed.Text = sDetail.ToString()

            Me.Height = m_iContractedHeight

        Catch exc As Exception

            Throw New Exception(exc.Message, exc)

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
        Try
            Try

                If Me.Height = m_iExpandedHeight Then
                    Me.Height = m_iContractedHeight
                Else
                    Me.Height = m_iExpandedHeight
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
End Class
