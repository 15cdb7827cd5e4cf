' Holds one OLAPData reference so it can be kept as a single entry. The constructor sets the
' reference, and the OLAPData property reads or replaces that same field.
Imports Brinolin.OLAP.Data
Namespace GUI.OLAPControls
Public Class UndoRedoItem

#Region " Private member variables "
    Private WithEvents _od As OLAPData
#End Region

#Region " Constructor "
    Public Sub New(ByVal od As OLAPData)
        MyBase.New()
        _od = od
    End Sub
#End Region

#Region " Public properties "
    Public Property OLAPData() As OLAPData
        Get
            Return _od
        End Get
        Set(ByVal Value As OLAPData)
            _od = Value
        End Set
    End Property
#End Region

End Class
End Namespace
