' Defines the contract for components that hold OLAP data: events for the context menu, creation,
' selection and the start and end of data retrieval, plus the selected item and OLAP data. The
' event-args class passes container and consumer as untyped objects, and the attribute lets a
' class declare itself a consumer, which OLAPHelper reads.
Imports Brinolin.OLAP.Data

Public Interface IOLAPDataConsumer

    Event BeforeContextMenuIsShown(ByVal sender As Object, ByVal e As Brinolin.GUI.Controls.CustomMenuItemEventArgs)
    Event OLAPDataConsumerCreated(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs)
    Event DataRetrieved(ByVal sender As Object, ByVal e As EventArgs)
    Event BeforeDataRetrieved(ByVal sender As Object, ByVal e As EventArgs)
    Event OLAPDataConsumerSelected(ByVal sender As Object, ByVal e As OLAPDataConsumerEventArgs)

    ReadOnly Property SelectedItem() As Object
    Property OLAPData() As OLAPData
    Function GetOLAPDataFromSelection() As Brinolin.OLAP.Data.OLAPData

End Interface

Public Class OLAPDataConsumerEventArgs
    Inherits System.EventArgs

    Private _olapDataConsumer As Object
    Private _olapDataContainer As Object

    ''' <summary>
    ''' The container comes first and the consumer second, so callers must not swap the two
    ''' arguments.
    ''' </summary>
    Public Sub New(ByVal olapDataContainer As Object, ByVal olapDataConsumer As Object)
        _olapDataConsumer = olapDataConsumer
        _olapDataContainer = olapDataContainer
    End Sub

    Public ReadOnly Property OLAPDataContainer() As Object
        Get
            Return _olapDataContainer
        End Get
    End Property

    Public ReadOnly Property OLAPDataConsumer() As Object
        Get
            Return _olapDataConsumer
        End Get
    End Property

End Class

''' <summary>
''' With allowMultiple False a class carries at most one instance.
''' </summary>
<AttributeUsageAttribute(AttributeTargets.Class, allowMultiple:=False)> _
Public Class OLAPDataConsumerAttribute
    Inherits Attribute

    Private _bIsOLAPConsumer As Boolean

    ''' <summary>
    ''' The flag may be False, so having the attribute is not enough to mark a consumer.
    ''' </summary>
    Public Sub New(ByVal isOLAPConsumer As Boolean)
        _bIsOLAPConsumer = isOLAPConsumer
    End Sub

    Public ReadOnly Property IsOLAPConsumer() As Boolean
        Get
            Return _bIsOLAPConsumer
        End Get
    End Property

End Class
