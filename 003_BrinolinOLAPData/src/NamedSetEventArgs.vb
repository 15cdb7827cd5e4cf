' Carries the dimension and hierarchy of a named set that NamedSetList has added or removed, so
' handlers know which hierarchy changed; both values are fixed at construction.
Option Explicit On
Option Strict On

Public Class NamedSetEventArgs
    Inherits EventArgs

    Dim _sDimension As String
    Dim _sHierarchy As String

    Public Sub New(ByVal dimension As String, ByVal hierarchy As String)
        _sDimension = dimension
        _sHierarchy = hierarchy
    End Sub

    Public ReadOnly Property Dimension() As String
        Get
            Return (_sDimension)
        End Get
    End Property

    Public ReadOnly Property Hierarchy() As String
        Get
            Return (_sHierarchy)
        End Get
    End Property
End Class
