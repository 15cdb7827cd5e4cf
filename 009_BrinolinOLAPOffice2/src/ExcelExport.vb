' Holds the settings for one export of query results to a worksheet: the OLAPData and ADOMD
' cellset to write, a sheet number, a start row and column, a report name and an image path. These
' are the same values ExcelHelper.CopytoExcel takes, except that the sheet is a number here rather
' than a worksheet. The five properties marked with SaveAttribute are Report, Sheet, Row, Col and
' ImagePath; OLAPData and Cellset carry no such mark.
Imports Brinolin.OLAP.Controls, Brinolin.OLAP.Data, Brinolin.GUI.Helper
Imports Brinolin.General.Attributes
Imports Microsoft.VisualBasic
Imports ADODB

Public Class ExcelExport

    Private _imgPath As String
    Private _cs As ADOMD.Cellset
    Private _iSheet As Integer
    Private _iRow As Integer
    Private _iCol As Integer
    ''' <summary>
    ''' Only the five-argument constructor sets this, and OLAPData has no setter, so instances built
    ''' any other way return Nothing.
    ''' </summary>
    Private _od As OLAPData
    Private _sReport As String

    Public Sub New(ByVal imagePath As String)
        _imgPath = imagePath
    End Sub

    ''' <summary>
    ''' The image path is empty here, while the five-argument constructor leaves it Nothing. Report
    ''' starts as Nothing in all three constructors.
    ''' </summary>
    Public Sub New()
        _imgPath = String.Empty
    End Sub

    ''' <summary>
    ''' Sheet, row and col are stored exactly as given, with no range check.
    ''' </summary>
    Public Sub New(ByVal od As OLAPData, ByVal cs As ADOMD.Cellset, ByVal sheet As Integer, ByVal row As Integer, ByVal col As Integer)
        _cs = cs
        _iSheet = sheet
        _iRow = row
        _iCol = col
        _od = od
    End Sub

    Public ReadOnly Property OLAPData() As OLAPData
        Get
            Return _od
        End Get
    End Property

    Public Property Cellset() As ADOMD.Cellset
        Get
            Return _cs
        End Get
        Set(ByVal Value As ADOMD.Cellset)
            _cs = Value
        End Set
    End Property

    <SaveAttribute("Report", True, SaveAttribute.ElementType.Attribute)> _
    Public Property Report() As String
        Get
            Return _sReport
        End Get
        Set(ByVal Value As String)
            _sReport = Value
        End Set
    End Property

    <SaveAttribute("Sheet", True, SaveAttribute.ElementType.Attribute)> _
    Public Property Sheet() As Integer
        Get
            Return _iSheet
        End Get
        Set(ByVal Value As Integer)
            _iSheet = Value
        End Set
    End Property

    <SaveAttribute("Row", True, SaveAttribute.ElementType.Attribute)> _
    Public Property Row() As Integer
        Get
            Return _iRow
        End Get
        Set(ByVal Value As Integer)
            _iRow = Value
        End Set
    End Property

    <SaveAttribute("Col", True, SaveAttribute.ElementType.Attribute)> _
    Public Property Col() As Integer
        Get
            Return _iCol
        End Get
        Set(ByVal Value As Integer)
            _iCol = Value
        End Set
    End Property

    <SaveAttribute("ImagePath", True, SaveAttribute.ElementType.Attribute)> _
    Public Property ImagePath() As String
        Get
            Return _imgPath
        End Get
        Set(ByVal value As String)
            _imgPath = value
        End Set
    End Property


End Class
