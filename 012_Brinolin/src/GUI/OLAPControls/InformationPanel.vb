' Lays out three icon-and-label pairs in a row for the server, database and cube names. Each label
' is sized to its measured text plus 8 pixels. All three are measured with lblDB's font. Each
' later icon starts 12 pixels after the previous label's right edge.
Namespace GUI.OLAPControls
Public Class InformationPanel

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Properties "

    Public Shadows Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Sub SetInfo(ByVal server As String, ByVal database As String, ByVal cube As String)
        Try
            Dim w As Integer
            Dim g As Drawing.Graphics = Me.CreateGraphics

            w = g.MeasureString(server, lblDB.Font).Width
            lblServer.Width = w + 8
            lblServer.Text = server
            w = g.MeasureString(database, lblDB.Font).Width
            lblDB.Width = w + 8
            ' lblServer keeps its designer position, and the other pairs are placed relative to
            ' it.
            picDB.Left = picServer.Left + lblServer.Width + 12
            lblDB.Left = picDB.Left + picDB.Width
            lblDB.Text = database
            w = g.MeasureString(cube, lblDB.Font).Width
            lblCube.Width = w + 8
            picCube.Left = picDB.Left + lblDB.Width + 12
            lblCube.Left = picCube.Left + picCube.Width
            lblCube.Text = cube
            g.Dispose()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
