' Collects pending writeback edits and sends them to an OLAP cube. An edit is keyed either by a
' grid cell's row and column or by a chart data point, and adding an edit replaces any earlier
' edit with the same key. Writeback builds one MDX UPDATE CUBE statement per entry, from the
' single slicer members plus the members of the cell's axis positions, and runs each statement in
' its own transaction on an ADODB connection. The thread culture is set to en-US for the whole run
' and then restored. The public methods hand errors to ClientHelper.HandleException, while
' FindWriteback rethrows them wrapped.
Imports Dundas.Charting.WinControl
Imports Brinolin.OLAP.Data
Imports ADODB
Imports System.Globalization

Namespace GUI.OLAPControls
	Public Class WritebackValueList
		Inherits ArrayList

#Region "Members"
        ''' <summary>
        ''' Holds the culture saved by SetCulture so that ResetCulture can restore it; both
        ''' UpdateCube overloads set it at the start and restore it in Finally.
        ''' </summary>
        Private _cultureInfo As CultureInfo
#End Region

#Region "Constructors"
		Public Sub New()
			MyBase.New()
        End Sub
#End Region

#Region "Public Methods"
		''' <summary>
		''' Update the cube with all the writeback values
		''' </summary>
		Public Sub Writeback(ByVal grid As GUI.OLAPControls.OLAPGrid)
			Try
				' An empty list returns before any connection is opened, so no success message
				' appears.
				If Me.Count = 0 Then
					Exit Sub
				End If
				UpdateCube(grid)
			Catch ex As Exception
				Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
			End Try
		End Sub

		''' <summary>
		''' Update the cube with all the writeback values
		''' </summary>
		Public Sub Writeback(ByVal chart As GUI.OLAPControls.OLAPChart)
			Try
				If Me.Count = 0 Then
					Exit Sub
				End If
				UpdateCube(chart)
			Catch ex As Exception
			    Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
			End Try
		End Sub

		''' <summary>
		''' Add a writeback value to the collection
		''' </summary>
		Public Overloads Sub Add(ByVal row As Integer, ByVal col As Integer, ByVal value As Double)
			Try
				' Check if such a writeback is already done
				' If So delete the old one
				Dim wb As WritebackValue = FindWriteback(row, col)
				If Not wb Is Nothing Then
					Me.Remove(wb)
				End If

				' Add the new one
				wb = New WritebackValue(row, col, value)
				' With a single argument this resolves to the inherited ArrayList.Add(Object),
				' because neither overload here takes one parameter.
				Me.Add(wb)
			Catch ex As Exception
			    Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
			End Try
		End Sub

		''' <summary>
		''' Add a writeback value to the collection
		''' </summary>
		''' <param name="s">Series</param>
		''' <param name="dp">Datapoint</param>
		Public Overloads Sub Add(ByVal s As Series, ByVal dp As OLAPDataPoint)
			Try
				' Check if such a writeback is already done
				' If So delete the old one
				Dim wb As WritebackValue = FindWriteback(dp)
				If Not wb Is Nothing Then
					Me.Remove(wb)
				End If

				' Add the new one
				wb = New WritebackValue(s, dp)
				Me.Add(wb)
			Catch ex As Exception
			    Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
			End Try
		End Sub

		''' <summary>
		''' Delete an existing writeback
		''' </summary>
		Public Sub RemoveWriteback(ByVal row As Integer, ByVal col As Integer)
			Try
				' Exit For must follow the removal, because changing an ArrayList while
				' enumerating it makes the next step of the enumerator throw.
				For Each wb As WritebackValue In Me
					If wb.Row = row And wb.Col = col Then
						MyBase.Remove(wb)
                        Exit For
					End If
				Next
			Catch ex As Exception
			    Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
			End Try
		End Sub

		''' <summary>
		''' Find Writeback for a provided datapoint
		''' </summary>
		''' <param name="dp">Datapoint to find</param>
		Public Function FindWriteback(ByVal dp As OLAPDataPoint) As WritebackValue
            Dim item As WritebackValue
            Dim found As Boolean = False
			Try
				' After the loop, item still holds the last element enumerated. For example, with
				' entries (1,2) and (3,4), a search for (5,6) ends with item = (3,4), so the found
				' flag decides between item and Nothing.
				For Each item In Me
					If item.OLAPDatapoint Is dp Then
						found = True
						Exit For
					End If
				Next
				If found Then
					Return item
				Else
					Return Nothing
				End If

			Catch ex As Exception
				' Wraps the exception with the same message and keeps the original as
				' InnerException.
				Throw New Exception(ex.Message, ex)
			End Try
		End Function

		''' <summary>
		''' Find Writeback for a given row and col index
		''' </summary>
		Public Function FindWriteback(ByVal row As Integer, ByVal col As Integer) As WritebackValue
            Dim item As WritebackValue
            Dim found As Boolean = False
            Try
				' Same search as the data-point overload, but it matches on the row and column
				' pair; the first match wins.
				For Each item In Me
					If item.Row = row And item.Col = col Then
						found = True
						Exit For
					End If
				Next
				If found Then
					Return item
				Else
					Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
		End Function
