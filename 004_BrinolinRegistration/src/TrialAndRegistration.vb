Imports Microsoft.Win32

Namespace Global.Brinolin.Admin.Registration

    ''' <summary>
    ''' Trial and registration state for the client (Main.vb, frmRegistration) and the launcher (StartUp).
    ''' The number of evaluation starts left is kept per user on this machine, in the registry beside the
    ''' client's other settings. Registration is decided by the licence server only.
    ''' </summary>
    Public Class TrialAndRegistration

        Private Const sREG_PATH As String = "SOFTWARE\Brinolin\Claudia"
        Private Const sTIME_LEFT As String = "TimeLeft"

        Public Sub New()

        End Sub

        Public ReadOnly Property IsRegistered() As Boolean
            Get
                Return GetUserId() IsNot Nothing
            End Get
        End Property

        Public Function ExistsTimeLeft() As Boolean
            Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sREG_PATH)
                Return oKey IsNot Nothing AndAlso oKey.GetValue(sTIME_LEFT) IsNot Nothing
            End Using
        End Function

        Public Sub SetTimeLeft(ByVal iTimes As Integer)
            Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(sREG_PATH)
                oKey.SetValue(sTIME_LEFT, iTimes, RegistryValueKind.DWord)
            End Using
        End Sub

        ''' <summary>
        ''' Starts left; 0 when none are left or no count exists.
        ''' </summary>
        Public Function GetTimeLeft() As Integer
            Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sREG_PATH)
                If oKey Is Nothing Then Return 0
                Return CInt(oKey.GetValue(sTIME_LEFT, 0))
            End Using
        End Function

        ''' <summary>
        ''' Uses up one start; the count does not go below 0.
        ''' </summary>
        Public Sub ReduceTimeLeft()
            SetTimeLeft(Math.Max(GetTimeLeft() - 1, 0))
        End Sub

        Public Function Register(ByVal sUser As String, ByVal sPassword As String) As Boolean
            Return LicenceServer.Register(sUser, sPassword)
        End Function

        ''' <summary>
        ''' The user the licence server has registered, or Nothing.
        ''' </summary>
        Public Function GetUserId() As String
            Return LicenceServer.RegisteredUser()
        End Function

        ''' <summary>
        ''' Stand-in for the licence server, which cannot be reached from here: it refuses every
        ''' registration and knows no registered user.
        ''' </summary>
        Private Class LicenceServer
            Public Shared Function Register(ByVal sUser As String, ByVal sPassword As String) As Boolean
                Return False
            End Function

            Public Shared Function RegisteredUser() As String
                Return Nothing
            End Function
        End Class

    End Class

End Namespace
