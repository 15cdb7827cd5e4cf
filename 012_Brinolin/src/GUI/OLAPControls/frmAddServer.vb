Imports Brinolin.GUI.Controls

Namespace GUI.OLAPControls
''' <summary>
''' The "Connect To Olap Server" dialog. It fills a Brinolin.OLAP.Data.Connection for an OLAP
''' server, a local cube file, an HTTP URL or a full connection string and connects it in the
''' OLAPBrowser. optLocalCube, txtLocalCube and cmdOK_Click are public because the client
''' connects the demo cube through them without showing the dialog (SilentConnection).
''' </summary>
Public Class frmAddServer
    Inherits System.Windows.Forms.Form

    Private _olapBrowser As OLAPBrowser
    Private _bSilentConnection As Boolean

    Public Sub New(ByVal olapBrowser As OLAPBrowser)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _olapBrowser = olapBrowser
        opt_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' When True, a failed connection shows no message; the browser still shows the server as
    ''' a failed connection.
    ''' </summary>
    Public Property SilentConnection() As Boolean
        Get
            Return _bSilentConnection
        End Get
        Set(ByVal Value As Boolean)
            _bSilentConnection = Value
        End Set
    End Property

    Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optServer.CheckedChanged, optLocalCube.CheckedChanged, optHTTP.CheckedChanged, optConnectionString.CheckedChanged, chkIntegratedSecurity.CheckedChanged
        txtServer.Enabled = optServer.Checked
        txtLocalCube.Enabled = optLocalCube.Checked
        cmdBrowse.Enabled = optLocalCube.Checked
        txtURL.Enabled = optHTTP.Checked
        txtConnectionString.Enabled = optConnectionString.Checked
        grpSecurity.Enabled = optServer.Checked Or optHTTP.Checked
        txtUserName.Enabled = Not chkIntegratedSecurity.Checked
        txtPassword.Enabled = Not chkIntegratedSecurity.Checked
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim dlg As New OpenFileDialog
        dlg.Title = "Select Local Cube"
        dlg.Filter = "Local cube files (*.cub)|*.cub|All files (*.*)|*.*"
        If dlg.ShowDialog() = DialogResult.OK Then txtLocalCube.Text = dlg.FileName
    End Sub

    Public Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim conn As New Brinolin.OLAP.Data.Connection
        Try
            conn.Provider = "MSOLAP"
            conn.IntegratedSecurity = chkIntegratedSecurity.Checked
            conn.UserName = txtUserName.Text
            conn.Password = txtPassword.Text
            If optLocalCube.Checked Then
                conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.LocalCube
                conn.LocalCube = txtLocalCube.Text.Trim()
            ElseIf optHTTP.Checked Then
                conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.HTTP
                conn.Url = txtURL.Text.Trim()
            ElseIf optConnectionString.Checked Then
                ' The server node is named after the string's Data Source (or Location).
                Dim csb As New System.Data.Common.DbConnectionStringBuilder
                csb.ConnectionString = txtConnectionString.Text
                conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.ConnectionString
                conn.ConnectionString = txtConnectionString.Text
                If csb.ContainsKey("Data Source") Then
                    conn.Server = CStr(csb("Data Source"))
                ElseIf csb.ContainsKey("Location") Then
                    conn.Server = CStr(csb("Location"))
                Else
                    conn.Server = txtConnectionString.Text
                End If
            Else
                conn.ConnType = Brinolin.OLAP.Data.Connection.ConnectionType.Server
                conn.Server = txtServer.Text.Trim()
            End If

            If conn.Server Is Nothing OrElse conn.Server.Length = 0 Then
                If Not _bSilentConnection Then MessageBox.Show("Please enter the server to connect to.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If _olapBrowser.ExistsServer(conn.Server) Then
                If Not _bSilentConnection Then MessageBox.Show("You are already connected to '" & conn.Server & "'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            Try
                _olapBrowser.Connect(conn)
            Finally
                Me.Cursor = Cursors.Default
                Me.DialogResult = DialogResult.OK
            End Try
        Catch ex As Exception
            If Not _bSilentConnection Then
                MessageBox.Show("Could not connect to '" & conn.Server & "':" & vbCrLf & vbCrLf & ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub
End Class
End Namespace
