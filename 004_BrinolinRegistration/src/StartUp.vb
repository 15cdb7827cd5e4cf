Imports Brinolin.Admin.Registration

Public Class StartUp

    ''' <summary>
    ''' Kept shared so that frmSplash.StartClient can pass the first command-line argument on to the
    ''' client it launches.
    ''' </summary>
    Public Shared cmdArgs() As String
    Public Sub New()

    End Sub

    <STAThread()> Public Shared Sub main(ByVal cmdArgs() As String)

        ' Any startup failure is swallowed, so the program exits without a message.
        Try
            StartUp.cmdArgs = cmdArgs
            Dim formToShow As frmSplash
            Dim oReg As New TrialAndRegistration
            formToShow = New frmSplash
            ' IIf evaluates both branches, so GetUserId is called twice when it returns a value.
            formToShow.LicensedTo = CType(IIf(oReg.GetUserId Is Nothing, "Unlicensed", oReg.GetUserId), String)
            Application.Run(formToShow)
        Catch ex As Exception
        End Try
    End Sub
End Class
