''' <summary>
''' Read-only event data for a selected member: dimension, hierarchy, caption and unique name. Each
''' value is set once by the constructor and returned unchanged by its property, with no validation,
''' so a Nothing passed in comes back out as Nothing. The constructor always replaces the
''' String.Empty initializer on the dimension field.
''' </summary>
Public Class MemberSelectedEventArgs
    Inherits EventArgs

    Private _sCaption As String
    Private _sUniqueName As String
    Private _sDimension As String = String.Empty
    Private _sHierarchy As String

    Public Sub New(ByVal dimension As String, ByVal hierarchy As String, ByVal caption As String, ByVal uniqueName As String)
        MyBase.New()
        _sDimension = dimension
        _sHierarchy = hierarchy
        _sCaption = caption
        _sUniqueName = uniqueName
    End Sub

    Public ReadOnly Property Caption() As String
        Get
            Return _sCaption
        End Get
    End Property

    Public ReadOnly Property UniqueName() As String
        Get
            Return _sUniqueName
        End Get
    End Property

    ''' <summary>
    ''' Dimension.
    ''' </summary>
    Public ReadOnly Property Dimension() As String
        Get
            Return _sDimension
        End Get
    End Property

    ''' <summary>
    ''' Hierarchy.
    ''' </summary>
    Public ReadOnly Property Hierarchy() As String
        Get
            Return _sHierarchy
        End Get
    End Property

End Class
