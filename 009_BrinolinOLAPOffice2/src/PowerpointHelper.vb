' Stores the settings for one PowerPoint picture export and exports a presentation as image files
' by automating PowerPoint. PowerpointExport holds an image path, slide number, report name and
' chart flag, and each property carries a Save attribute key. PowerpointHelper switches the thread
' culture to en-US and starts PowerPoint. It then opens the file and saves it in a format chosen
' from the image path's ending. Afterwards it closes the presentation, quits PowerPoint only when
' no presentations remain open, and restores the culture.
Option Strict On
Imports Brinolin.General.Attributes
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Interop.Office

Public Class PowerpointExport
    Private _imgPath As String
    Private _iSlide As Integer
    Private _sReport As String
    Private _bChart As Boolean

    ''' <summary>
    ''' Report is not set here, so it stays Nothing until assigned.
    ''' </summary>
    Public Sub New(ByVal imagePath As String, ByVal slide As Integer, ByVal chartPicture As Boolean)
        _imgPath = imagePath
        _iSlide = slide
        _bChart = chartPicture
    End Sub

    Public Sub New()

    End Sub

    <Save("ChartPicture")> Public Property ChartPicture() As Boolean
        Get
            Return _bChart
        End Get
        Set(ByVal Value As Boolean)
            _bChart = Value
        End Set
    End Property
    <Save("Report")> Public Property Report() As String
        Get
            Return _sReport
        End Get
        Set(ByVal Value As String)
            _sReport = Value
        End Set
    End Property
    <Save("Slide")> Public Property Slide() As Integer
        Get
            Return _iSlide
        End Get
        Set(ByVal Value As Integer)
            _iSlide = Value
        End Set
    End Property
    <Save("ImagePath")> Public Property ImagePath() As String
        Get
            Return _imgPath
        End Get
        Set(ByVal Value As String)
            _imgPath = Value
        End Set
    End Property

End Class

Public Class PowerpointHelper
    'sets the local culture variable
    Private Shared _cultureInfo As System.Globalization.CultureInfo

    ''' <summary>
    ''' The previous culture goes into a single shared field, so each SetCulture must be followed by
    ''' ResetCulture before SetCulture is called again, or the first saved culture is lost.
    ''' </summary>
    Private Shared Sub SetCulture()
        Try
            _cultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    
    Private Shared Sub ResetCulture()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = _cultureInfo
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Shared Sub ExportPresentationImages(ByVal powerpointFile As String, ByVal imagePath As String)
        Dim PowerPointApp As PowerPoint.Application = Nothing
        Dim presentation As PowerPoint.Presentation = Nothing
        Try
            SetCulture()
            '	open the presentation
            Try
                PowerPointApp = New PowerPoint.ApplicationClass

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Presentation could not be exported because Powerpoint is probably not installed.", "Claudia 2005", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                ' The Finally block still runs on this exit and restores the culture. Both COM
                ' references are still Nothing, so nothing is closed.
                Exit Sub
            End Try

            PowerPointApp.Activate()
            presentation = PowerPointApp.Presentations.Open(powerpointFile, [ReadOnly]:=Office.MsoTriState.msoFalse)
            ' The first true case wins, and EndsWith is case-sensitive and checks no dot. So
            ' "a.PNG" falls to the Else branch and is saved as JPG, while "shotpng" counts as PNG.
            Select Case True
                Case imagePath.EndsWith("jpg"), imagePath.EndsWith("jpeg")
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsJPG, Office.MsoTriState.msoFalse)
                Case imagePath.EndsWith("gif")
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsGIF, Office.MsoTriState.msoFalse)
                Case imagePath.EndsWith("emf")
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsEMF, Office.MsoTriState.msoFalse)
                Case imagePath.EndsWith("bmp")
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsBMP, Office.MsoTriState.msoFalse)
                Case imagePath.EndsWith("png")
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsPNG, Office.MsoTriState.msoFalse)
                Case Else
                    PowerPointApp.ActivePresentation.SaveAs(imagePath, PowerPoint.PpSaveAsFileType.ppSaveAsJPG, Office.MsoTriState.msoFalse)
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If presentation IsNot Nothing Then presentation.Close()
            ' Quitting only when the count is zero leaves a PowerPoint instance running if it has
            ' other presentations open.
            If PowerPointApp IsNot Nothing AndAlso PowerPointApp.Presentations.Count = 0 Then PowerPointApp.Quit()
            ResetCulture()
        End Try
    End Sub

End Class
