' Links each Report to the tab page, layout manager, dimension manager, content object and filter
' slider that show it, along with a selected flag, and keeps these links in a searchable list.
' RelationCollection is one such link, and Relations is an ArrayList of them. Every lookup in
' Relations compares by reference, scans in insertion order, and returns the first match, or
' Nothing if there is none. SetSelectedReport and GetSelectedReport work together through the
' Selected flags of the entries that share a tab page.
Imports Brinolin.GUI.OLAPControls

Public Class RelationCollection
    Dim _report As Report
    Dim _layoutManager As LayoutManager
    Dim _DimensionManager As DimensionManager
    Dim _tab As Tabpage
    Dim _content As Object
    Dim _olapFilterSlider As OLAPFilterSlider
    ''' <summary>
    ''' Starts False and changes only through the Selected setter, which SetSelectedReport uses.
    ''' </summary>
    Dim _bSelected As Boolean

    Public Sub New(ByVal report As Report, ByVal layoutManager As LayoutManager, ByVal DimensionManager As DimensionManager, _
                   ByVal tabPage As Tabpage, ByVal content As Object, ByVal olapFilterSlider As OLAPFilterSlider)
        _report = report
        _layoutManager = layoutManager
        _DimensionManager = DimensionManager
        _tab = tabPage
        _content = content
        _olapFilterSlider = olapFilterSlider
    End Sub
    ''' <summary>
    ''' Leaves every other field Nothing, which is the shape FindNewRelationCollection looks for.
    ''' </summary>
    Public Sub New(ByVal report As Report)
        _report = report
    End Sub
    Public Property Report() As Report
        Get
            Return _report
        End Get
        Set(ByVal Value As Report)
            _report = Value
        End Set
    End Property
    Public Property Selected() As Boolean
        Get
            Return _bSelected
        End Get
        Set(ByVal Value As Boolean)
            _bSelected = Value
        End Set
    End Property
    Public Property LayoutManager() As LayoutManager
        Get
            Return _layoutManager
        End Get
        Set(ByVal Value As LayoutManager)
            _layoutManager = Value
        End Set
    End Property
    Public Property DimensionManager() As DimensionManager
        Get
            Return _DimensionManager
        End Get
        Set(ByVal Value As DimensionManager)
            _DimensionManager = Value
        End Set
    End Property
    Public Property Tabpage() As Tabpage
        Get
            Return _tab
        End Get
        Set(ByVal Value As Tabpage)
            _tab = Value
        End Set
    End Property
    Public Property Content() As Object
        Get
            Return _content
        End Get
        Set(ByVal Value As Object)
            _content = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the filter slider field; FindNewRelationCollection does not test it when deciding
    ''' whether an entry is new.
    ''' </summary>
    Public Property ColorSlider() As OLAPFilterSlider
        Get
            Return _olapFilterSlider
        End Get
        Set(ByVal Value As OLAPFilterSlider)
            _olapFilterSlider = Value
        End Set
    End Property
