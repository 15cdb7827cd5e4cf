' Provides a dialog for editing and validating the MDX query held by an OLAPData object. The
' constructor docks a new MDXEditor into pnlContent and loads it with the current query. Apply
' checks the text by running it against a copy of the data object; only if that succeeds does it
' write the query back to the original and raise CustomQueryEvent. Cancel puts the stored query
' back into the editor and closes the form.
Option Explicit On 
Imports System.ComponentModel
Imports Brinolin.GUI.Controls
Imports Microsoft.VisualBasic.ControlChars
Imports Brinolin.OLAP.Helper
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls.ClientHelper

Namespace GUI.OLAPControls
	Partial Public Class frmMDX
		''' <summary>
		''' Created in the constructor, so it is never Nothing once the form exists.
		''' </summary>
		Public MDXEditor As MDXEditor

		''' <summary>
		''' Shared with the caller; only a successful Apply writes to it.
		''' </summary>
		Private _od As Brinolin.OLAP.Data.OLAPData

		''' <summary>
		''' Raised after the new query is stored in _od, so handlers already see the updated query.
		''' </summary>
		Public Event CustomQueryEvent(ByVal sender As Object, ByVal e As System.EventArgs)

		'****************************************************************************************************
		Public Sub New(ByVal od As Brinolin.OLAP.Data.OLAPData)
			MyBase.New()

			'This call is required by the Windows Form Designer.
			Try
				Me.InitializeComponent()

				' The editor is created after InitializeComponent because pnlContent must already
				' exist.
				Me.MDXEditor = New MDXEditor
				pnlContent.Controls.Add(Me.MDXEditor)
				Me.MDXEditor.Dock = DockStyle.Fill
				Me.MDXEditor.Visible = True
				'store our parameters
				_od = od

				'initialize controls
				Me.MDXEditor.MDX = od.MDX

			Catch e As Exception
				' Any setup failure is rethrown with the original exception kept as the inner
				' exception.
				Throw New Exception(e.Message, e)
			Finally
				'Add any initialization after the InitializeComponent() call

			End Try
		End Sub
		'****************************************************************************************************
		Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
			'****************************************************************************************************
			Try
				'close the form
				Me.MDXEditor.MDX = _od.MDX
				' Any edits are discarded by restoring the stored query, and errors during closing
				' are ignored.
				Me.Close()

			Catch
			End Try
		End Sub
		'****************************************************************************************************
		Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
			'****************************************************************************************************
			Try
				'close the form
				If MDXEditor.MDX.Length = 0 Then
					' An empty query is rejected here so no check runs on blank text.
					MessageBox.Show("There is no query specified.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If
				If CheckSyntax() Then
					' The query and both flags are set before the event is raised and the form
					' closes.
					_od.MDX = MDXEditor.MDX
					_od.UserMDX = True
					_od.DirtyFlag = True
					RaiseEvent CustomQueryEvent(Me, New System.EventArgs)
					Me.Close()
				End If


			Catch ex As Exception
				HandleException(ex)
			End Try

		End Sub
		'****************************************************************************************************
		Public Function CheckSyntax() As Boolean
			'****************************************************************************************************
			Try
				' The test runs on a copy so a failing query never changes _od.
				Dim lOD As OLAPData = _od.GetOLAPDataCopy
				Dim lCs As ADOMD.Cellset

				lOD.UserMDX = True

				'***discard the result set of the query
				Try
					lOD.MDX = Me.MDXEditor.MDX
					' The query is run and its result is ignored; any exception counts as a query
					' error.
					lCs = MDXBuilder.GETOLAPData(lOD, False)
					MessageBox.Show("Syntax is OK.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return True

				Catch ex As Exception
					' GetBaseException shows the innermost error message rather than a wrapper's.
					MessageBox.Show("There is an error in the query:" & vbCrLf & vbCrLf & ex.GetBaseException().Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return False
				Finally
					' lCs is still Nothing if the run failed before assignment; otherwise it is
					' closed unless its State is already 0.
					If lCs IsNot Nothing AndAlso lCs.State <> 0 Then lCs.Close()
				End Try

			Catch ex As Exception
				' After an outer error the function ends without Return, so it yields False.
				HandleException(ex)
			End Try
		End Function

		'****************************************************************************************************
		Private Sub cmdCheckSyntax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheckSyntax.Click
			'****************************************************************************************************
			Try
				If MDXEditor.MDX.Length = 0 Then
					MessageBox.Show("There is no query specified.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If
				' The result is ignored because CheckSyntax already showed a message.
				CheckSyntax()

			Catch ex As Exception
				HandleException(ex)
			End Try

		End Sub
		'****************************************************************************************************
		Private Sub frmMDX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			'****************************************************************************************************
			Try
				Me.MDXEditor.Visible = True

			Catch ex As Exception
				HandleException(ex)
			End Try

		End Sub
		'****************************************************************************************************

	End Class
End Namespace
