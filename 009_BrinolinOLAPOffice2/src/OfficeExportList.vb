' Groups the Excel or PowerPoint export entries of one named export with the target application,
' the Office file and an existing-file flag. Add admits only ExcelExport and PowerpointExport
' objects. GetMaxSheet and GetMaxSlide give the highest sheet or slide number, which the export
' routine creates before placing entries. The application is saved through the string property
' OfficeApplication, converted to and from the enum. CompareTo orders lists by NamedExport.
Imports Brinolin.OLAP.Office2.OfficeExportHelper
Imports Brinolin.General.Attributes

Public Class OfficeExportList
    Inherits ArrayList
    Implements IComparable

    Private _enmOfficeApp As OfficeApp
    Private _sNamedExport As String
    Private _sOfficeFile As String
    Private _bExistingFile As Boolean
    Public Sub New(ByVal officeApp As OfficeApp)
        _enmOfficeApp = officeApp
    End Sub
    Public Sub New(ByVal namedExport As String, ByVal officeApp As OfficeApp)
        _sNamedExport = namedExport
        _enmOfficeApp = officeApp
    End Sub
    ''' <summary>
    ''' Leaves OfficeApp at Excel, the enum's first member and default value, until a value is
    ''' assigned.
    ''' </summary>
    Public Sub New()
        'required for serialization
    End Sub
    Public Overrides Function Add(ByVal value As Object) As Integer
        Try
            ' Exact type checks, so subclasses are refused as well; any other object is not stored
            ' and the function returns 0.
            If value.GetType Is GetType(ExcelExport) Then
                Return MyBase.Add(value)
            ElseIf value.GetType Is GetType(PowerpointExport) Then
                Return MyBase.Add(value)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    <SaveAttribute("OfficeFile")> _
    Public Property OfficeFile() As String
        Get
            Return _sOfficeFile
        End Get
        Set(ByVal Value As String)
            _sOfficeFile = Value
        End Set
    End Property
    <SaveAttribute("NamedExport")> _
    Public Property NamedExport() As String
        Get
            Return _sNamedExport
        End Get
        Set(ByVal Value As String)
            _sNamedExport = Value
        End Set
    End Property
    <SaveAttribute("ExistingFile")> _
    Public Property ExistingFile() As Boolean
        Get
            Return _bExistingFile
        End Get
        Set(ByVal Value As Boolean)
            _bExistingFile = Value
        End Set
    End Property
    Public Function GetMaxSlide() As Integer
        Try
            Dim iSlideCount As Integer = 1
            ' Starting at 1 means an empty list, or one without PowerPoint entries, still reports
            ' one slide; slides 2, 5 and 3 give 5.
            Dim iLastSlide As Integer = 1
            For Each obj As Object In Me
                If obj.GetType Is GetType(PowerpointExport) Then
                    Dim ppexport As PowerpointExport = CType(obj, PowerpointExport)
                    If ppexport.Slide > iLastSlide Then
                        iLastSlide = ppexport.Slide
                    End If
                End If
            Next
            Return iLastSlide
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
    Public Function GetMaxSheet() As Integer
        Try
            Dim iSheetCount As Integer = 1
            ' Same rule for sheets: without ExcelExport entries the result is 1, the workbook's
            ' first sheet.
            Dim iLastSheet As Integer = 1
            For Each obj As Object In Me
                If obj.GetType Is GetType(ExcelExport) Then
                    Dim xlExport As ExcelExport = CType(obj, ExcelExport)
                    If xlExport.Sheet > iLastSheet Then
                        iLastSheet = xlExport.Sheet
                    End If
                End If
            Next
            Return iLastSheet
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Property OfficeApp() As OfficeApp
        Get
            Return _enmOfficeApp
        End Get
        Set(ByVal Value As OfficeApp)
            _enmOfficeApp = Value
        End Set
    End Property
    <SaveAttribute("OfficeApp")> _
    Public Property OfficeApplication() As String
        Get
            Return _enmOfficeApp.ToString()
        End Get
        Set(ByVal Value As String)
            ' Enum.Parse matches names case-sensitively and throws for text other than Excel or
            ' Powerpoint.
            _enmOfficeApp = CType([Enum].Parse(GetType(OfficeApp), Value), OfficeApp)
        End Set
    End Property
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Try
            ' obj is read late-bound, so it must expose NamedExport; returning 1 when obj's name
            ' sorts before this one puts lists in ascending name order when sorted.
            If obj.NamedExport < NamedExport Then
                Return 1
            ElseIf obj.NamedExport = NamedExport Then
                Return 0
            Else
                Return -1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
End Class
