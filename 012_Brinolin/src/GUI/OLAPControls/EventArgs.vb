' Carries data for report events in the OLAP controls: one class bundles a report, its data
' container and an untyped consumer, all fixed at construction, while another holds a replaceable
' cube list for a report-add request.
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls

#Region " Report Events "

    Public Class ReportEventArgs
        Inherits EventArgs

        Private _report As Report
        Private _olapDataContainer As OLAPDataContainer
        Private _olapDataConsumer As Object

        ''' <summary>
        ''' Stores the three references exactly as given; Nothing is accepted and later returned
        ''' unchanged by the properties.
        ''' </summary>
        Public Sub New(ByVal report As Report, _
                       ByVal olapDatacontainer As OLAPDataContainer, _
                       ByVal olapDataConsumer As Object)
            Try
                _report = report
                _olapDataContainer = olapDatacontainer
                _olapDataConsumer = olapDataConsumer
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        Public ReadOnly Property Report() As Report
            Get
                Return _report
            End Get
        End Property


        Public ReadOnly Property OLAPDatacontainer() As OLAPDataContainer
            Get
                Return _olapDataContainer
            End Get
        End Property
        ''' <summary>
        ''' Typed as Object, so handlers must cast it to whatever consumer type they expect.
        ''' </summary>
        Public ReadOnly Property OLAPDataConsumer() As Object
            Get
                Return _olapDataConsumer
            End Get
        End Property


    End Class

    Public Class ReportAddRequestEventArgs
        Inherits EventArgs

        Dim _cubes As ArrayList

        ''' <summary>
        ''' Starts with an empty list, so Cubes is never Nothing unless someone assigns Nothing
        ''' through the setter.
        ''' </summary>
        Public Sub New()
            _cubes = New ArrayList
        End Sub

        ''' <summary>
        ''' A handler can either add cubes to this list or replace the whole list, and whoever
        ''' raised the event sees either change through this same instance.
        ''' </summary>
        Public Property Cubes() As ArrayList
            Get
                Return _cubes
            End Get

            Set(ByVal Value As ArrayList)
                _cubes = Value
            End Set
        End Property

    End Class

#End Region

End Namespace
