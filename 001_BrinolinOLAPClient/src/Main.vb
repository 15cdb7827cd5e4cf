' Starts the client after an access check: a server installation needs a successful login dialog,
' while any other installation either runs at once when registered or shows the registration
' dialog and runs only if it returns Evaluate or Registrated. Each path that starts the client
' first creates the shared main form, then opens a single command-line argument as a project, then
' runs the message loop on that form. Any exception from these steps goes to the shared exception
' handler.
Imports Brinolin.GUI.Controls

Public Class Main
    ''' <summary>
    ''' Friend Shared, so code in the same assembly can reach the main window; it is assigned just
    ''' before Application.Run in each start path.
    ''' </summary>
    Friend Shared _frmMain As frmMain

    <STAThread()> Public Shared Sub main(ByVal CmdArgs() As String)
        Try
            If ApplicationHelper.IsServerApplication Then
                Dim frmLoginForm As New frmLogin()
                Call frmLoginForm.ShowDialog()
                If Not frmLoginForm.Successful Then Return
                _frmMain = New frmMain()
                ' Only exactly one argument is taken as a project path; zero or several arguments
                ' start the client with nothing open.
                If CmdArgs.Length = 1 Then
                    Call Project.Open(CmdArgs(0))
                End If
                Call Application.Run(_frmMain)
            Else

                Dim oTrialAndRegistration As New Admin.Registration.TrialAndRegistration
                If oTrialAndRegistration.IsRegistered Then
                    _frmMain = New frmMain()
                    If CmdArgs.Length = 1 Then
                        Call Project.Open(CmdArgs(0))
                    End If
                    Call Application.Run(_frmMain)


                Else

                    'Write if time left to nologicregistration
                    Dim oRegistrationWin As New frmRegistration
                    ' On the first unregistered start no counter exists yet, so it is seeded with
                    ' 20 remaining starts.
                    If Not oTrialAndRegistration.ExistsTimeLeft Then
                        oTrialAndRegistration.SetTimeLeft(20)
                    End If

                    ' With a count of 20 the text reads "You have 20 times left"; the count drops
                    ' only when the user accepts Evaluate in the dialog, so at 0 evaluation is
                    ' refused.
                    If oTrialAndRegistration.GetTimeLeft > 0 Then
                        oRegistrationWin.SetTimeoutText("You have " + oTrialAndRegistration.GetTimeLeft.ToString + " times left of your evaluation period.")
                        oRegistrationWin.CanStartClient = True
                    Else
                        oRegistrationWin.SetTimeoutText("Your evaluation period has expired.")
                        oRegistrationWin.CanStartClient = False

                    End If

                    oRegistrationWin.ShowDialog()

                    ' Closing the dialog any other way leaves the status at Cancel, so no case
                    ' starts the client and the method ends.
                    Select Case oRegistrationWin.MyStatus
                        Case Is = frmRegistration.Status.Cancel
                            Return
                        Case Is = frmRegistration.Status.Evaluate

                            _frmMain = New frmMain()
                            If CmdArgs.Length = 1 Then
                                Call Project.Open(CmdArgs(0))
                            End If
                            Call Application.Run(_frmMain)

                        Case Is = frmRegistration.Status.Registrated
                            _frmMain = New frmMain()
                            If CmdArgs.Length = 1 Then
                                Call Project.Open(CmdArgs(0))
                            End If
                            Call Application.Run(_frmMain)
                    End Select
                End If

            End If
        Catch e As Exception
            ClientHelper.HandleException(e)
        End Try

    End Sub


End Class
