Imports Brinolin.GUI.Helper
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Constants.Constant
Imports Brinolin.OLAP.Data
Imports Brinolin.General.Exceptions

Imports System.IO


Namespace GUI.OLAPControls

	Public Class frmCopy

		Private grid As OLAPGrid

		''' <summary>
		''' The designer lists Comma Separated, HTML Table, XML, Tab Separated in that order, so the
		''' constructor's index 3 makes Tab Separated the default.
		''' </summary>
		Public Sub New(ByVal grid As OLAPGrid)
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call

			'Set Copy As combobox selection
			cmbCopyAs.SelectedIndex = 3

			'Save a reference to the caller
			Me.grid = grid

		End Sub

#Region " Event Handlers "

		Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

			Try

				'Check to see if we have to re-fetch data based on the user
				'changing his request
				If grid.OLAPData.DirtyFlag = True Then
					' Refresh first so the checks below see the re-fetched state.
					grid.GetOLAPData()
				End If

				'Make sure that the data has been fetched
				If grid.DataFetched = False Then
					MessageBox.Show("You must first retrieve data before you can export data.", _
					  "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				'Make sure the cellset is avaialble for use
				If grid.CellSet Is Nothing Then
					MessageBox.Show("You must first retrieve data before you can copy data.", _
					  "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If


				Dim copyFormat As CopyAs

				' Matches on the item text, so an item renamed in the designer falls through and
				' leaves copyFormat at the enum's zero value.
				Select Case cmbCopyAs.SelectedItem
					Case "Comma Separated"
						copyFormat = CopyAs.CommaSeparated
					Case "Tab Separated"
						copyFormat = CopyAs.TabSeparated
					Case "HTML Table"
						copyFormat = CopyAs.HtmlTable
					Case "XML"
						copyFormat = CopyAs.XML
				End Select

				'Copy to report
				CopyReport(copyFormat)

			Catch exp As Exception

				ClientHelper.HandleException(exp)

			End Try


		End Sub

		Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

			Try
				Me.Close()

				Me.Dispose()

				'This form is a child form of an PivotGrid
				'Destroy the pointer back to avoid a memory leak
				grid._frmCopy = Nothing

			Catch exp As Exception

				ClientHelper.HandleException(exp)

			End Try

		End Sub

		Public Sub SaveToFile(ByVal text As String, ByVal extension As String)

			Try

				'Save to a file if this is the case
				Dim saveDialogResult As DialogResult
				Dim saveDialog As New SaveFileDialog

				saveDialog.AddExtension = True
				saveDialog.DefaultExt = extension
				saveDialog.ValidateNames = True
				saveDialog.Title = "Save To File"
				' For extension "csv" the filter reads "csv files (*.csv)|*.csv".
				saveDialog.Filter = extension & " files (*." & extension & ")|*." & extension

				saveDialogResult = saveDialog.ShowDialog

				If saveDialogResult = DialogResult.OK Then

					Dim strFilename As String

					Try

						strFilename = saveDialog.FileName

						' FileMode.Create overwrites an existing file the user picked.
						Using fs As New FileStream(strFilename, FileMode.Create)
							Using f As New StreamWriter(fs)
								f.Write(text)
								f.Close()
							End Using
						End Using

						MessageBox.Show("File '" & strFilename & "' has been created.", _
						  "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)

					Catch exp As IOException

						' Write failures are reported and swallowed, so the caller sees no
						' exception.
						MessageBox.Show("Data cannot be exported to file '" & strFilename & _
						  "' because it is probably locked by another application.", "Claudia 2005", _
						  MessageBoxButtons.OK, MessageBoxIcon.Information)
						Return

					Catch exp As Exception

						MessageBox.Show(exp.GetBaseException.Message, "Claudia 2005", _
								  MessageBoxButtons.OK, MessageBoxIcon.Information)
						Return

					End Try

				End If

			Catch exp As Exception

				' Only failures while setting up or showing the dialog reach here; write errors
				' are handled inside.
				Throw New Exception(exp.Message, exp)

			Finally

			End Try

		End Sub

		''' <summary>
		''' Copies the report (all of it when "Copy all data" is checked, otherwise the selected
		''' cells) as comma or tab separated text, an HTML table or XML, to the clipboard or, with
		''' "Save to file", to a file the user picks. Header cells hold the member names and the
		''' other cells the formatted values of the grid's cellset.
		''' </summary>
		Public Sub CopyReport(ByVal format As CopyAs)
			Dim cs As ADOMD.Cellset = grid.CellSet
			Dim r1, c1, r2, c2, r, c As Integer
			Dim sb As New System.Text.StringBuilder
			Dim xml As New XmlDocument
			Dim xmlRow As XmlElement
			Dim sText As String
			If chkCopyEntire.Checked Then
				r1 = 1
				c1 = 0
				r2 = grid.Rows.Fixed - 1 + cs.Axes(0).Positions.Count
				c2 = grid.Cols.Fixed - 1 + cs.Axes(1).Positions.Count
			Else
				r1 = Math.Max(grid.Selection.r1, 1)
				c1 = grid.Selection.c1
				r2 = grid.Selection.r2
				c2 = grid.Selection.c2
			End If
			xml.AppendChild(xml.CreateElement("Report"))
			If format = CopyAs.HTMLTable Then sb.Append("<table border=""1"">" & vbCrLf)
			For r = r1 To r2
				If format = CopyAs.HTMLTable Then sb.Append("<tr>")
				xmlRow = xml.CreateElement("Row")
				xml.DocumentElement.AppendChild(xmlRow)
				For c = c1 To c2
					sText = GetCellText(cs, r, c)
					Select Case format
						Case CopyAs.CommaSeparated
							If c > c1 Then sb.Append(",")
							If sText.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then sText = """" & sText.Replace("""", """""") & """"
							sb.Append(sText)
						Case CopyAs.TabSeparated
							If c > c1 Then sb.Append(ControlChars.Tab)
							sb.Append(sText)
						Case CopyAs.HTMLTable
							If r < grid.Rows.Fixed Or c < grid.Cols.Fixed Then
								sb.Append("<th>" & System.Net.WebUtility.HtmlEncode(sText) & "</th>")
							Else
								sb.Append("<td align=""right"">" & System.Net.WebUtility.HtmlEncode(sText) & "</td>")
							End If
						Case CopyAs.XML
							xmlRow.AppendChild(xml.CreateElement("Cell")).InnerText = sText
					End Select
				Next
				If format = CopyAs.HTMLTable Then sb.Append("</tr>")
				If format <> CopyAs.XML Then sb.Append(vbCrLf)
			Next
			If format = CopyAs.HTMLTable Then sb.Append("</table>" & vbCrLf)
			If format = CopyAs.XML Then sb.Append(xml.OuterXml)
			If chkSaveToFile.Checked Then
				' File extensions in the order of CopyAs: TabSeparated, CommaSeparated, HTMLTable, XML.
				Dim sExtensions() As String = {"txt", "csv", "htm", "xml"}
				SaveToFile(sb.ToString(), sExtensions(format))
			Else
				Clipboard.SetDataObject(sb.ToString(), True)
			End If
		End Sub

		''' <summary>
		''' Text of grid cell (row, col): row 0 is the function row, rows 1 to Rows.Fixed - 1 the
		''' column-axis members and columns 0 to Cols.Fixed - 1 the row-axis members.
		''' </summary>
		Private Function GetCellText(ByVal cs As ADOMD.Cellset, ByVal row As Integer, ByVal col As Integer) As String
			Dim m As ADOMD.Member
			If row < grid.Rows.Fixed And col < grid.Cols.Fixed Then
				Return String.Empty
			ElseIf row < grid.Rows.Fixed Then
				m = cs.Axes(1).Positions(col - grid.Cols.Fixed).Members(row - 1)
			ElseIf col < grid.Cols.Fixed Then
				m = cs.Axes(0).Positions(row - grid.Rows.Fixed).Members(col)
			Else
				Return Convert.ToString(cs.Item(row - grid.Rows.Fixed, col - grid.Cols.Fixed).FormattedValue)
			End If
			Return grid.OLAPData.MemberNameList.GetMemberName(m.Caption, m.UniqueName)
		End Function

#End Region

	End Class

End Namespace
