' Defines two event-argument types that the OLAP controls use to pass data to event handlers.
' NamedSetEventArgs carries a named set's name, dimension, hierarchy, MDX text and location.
' MemberClickedEventArgs carries a member's dimension, hierarchy, caption and unique name. Both
' are filled by their constructors.
Imports Microsoft.Office.Interop.Owc11

Imports Brinolin.OLAP.Data.OLAPObjectHelper

Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants

Namespace GUI.OLAPControls

#Region "NamedSetEventArgs"
    ''' <summary>
    ''' Name, MDX, Dimension and Hierarchy have setters but Location does not. A handler can
    ''' therefore rewrite the four strings on the args object, and any code holding the same object
    ''' sees the change after the handler returns. Location keeps the value passed to the
    ''' constructor.
    ''' </summary>
    Public Class NamedSetEventArgs : Inherits EventArgs
        Private _sName, _sMDX, _sDimension, _sHierarchy As String
        Private _enmLocation As NamedSet.NamedSetLocation
        ''' <summary>
        ''' The parameter order is name, dimension, hierarchy, mdx, then location. All four strings
        ''' share one type, so swapped arguments compile without any warning.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal dimension As String, ByVal hierarchy As String, ByVal mdx As String, ByVal location As NamedSet.NamedSetLocation)
            _sName = name
            _sDimension = dimension
            _sMDX = mdx
            _sHierarchy = hierarchy
            _enmLocation = location
        End Sub
        Public Property Name() As String
            Get
                Return _sName
            End Get
            Set(ByVal value As String)
                _sName = value
            End Set
        End Property
        Public Property MDX() As String
            Get
                Return _sMDX
            End Get
            Set(ByVal value As String)
                _sMDX = value
            End Set
        End Property
        Public Property Dimension() As String
            Get
                Return _sDimension
            End Get
            Set(ByVal value As String)
                _sDimension = value
            End Set
        End Property
        Public Property Hierarchy() As String
            Get
                Return _sHierarchy
            End Get
            Set(ByVal value As String)
                _sHierarchy = value
            End Set
        End Property
        Public ReadOnly Property Location() As NamedSet.NamedSetLocation
            Get
                Return _enmLocation
            End Get
        End Property
    End Class
#End Region

#Region "MemberClickedEventArgs"
    Public Class MemberClickedEventArgs : Inherits EventArgs
        Private _sCaption, _sUniqueName, _sDimension, _sHierarchy As String
        ''' <summary>
        ''' The parameter order is dimension, hierarchy, caption, uniqueName, which differs from the
        ''' field order. Every property is read-only, so handlers cannot change what they receive.
        ''' </summary>
        Public Sub New(ByVal dimension As String, ByVal hierarchy As String, ByVal caption As String, ByVal uniqueName As String)
            _sCaption = caption
            _sUniqueName = uniqueName
            _sDimension = dimension
            _sHierarchy = hierarchy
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
        Public ReadOnly Property Dimension() As String
            Get
                Return _sDimension
            End Get
        End Property
        Public ReadOnly Property Hierarchy() As String
            Get
                Return _sHierarchy
            End Get
        End Property
    End Class
#End Region

End Namespace