End Class
''' <summary>
''' Items are stored untyped, and each loop converts them to RelationCollection, so any other item
''' type raises an InvalidCastException during the scan.
''' </summary>
Public Class Relations
    Inherits ArrayList

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Touches only entries whose Tabpage is tabPage: for example, with entries A and B on that
    ''' page, passing B's report sets A to False and B to True. Entries on other pages keep their
    ''' flags, and a report not on the page leaves every entry of that page unselected.
    ''' </summary>
    Public Sub SetSelectedReport(ByVal tabPage As Tabpage, ByVal rpt As Report)
        Try
            Dim relationCollection As RelationCollection
            For Each relationCollection In Me
                If relationCollection.Tabpage Is tabPage Then
                    If relationCollection.Report Is rpt Then
                        relationCollection.Selected = True
                    Else
                        relationCollection.Selected = False
                    End If
                End If
            Next
        Catch ex As Exception
            ' The rethrow keeps the message and the cause as InnerException, but the thrown type
            ' is always plain Exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the Report of the first selected entry on the page; Nothing when the page has no
    ''' entries or none of them is selected.
    ''' </summary>
    Public Function GetSelectedReport(ByVal tabPage As Tabpage) As Report
        Dim rel As RelationCollection
        Dim bFound As Boolean = False
        Try
            For Each rel In Me
                If rel.Tabpage Is tabPage Then
                    If rel.Selected Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next

            ' bFound is needed because a loop that ends without Exit For leaves rel holding the
            ' last item visited, not a match.
            If bFound Then
                Return rel.Report
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Finds the first entry that has a report but no content, dimension manager, layout manager or
    ''' tab page, as built by the one-argument constructor.
    ''' </summary>
    Public Function FindNewRelationCollection() As RelationCollection
        Try
            Dim relationCollection As RelationCollection
            Dim bFound As Boolean = False
            For Each relationCollection In Me
                ' And does not short-circuit, so all five getters are read even after one test
                ' fails.
                If Not relationCollection.Report Is Nothing _
                And relationCollection.Content Is Nothing _
                And relationCollection.DimensionManager Is Nothing _
                And relationCollection.LayoutManager Is Nothing _
                And relationCollection.Tabpage Is Nothing Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound Then
                Return relationCollection
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing both when no entry holds rpt and when the matching entry has no dimension
    ''' manager, since the local starts as Nothing.
    ''' </summary>
    Public Function FindDimensionManager(ByVal rpt As Report) As DimensionManager
        Dim rel As RelationCollection
        Dim dimensionManager As DimensionManager
        Try
            For Each rel In Me
                If rel.Report Is rpt Then
                    dimensionManager = rel.DimensionManager
                    Exit For
                End If
            Next

            Return dimensionManager
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns a new list, possibly empty, of the matching entries in list order.
    ''' </summary>
    Public Function FindRelationCollections(ByVal tabPage As Tabpage) As ArrayList
        Try
            Dim relationAry As New ArrayList
            Dim rel As RelationCollection
            For Each rel In Me
                If rel.Tabpage Is tabPage Then
                    relationAry.Add(rel)
                End If
            Next

            Return relationAry

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' The result lines up index for index with FindRelationCollections for the same page, and
    ''' errors here come out as ApplicationException.
    ''' </summary>
    Public Function GetReports(ByVal tabPage As Tabpage) As ArrayList
        Try
            Dim reportAry As New ArrayList
            Dim rel As RelationCollection
            For Each rel In Me
                If rel.Tabpage Is tabPage Then
                    reportAry.Add(rel.Report)
                End If
            Next

            Return reportAry

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' If the scan throws, the catch block ends the function and it returns False by default.
    ''' </summary>
    Public Function ExistsTabpage(ByVal tabPage As Tabpage) As Boolean
        Dim bFound As Boolean = False
        Try
            Dim rel As RelationCollection

            For Each rel In Me
                If rel.Tabpage Is tabPage Then
                    bFound = True
                    Exit For
                End If
            Next
            Return bFound
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' The overload is chosen by the argument's static type, so an argument typed Report or
    ''' OLAPDataContainer calls those versions instead of this Content match.
    ''' </summary>
    Public Function FindRelationCollection(ByVal olapDataConsumer As Object) As RelationCollection
        Try
            Dim bFound As Boolean
            Dim rel As RelationCollection

            bFound = False
            For Each rel In Me
                If rel.Content Is olapDataConsumer Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                Return rel
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    Public Function FindRelationCollection(ByVal olapDataContainer As OLAPDataContainer) As RelationCollection
        Try
            Dim bFound As Boolean
            Dim rel As RelationCollection

            bFound = False
            For Each rel In Me
                ' Each entry scanned before a match must have a Report; a Nothing report raises an
                ' exception, which is rethrown.
                If rel.Report.OlapDataContainer Is olapDataContainer Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                Return rel
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Passing Nothing returns the first entry without a report.
    ''' </summary>
    Public Function FindRelationCollection(ByVal report As Report) As RelationCollection
        Try
            Dim bFound As Boolean
            Dim rel As RelationCollection

            bFound = False
            For Each rel In Me
                If rel.Report Is report Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                Return rel
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
End Class