#End Region

#Region "Private Methods"
		''' <summary>
		''' Position indices come from the grid index minus the fixed header count. With Rows.Fixed
		''' = 2, Row 5 selects position 3 of Axes(0), and that position contributes Cols.Fixed
		''' members. With Cols.Fixed = 1, Col 4 selects position 3 of Axes(1), which contributes
		''' Rows.Fixed - 1 members.
		''' </summary>
		Private Sub UpdateCube(ByVal grid As GUI.OLAPControls.OLAPGrid)
            Dim conn As ADODB.Connection = New ADODB.ConnectionClass
            Dim command As Command = New ADODB.CommandClass
            Dim dimcon As DimensionContainer
            Dim sb As New Text.StringBuilder
            Dim connectionString As New Text.StringBuilder
            Dim i As Integer
            Dim j As Integer
            Dim m As ADOMD.Member
            Dim rs As ADODB.Recordset = New ADODB.Recordset
            Dim inTransaction As Boolean = False

            Try
                ' Set the Correct Regional Settings
                SetCulture()

                ' The connection string is built from the grid's OLAPData, so the update targets
                ' the same source the grid was queried from.
                connectionString.Append(Brinolin.OLAP.Data.MDXBuilder.GetConnectionString(grid.OLAPData))
                conn.ConnectionString = connectionString.ToString()
                conn.Open()

                ' Add the UserDefined Properties
                Dim globalSet As String = "USE_EQUAL_ALLOCATION"
                For Each wb As WritebackValue In Me
                    sb = New Text.StringBuilder
                    sb.Append("UPDATE CUBE [")
                    sb.Append(grid.OLAPData.Cube + "]")
                    sb.Append(" SET ")
                    sb.Append("(")

                    ' Add Tuple for all selected Selection dimensions
                    For Each dimcon In grid.OLAPData.DimensionList
                        ' A slicer dimension must have exactly one member to name one cell. More
                        ' than one member throws, and an empty unique name throws the same
                        ' message. A slicer with no members adds nothing here.
                        If dimcon.DimType = DimensionContainer.DimensionType.Slicer Then
                            If dimcon.MDXList.Count > 1 Then
                                Throw New Exception("More than one member is chosen in dimension '" + dimcon.Dimension + "'.This is not allowed.")
                            End If

                            If dimcon.MDXList.Count = 1 Then
                                If dimcon.MDXList(0).uniqueName.Length = 0 Then
                                    Throw New Exception("More than one member is chosen in dimension '" + dimcon.Dimension + "'.This is not allowed.")
                                End If
                                sb.Append(dimcon.MDXList(0).UniqueName)
                                sb.Append(",")
                            End If
                        End If
                    Next

                    ' Add Tuple for Column Dimensions
                    For i = 0 To grid.Cols.Fixed - 1
                        ' Members are taken by index from the CellSet that the grid currently
                        ' shows, so the CellSet must still match the grid layout when the edit was
                        ' made.
                        m = CType(grid.CellSet.Axes(0).Positions((wb.Row - grid.Rows.Fixed)).Members(i), ADOMD.Member)
                        sb.Append(m.UniqueName)
                        sb.Append(",")
                    Next

                    ' Add Tuple for Row Dimensions
                    For j = 1 To grid.Rows.Fixed - 1
                        m = CType(grid.CellSet.Axes(1).Positions((wb.Col - grid.Cols.Fixed)).Members(j - 1), ADOMD.Member)
                        sb.Append(m.UniqueName)
                        sb.Append(",")
                    Next
                    ' Drops the trailing comma left after the last member. An example result is
                    ' UPDATE CUBE [Sales] SET ([Store].[North],[Product].[A]).Value=1234.5
                    ' USE_EQUAL_ALLOCATION.
                    sb = sb.Remove(sb.Length - 1, 1)
                    ' Because the culture is en-US, 1234.5 is written as "1234.5" and not
                    ' "1234,5", which would break the MDX statement.
                    sb.Append(").Value=" + wb.Value.ToString)
                    sb.Append(" " + globalSet)

                    ' Each entry commits on its own. If a later entry fails, earlier entries stay
                    ' written and only the open transaction is rolled back.
                    conn.BeginTrans()
                    ' Lets the Catch block roll back only when a transaction is actually open, for
                    ' example when Execute throws.
                    inTransaction = True
                    command.CommandText = sb.ToString()
                    command.ActiveConnection = conn
                    command.Execute()
                    conn.CommitTrans()
                    inTransaction = False

                Next
                ' Appears only after every entry has been executed without error.
                MessageBox.Show("The value(s) has been written to the cube.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                If inTransaction Then
                    conn.RollbackTrans()
                End If
                Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
            Finally
                ' Set The Original regional settings back
                ResetCulture()
                ' Closes the connection only if its open bit is set, which covers the case where
                ' Open itself failed.
                If (conn.State And CInt(ObjectStateEnum.adStateOpen)) <> 0 Then
                    conn.Close()
                End If
            End Try
        End Sub

        Private Sub SetCulture()

            Try
                ' Set the Correct Regional Settings
                _cultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                ' Switches the thread to en-US so that Double.ToString produces a period as the
                ' decimal separator.
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

        Private Sub ResetCulture()
            Try
                ' Restores the culture captured by the most recent SetCulture call.
                System.Threading.Thread.CurrentThread.CurrentCulture = _cultureInfo
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Chart counterpart of the grid update. The category tuple comes from the data point's
        ''' index in its series, and the series tuple comes from the series' index in chart.Series.
        ''' The value is read from the point itself instead of the stored Value.
        ''' </summary>
        Private Sub UpdateCube(ByVal chart As GUI.OLAPControls.OLAPChart)
            Dim conn As ADODB.Connection = New ADODB.ConnectionClass
            Dim command As Command = New ADODB.CommandClass
            Dim dimcon As DimensionContainer
            Dim sb As New Text.StringBuilder
            Dim connectionString As New Text.StringBuilder
            Dim i As Integer
            Dim j As Integer
            Dim m As ADOMD.Member
            Dim rs As ADODB.Recordset = New ADODB.Recordset
            Dim s As Series
            Dim inTransaction As Boolean = False

            Try

                ' Set the Correct Regional Settings
                SetCulture()

                connectionString.Append(Brinolin.OLAP.Data.MDXBuilder.GetConnectionString(chart.OLAPData))
                conn.ConnectionString = connectionString.ToString()
                conn.Open()

                ' Add the UserDefined Properties
                Dim globalSet As String = "USE_EQUAL_ALLOCATION"
                For Each wb As WritebackValue In Me
                    sb = New Text.StringBuilder
                    sb.Append("UPDATE CUBE [")
                    sb.Append(chart.OLAPData.Cube + "]")
                    sb.Append(" SET ")
                    sb.Append("(")

                    ' Add Tuple for all selected Selection dimensions
                    For Each dimcon In chart.OLAPData.DimensionList
                        If dimcon.DimType = DimensionContainer.DimensionType.Slicer Then
                            If dimcon.MDXList.Count > 1 Then
                                Throw New Exception("More than one member is chosen in dimension " + dimcon.Dimension + ".This is not allowed.")
                            End If

                            ' Unlike the grid version, a slicer with no members is not skipped: it
                            ' reaches MDXList(0) directly.
                            If dimcon.MDXList(0).uniqueName.Length = 0 Then
                                Throw New Exception("More than one member is chosen in dimension " + dimcon.Dimension + ".This is not allowed.")
                            End If
                            sb.Append(dimcon.MDXList(0).UniqueName)
                            sb.Append(",")
                        End If
                    Next

                    ' Add Tuple for Category Dimensions
                    i = wb.Series.Points.IndexOf(wb.OLAPDatapoint)
                    For Each m In chart.CellSet.Axes(0).Positions(i).Members
                        sb.Append(m.UniqueName + ",")
                    Next

                    For j = 0 To chart.Series.Count - 1
                        s = CType(chart.Series.Item(j), Series)

                        ' Comparison is by reference, so only the series that owns the edited
                        ' point adds the members of Axes(1) position j.
                        If (s Is wb.Series) Then
                            For Each m In chart.CellSet.Axes(1).Positions(j).Members
                                sb.Append(m.UniqueName + ",")
                            Next
                        End If
                    Next

                    sb = sb.Remove(sb.Length - 1, 1)
                    ' YValues(0) is read at writeback time, so the point's current value is sent.
                    sb.Append(").Value=" + wb.OLAPDatapoint.YValues(0).ToString)
                    sb.Append(" " + globalSet)

                    conn.BeginTrans()
                    inTransaction = True
                    command.CommandText = sb.ToString()
                    command.ActiveConnection = conn
                    command.Execute()
                    conn.CommitTrans()
                    inTransaction = False
                Next
                MessageBox.Show("The value(s) has been written to the cube.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                If inTransaction Then
                    conn.RollbackTrans()
                End If
                Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
            Finally
                ' Set The Original regional settings back
                ResetCulture()
                If (conn.State And CInt(ObjectStateEnum.adStateOpen)) <> 0 Then
                    conn.Close()
                End If
            End Try

        End Sub

#End Region
	End Class

End Namespace
