' Modal dialog for an unregistered user that offers evaluation, registration or cancel, and
' reports the choice through MyStatus for the caller to read after ShowDialog. The caller sets
' CanStartClient and the time-left text before showing it. The status starts as Cancel, and a
' Closing handler sets it back to Cancel, so closing the window from its title bar counts as a
' cancel. Each button removes that handler before closing, so the status it sets survives the
' Close call.
Imports Brinolin.GUI.Controls

Partial Public Class frmRegistration

    ''' <summary>
    ''' Decides whether Evaluate may start the client; when False, Evaluate only shows an expiry
    ''' message and the form stays open.
    ''' </summary>
    Dim _bCanStartClient As Boolean
    Public Enum Status
        Evaluate = 0
        Cancel = 1
        Registrated = 2
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _enmStatus = Status.Cancel
        DescriptionPanel.ForeColor = Color.LightSteelBlue
        DescriptionPanel.ForeGradientColor = Color.SteelBlue
        ' Attached with AddHandler rather than Handles, so DeregisterClosingEvent can detach it
        ' before a button closes the form.
        AddHandler Me.Closing, AddressOf Me.frmRegistration_Closing

    End Sub

    Public Sub SetTimeoutText(ByVal text As String)
        lblTimeLeft.Text = text
    End Sub

    Public Property CanStartClient() As Boolean
        Get
            Return _bCanStartClient
        End Get
        Set(ByVal Value As Boolean)
            _bCanStartClient = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by the caller through MyStatus once the dialog has closed.
    ''' </summary>
    Dim _enmStatus As Status

    Public ReadOnly Property MyStatus() As Status
        Get
            Return _enmStatus
        End Get
    End Property

    Private Sub cmdEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEvaluate.Click
        Try
            ' Detached first so that the Close below does not reset the Evaluate status to Cancel.
            DeregisterClosingEvent()
            If _bCanStartClient Then
                Dim oTrialAndRegistration As New Admin.Registration.TrialAndRegistration
                ' Each accepted evaluation uses up one start; Main reads the reduced count on the
                ' next launch.
                oTrialAndRegistration.ReduceTimeLeft()

                _enmStatus = Status.Evaluate
                Me.Close()
            Else
                MessageBox.Show("Your trial period" & " has expired." & vbCrLf & vbCrLf & _
                                               "Please, contact Brinolin at www.brinolin.example" & " to purchase software.", "Claudia Win 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub DeregisterClosingEvent()
        Try
            RemoveHandler Me.Closing, AddressOf Me.frmRegistration_Closing
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            DeregisterClosingEvent()
            _enmStatus = Status.Cancel
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegistration.Click
        Try
            ' An empty user name or password returns here, before the Closing handler is detached,
            ' so the form stays open and a later close still counts as cancel.
            If txtUserName.Text.Length = 0 Then
                MessageBox.Show("You have not filled in your username.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If txtPassword.Text.Length = 0 Then
                MessageBox.Show("You have not filled in your password.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            DeregisterClosingEvent()
            Dim oTrialAndRegistration As New Admin.Registration.TrialAndRegistration
            ' Only a True result from Register records Registrated and closes the form; on False
            ' the form stays open so the user can try again.
            If oTrialAndRegistration.Register(txtUserName.Text, txtPassword.Text) Then
                MessageBox.Show("Registration succeeded", "Claudia Win 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _enmStatus = Status.Registrated
                Me.Close()
            Else
                MessageBox.Show("Registration failed." & vbCrLf & vbCrLf & _
                                "Please, contact Brinolin for information.", "Claudia Win 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmRegistration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' Runs on any close that no button started, such as the window's close box, so the
            ' caller treats it as a cancel.
            _enmStatus = Status.Cancel
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Passes the link label's text as the address to the named browser executable; if it
            ' cannot be started, the error goes to the shared handler.
            System.Diagnostics.Process.Start("IEXPLORE", LinkLabel1.Text)

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
End Class
