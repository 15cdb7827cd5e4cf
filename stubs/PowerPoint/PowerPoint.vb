' Stand-in for PowerPoint automation (Microsoft.Office.Interop.PowerPoint), written from how this code calls it.
' Presentations hold slides (720 x 540 points) with pictures added from files; the pictures are kept in the
' presentation. SaveAs with ppSaveAsPresentation writes the stand-in's text form (a "slide" line per slide, then
' a "picture" line per picture: left, top, width, height, visible, image bytes in base64), which Open reads back;
' the image forms write one image per slide (Slide1.jpg, ...) into a folder named as the file without extension.
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO

Public Enum PpSaveAsFileType
    ppSaveAsPresentation = 1
    ppSaveAsGIF = 16
    ppSaveAsJPG = 17
    ppSaveAsPNG = 18
    ppSaveAsBMP = 19
    ppSaveAsEMF = 23
End Enum

Public Enum PpSlideLayout
    ppLayoutBlank = 12
End Enum

Public Class _Application
    Public Property Visible As MsoTriState
    ' PowerPoint runs once on a machine: every application object reaches the same presentations.
    Private Shared ReadOnly _presentations As New Presentations

    Public ReadOnly Property Presentations As Presentations
        Get
            Return _presentations
        End Get
    End Property

    Public ReadOnly Property ActivePresentation As _Presentation
        Get
            Return Presentations.Active
        End Get
    End Property

    ' There is no window to bring to the front.
    Public Sub Activate()
    End Sub

    Public Sub Quit()
        _presentations.Items.Clear()
    End Sub
End Class

Public Class Application
    Inherits _Application
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Presentations
    Friend ReadOnly Items As New List(Of _Presentation)

    ' The presentation opened or added last and not yet closed.
    Friend ReadOnly Property Active As _Presentation
        Get
            Return Items.LastOrDefault()
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Public Function Add(Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
        Dim presentation As New Presentation(Me)
        Items.Add(presentation)
        Return presentation
    End Function

    Public Function Open(FileName As String, Optional [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional Untitled As MsoTriState = MsoTriState.msoFalse, Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
        Dim presentation As New Presentation(Me)
        For Each line As String In File.ReadAllLines(FileName)
            Dim f() As String = line.Split(ControlChars.Tab)
            If f(0) = "slide" Then
                presentation.Slides.Add(presentation.Slides.Count + 1, PpSlideLayout.ppLayoutBlank)
            ElseIf f(0) = "picture" AndAlso f.Length = 7 AndAlso presentation.Slides.Count > 0 Then
                Dim n(3) As Single
                For i As Integer = 0 To 3
                    n(i) = Single.Parse(f(i + 1), CultureInfo.InvariantCulture)
                Next
                presentation.Slides.Item(presentation.Slides.Count).Shapes.Items.Add(New Shape(Convert.FromBase64String(f(6))) With {
                    .Left = n(0), .Top = n(1), .Width = n(2), .Height = n(3), .Visible = CType(f(5), MsoTriState)})
            ElseIf line.Length > 0 Then
                Throw New InvalidDataException(FileName & " is not a presentation in the stand-in's text form.")
            End If
        Next
        Items.Add(presentation)
        Return presentation
    End Function
End Class

Public Class _Presentation
    Private ReadOnly _owner As Presentations

    Friend Sub New(owner As Presentations)
        _owner = owner
    End Sub

    Public ReadOnly Property Slides As New Slides

    Public Sub Close()
        _owner.Items.Remove(Me)
    End Sub

    Public Sub SaveAs(FileName As String, Optional FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsPresentation, Optional EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoFalse)
        If FileFormat = PpSaveAsFileType.ppSaveAsPresentation Then
            Dim text As New System.Text.StringBuilder
            For Each slide As _Slide In Slides.Items
                text.Append("slide").Append(ControlChars.Lf)
                For Each s As Shape In slide.Shapes.Items
                    text.Append(String.Join(ControlChars.Tab, "picture", s.Left.ToString("R", CultureInfo.InvariantCulture), s.Top.ToString("R", CultureInfo.InvariantCulture),
                        s.Width.ToString("R", CultureInfo.InvariantCulture), s.Height.ToString("R", CultureInfo.InvariantCulture), CInt(s.Visible).ToString(CultureInfo.InvariantCulture),
                        Convert.ToBase64String(s.Bytes))).Append(ControlChars.Lf)
                Next
            Next
            File.WriteAllText(FileName, text.ToString())
            Return
        End If
        Dim format As ImageFormat = ImageFormat.Jpeg, extension As String = ".jpg"
        Select Case FileFormat
            Case PpSaveAsFileType.ppSaveAsGIF : format = ImageFormat.Gif : extension = ".gif"
            Case PpSaveAsFileType.ppSaveAsBMP : format = ImageFormat.Bmp : extension = ".bmp"
            Case PpSaveAsFileType.ppSaveAsPNG : format = ImageFormat.Png : extension = ".png"
            Case PpSaveAsFileType.ppSaveAsEMF : format = ImageFormat.Emf : extension = ".emf"
        End Select
        Dim folder As String = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(FileName)), Path.GetFileNameWithoutExtension(FileName))
        Directory.CreateDirectory(folder)
        For i As Integer = 1 To Slides.Count
            Using image As Bitmap = Slides.Item(i).Render()
                If format Is ImageFormat.Emf Then
                    ' GDI+ has no metafile encoder: the slide is drawn into a recorded metafile.
                    Using reference As New Bitmap(1, 1), rg As Graphics = Graphics.FromImage(reference)
                        Dim hdc As IntPtr = rg.GetHdc()
                        Try
                            Using mf As New Metafile(Path.Combine(folder, "Slide" & i & extension), hdc, New Rectangle(Point.Empty, image.Size), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual), g As Graphics = Graphics.FromImage(mf)
                                g.DrawImageUnscaled(image, 0, 0)
                            End Using
                        Finally
                            rg.ReleaseHdc(hdc)
                        End Try
                    End Using
                Else
                    image.Save(Path.Combine(folder, "Slide" & i & extension), format)
                End If
            End Using
        Next
    End Sub
End Class

Public Class Presentation
    Inherits _Presentation

    Friend Sub New(owner As Presentations)
        MyBase.New(owner)
    End Sub
End Class

Public Class Slides
    Friend ReadOnly Items As New List(Of _Slide)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ' Index is 1-based.
    Default Public ReadOnly Property Item(Index As Object) As _Slide
        Get
            Return Items(CInt(Index) - 1)
        End Get
    End Property

    Public Function Add(Index As Integer, Layout As PpSlideLayout) As _Slide
        Dim slide As New _Slide
        Items.Insert(Index - 1, slide)
        Return slide
    End Function
End Class

Public Class _Slide
    Public ReadOnly Property Shapes As New Shapes

    ' Draws the slide at 96 dpi (4/3 pixel a point) on white, with its visible pictures.
    Friend Function Render() As Bitmap
        Const scale As Single = 96.0F / 72.0F
        Dim image As New Bitmap(CInt(720 * scale), CInt(540 * scale))
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.White)
            For Each s As Shape In Shapes.Items
                If s.Visible <> MsoTriState.msoFalse Then
                    Using picture As Image = s.ToImage()
                        g.DrawImage(picture, s.Left * scale, s.Top * scale, s.Width * scale, s.Height * scale)
                    End Using
                End If
            Next
        End Using
        Return image
    End Function
End Class

Public Class Shapes
    Friend ReadOnly Items As New List(Of Shape)

    ' Width or height -1 keeps the picture's own size (pixels at its resolution, in points).
    Public Function AddPicture(FileName As String, LinkToFile As MsoTriState, SaveWithDocument As MsoTriState, Left As Single, Top As Single, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
        Dim s As New Shape(File.ReadAllBytes(FileName)) With {.Left = Left, .Top = Top, .Visible = MsoTriState.msoTrue}
        s.Width = If(Width = -1, s.OriginalSize.Width, Width)
        s.Height = If(Height = -1, s.OriginalSize.Height, Height)
        Items.Add(s)
        Return s
    End Function
End Class

Public Class Shape
    Friend ReadOnly Bytes As Byte()
    Friend ReadOnly OriginalSize As SizeF

    Friend Sub New(bytes As Byte())
        Me.Bytes = bytes
        Using picture As Image = ToImage()
            OriginalSize = New SizeF(picture.Width * 72.0F / picture.HorizontalResolution, picture.Height * 72.0F / picture.VerticalResolution)
        End Using
    End Sub

    Public Property Left As Single
    Public Property Top As Single
    Public Property Width As Single
    Public Property Height As Single
    Public Property Visible As MsoTriState

    ' Scaling from the top left keeps Left and Top.
    Public Sub ScaleHeight(Factor As Single, RelativeToOriginalSize As MsoTriState, Optional fScale As MsoScaleFrom = MsoScaleFrom.msoScaleFromTopLeft)
        Height = Factor * If(RelativeToOriginalSize = MsoTriState.msoFalse, Height, OriginalSize.Height)
    End Sub

    Public Sub ScaleWidth(Factor As Single, RelativeToOriginalSize As MsoTriState, Optional fScale As MsoScaleFrom = MsoScaleFrom.msoScaleFromTopLeft)
        Width = Factor * If(RelativeToOriginalSize = MsoTriState.msoFalse, Width, OriginalSize.Width)
    End Sub

    Friend Function ToImage() As Image
        Return Image.FromStream(New MemoryStream(Bytes))
    End Function
End Class
