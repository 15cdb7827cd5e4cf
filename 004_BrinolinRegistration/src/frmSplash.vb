Imports System.Reflection
Imports System.Threading
Imports Brinolin.Admin.Registration
Imports System.Drawing

Public Class frmSplash
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' With WithEvents, the Handles clauses below subscribe to this instance. Its events are raised
    ''' from CheckVersion on whichever thread runs it.
    ''' </summary>
    Private WithEvents _VersionControl As VersionControl
    Private _Graphics As Graphics
    Private _pen As Pen
    Private _brush As SolidBrush
    Private _sLicensedTo As String
    Public Property LicensedTo() As String
        Get
            Return _sLicensedTo
        End Get
        Set(ByVal Value As String)
            _sLicensedTo = Value
        End Set
    End Property

    Private Sub DrawInfo(ByVal gr As Graphics)
        Dim iX As Integer
        Dim iY As Integer
        Dim sText As String
        Dim fontHeight As Single

        Try

            iX = 45
            iY = 150
            sText = "Licensed to:"
            fontHeight = Me.Font.GetHeight(gr)
            gr.DrawString(sText, Me.Font, Brushes.SteelBlue, iX, iY)
            ' The second line goes one font height plus 2 pixels lower. For example, with a font
            ' height of 13, iY becomes 165.
            iY = iY + (fontHeight + 2)
            gr.DrawString(_sLicensedTo, Me.Font, Brushes.Black, iX, iY)
            iX = Me.Width - 210
            If Me.prgbarUpdate.Visible Then
                ' The text is lifted above the bar. For example, with a form height of 300, a bar
                ' height of 23 and a font height of 13, iY is 256.
                iY = Me.Height - Me.prgbarUpdate.Height - 8 - fontHeight
            Else
                iY = Me.Height - 8 - fontHeight
            End If
            sText = "Brinolin 2005, All rights reserved."
            gr.DrawString(sText, Me.Font, Brushes.Black, iX, iY)

            If Me.prgbarUpdate.Visible Then
                iX = 4
                iY = Me.Height - Me.prgbarUpdate.Height - 4 - fontHeight

                ' For example, with Value 2 and Maximum 5, this reads "Updating 2 components of
                ' 5.", counting updated files against all listed ones.
                sText = "Updating " & Me.prgbarUpdate.Value.ToString & " components of " & Me.prgbarUpdate.Maximum & "."
                ' The smaller font is disposed after each paint by Using.
                Using smallFont As New Font(Me.Font.Name, Me.Font.Size - 2, FontStyle.Regular)
                    gr.DrawString(sText, smallFont, Brushes.Black, iX, iY)
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Delegate Sub UpdateApp()
    Public Delegate Sub StartClientWithWaitDelegate()

    Public Sub New()

        'This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            Me.Text = "Claudia Win 2005"
            Me._Graphics = Me.CreateGraphics
            Me._pen = New Pen(Color.Blue)
            Me._brush = New SolidBrush(Color.Blue)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
        ' The handler is attached after InitializeComponent, so the version check starts only when
        ' the form loads.
        AddHandler Me.Load, AddressOf frmSplash_Load
    End Sub

    ''' <summary>
    ''' Runs the version check on a worker thread while the splash shows; its BeforeDownLoad and
    ''' ItemDownLoaded events drive the progress bar. When the check is done, UpdateFinished runs on
    ''' the form's thread and starts the client. A failed check has already been reported by
    ''' VersionControl, so the client starts either way.
    ''' </summary>
    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As EventArgs)
        Try
            _VersionControl = New VersionControl
            Dim oUpdate As New UpdateApp(AddressOf _VersionControl.CheckVersion)
            ' The delegate's BeginInvoke runs CheckVersion on a thread-pool thread. Its callback
            ' hands ar to the form's BeginInvoke, which queues UpdateFinished on the UI thread.
            oUpdate.BeginInvoke(Sub(ar) Me.BeginInvoke(New AsyncCallback(AddressOf UpdateFinished), ar), Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub StartClient()

        Dim sToLaunch As String

        Try
            ' The client executable is expected in the same folder as this one.
            sToLaunch = Assembly.GetExecutingAssembly.Location.Replace(Assembly.GetExecutingAssembly.GetName.Name & ".exe", "ClaudiaWin.exe")
            ' An argument is forwarded only when exactly one was given. Zero or several arguments
            ' start the client with none.
            If StartUp.cmdArgs.GetLength(0) = 1 Then
                System.Diagnostics.Process.Start(sToLaunch, StartUp.cmdArgs(0))
            Else
                System.Diagnostics.Process.Start(sToLaunch)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The pause in milliseconds between launching the client and closing the splash.
    ''' </summary>
    Private Const TIMEOUT As Integer = 2000

    Private Sub UpdateFinished(ByVal ar As IAsyncResult)

        Try

            StartClient()
            ' The sleep blocks the UI thread for two seconds. Closing the splash then ends
            ' Application.Run in StartUp.main.
            Thread.Sleep(TIMEOUT)
            Close()
        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This runs the same launch, pause and close sequence as UpdateFinished, but it keeps the
    ''' inner exception when wrapping.
    ''' </summary>
    Private Sub StartClientWithWait()
        Try


            Me.StartClient()
            Thread.Sleep(TIMEOUT)
            Me.Close()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub _VersionControl_BeforeDownLoad(ByVal sender As Object, ByVal e As DownLoadEventArgs) Handles _VersionControl.BeforeDownLoad
        Me.prgbarUpdate.Minimum = 0
        ' The maximum is the total number of listed files, while Value later rises only with files
        ' actually updated.
        Me.prgbarUpdate.Maximum = e.NoOfDownLoadItems
        Me.PictureBox1.Invalidate()
    End Sub

    Private Sub _VersionControl_ItemDownLoaded(ByVal sender As Object, ByVal e As DownLoadEventArgs) Handles _VersionControl.ItemDownLoaded
        ' The bar appears only once a first file is updated, and DrawInfo then moves the footer
        ' text up.
        Me.prgbarUpdate.Visible = True
        Me.prgbarUpdate.Value = e.CurrentDownLoadItemIndex
        Application.DoEvents()
        ' Only a 40-pixel strip above the bar is invalidated, where the progress text and footer
        ' are drawn.
        Me.PictureBox1.Invalidate(New Rectangle(0, Me.Height - Me.prgbarUpdate.Height - 40, Me.Width, 40))
    End Sub

    ''' <summary>
    ''' Paint errors are swallowed, so a failed draw leaves the splash up without the text.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            Me.DrawInfo(e.Graphics)
        Catch ex As Exception

        End Try
    End Sub


End Class
