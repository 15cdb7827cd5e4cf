Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
Partial Public Class OLAPGauge

    ''' <summary>
    ''' Runs the query and builds one gauge of the chosen type per cell, row position by row
    ''' position. The gauge of cell (r, c) is labelled with the members of Axes(0).Positions(r) and
    ''' Axes(1).Positions(c), and its pointer holds the cell value on the scale SetValue derives from
    ''' the cellset's smallest and largest values, unless the gauge options fix the scale. An empty
    ''' cell counts as 0, and a text value leaves the pointer at NaN. Without row and column
    ''' dimensions no gauge is built. GetOLAPData gives the new gauges the options of those they replace.
    ''' </summary>
    Public Sub AddData()
        Dim v As Object
        Dim bNumeric As Boolean
        Dim d As Double
        Try
            ResetGauge()
            _bDataFetched = False
            If Not CanGetData() Then Exit Sub
            _cs = MDXBuilder.GETOLAPData(_od, False)
            If _cs.Axes.Count <> 2 Then Exit Sub
            For r As Integer = 0 To _cs.Axes(0).Positions.Count - 1
                For c As Integer = 0 To _cs.Axes(1).Positions.Count - 1
                    v = _cs.Item(r, c).Value
                    bNumeric = v Is Nothing OrElse (Not TypeOf v Is String AndAlso IsNumeric(v))
                    If v Is Nothing Then
                        d = 0
                    ElseIf bNumeric Then
                        d = CDbl(v)
                    Else
                        d = Double.NaN
                    End If
                    If _enmGaugeType = GaugeType.Linear Then
                        AddLinearGauge(d, GetLabel(r, c), bNumeric)
                    Else
                        AddCircularGauge(d, GetLabel(r, c), bNumeric)
                    End If
                Next
            Next
            _bDataFetched = _cs.Axes(0).Positions.Count <> 0 And _cs.Axes(1).Positions.Count <> 0
            RaiseEvent DataRetrieved(Me, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

End Class
End Namespace
