Imports System.Web
Imports System.Web.Mail
Imports System.Text

Public Class ErrorHandler

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reports error by mail
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Public Shared Sub MailError(ByVal ex As Exception)
        Dim sMessage As String
        Dim oMail As New MailMessage()
        Dim sbError As New StringBuilder


        ' Any failure while building or sending the report is swallowed, so reporting an error
        ' never throws back into the caller's own catch block.
        Try


            sbError.Append("Source: " & ex.Source & vbLf & vbLf)

            sbError.Append("StackTrace: " & ex.StackTrace & vbLf & vbLf)

            ' GetBaseException returns the innermost exception, so these lines show where the
            ' fault first arose when ex wraps others, as frmSplash does with New
            ' Exception(ex.Message, ex).
            sbError.Append("Base exception:" & ex.GetBaseException.Source & vbLf & vbLf)

            sbError.Append("Base StackTrace:" & ex.GetBaseException.StackTrace)

            ' The body starts with a header line holding the current time and the Windows user,
            ' then the base exception's message, then the collected details.
            sMessage = "Claudia Win 2005 Error " & Date.Now & vbCr & "User: " & Environment.UserName & vbCr & vbCr & ex.GetBaseException.Message & vbCr & vbCr & sbError.ToString


            oMail.To = "developer@company.example"
            oMail.From = "ErrorMan@company.example"
            oMail.Body = sMessage
            oMail.Subject = "Error"
            oMail.BodyFormat = MailFormat.Text
            ' BRINOLIN_MAIL_SERVER names the mail server on this machine; unset, it is this machine.
            SmtpMail.SmtpServer = If(Environment.GetEnvironmentVariable("BRINOLIN_MAIL_SERVER"), "localhost")
            ' SmtpServer is shared static state, so the server chosen above stays set for later
            ' sends in this process.
            SmtpMail.Send(oMail)
        Catch ey As Exception

        End Try
    End Sub

End Class
