' Stand-in for the ComponentOne C1PrintPreview library, written from how this program calls it.
' The toolbar button type, its actions and the sub-controls of the preview.

Namespace C1.Win.C1PrintPreview

    ''' <summary>What a preview toolbar button does when clicked.</summary>
    Public Enum ToolBarButtonActionEnum
        None
        FileOpen
        FileSave
        FilePrint
        FilePageSetup
        FileReflow
        [Stop]
        ShowNavigationBar
        MouseHand
        MouseZoom
        MouseZoomOut
        MouseSelect
        FindText
        GoFirst
        GoPrev
        GoNext
        GoLast
        HistoryPrev
        HistoryNext
        ZoomOut
        ZoomIn
        ViewActualSize
        ViewFullPage
        ViewPageWidth
        ViewTwoPages
        ViewFourPages
        HelpShow
    End Enum

    Public Class PreviewToolBarButton
        Inherits ToolBarButton

        Public Property Action As ToolBarButtonActionEnum
    End Class

    Public Class PreviewToolBar
        Inherits ToolBar
    End Class

    Public Class PreviewStatusBar
        Inherits StatusBar
    End Class

    ''' <summary>Outline of the document (a PrintDocument has none, so it stays empty).</summary>
    Public Class OutlineView
        Inherits TreeView
    End Class

    ''' <summary>One thumbnail per page; selecting one shows that page.</summary>
    Public Class ThumbnailsView
        Inherits ListView
    End Class

    ''' <summary>Left-hand bar holding the outline and the page thumbnails.</summary>
    Public Class NavigationBar
        Inherits Panel
        Private ReadOnly _outline As New OutlineView With {.Dock = DockStyle.Fill, .Visible = False}
        Private ReadOnly _thumbs As New ThumbnailsView With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(_outline)
            Controls.Add(_thumbs)
        End Sub

        ''' <summary>Horizontal (X) and vertical (Y) space around the views.</summary>
        Public Shadows Property Padding As Point
            Get
                Return New Point(MyBase.Padding.Left, MyBase.Padding.Top)
            End Get
            Set(value As Point)
                MyBase.Padding = New Padding(value.X, value.Y, value.X, value.Y)
            End Set
        End Property

        Public ReadOnly Property OutlineView As OutlineView
            Get
                Return _outline
            End Get
        End Property

        Public ReadOnly Property ThumbnailsView As ThumbnailsView
            Get
                Return _thumbs
            End Get
        End Property
    End Class

End Namespace
