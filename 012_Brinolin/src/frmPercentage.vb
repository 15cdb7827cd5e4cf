' A dialog for viewing and changing the percentage-calculation settings of an OLAPData object. The
' constructor stores the object and sets defaults, and the Load handler then replaces those
' defaults with the object's current mode and relation. OK writes the chosen mode and relation
' back to the object and marks it dirty. Before that it refuses to switch percentages off while
' any formula still references the Ratio measure, and it clears any sort or filter built on that
' measure. Cancel closes without writing anything.
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls

Public Class frmPercentage

    Public Sub New(ByVal od As Brinolin.OLAP.Data.OLAPData)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _od = od
        Initialize()
    End Sub

    ''' <summary>
    ''' The OLAPData passed to the constructor; both LoadPercentage and the OK handler read and
    ''' write its settings directly.
    ''' </summary>
    Private _od As OLAPData

    ''' <summary>
    ''' These are only interim defaults, because LoadPercentage overwrites both controls when the
    ''' form loads.
    ''' </summary>
    Private Sub Initialize()
        Try
            Me.optColumn.Checked = True
            Me.cmbRelation.SelectedIndex = 0

        Catch exc As Exception
            Call ClientHelper.HandleException(exc)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim IsRatioUsed As Boolean = False
        Dim UsedInFunction As Integer = 0

        Try
            If Me.optNone.Checked Then
                ' This check runs only when None is chosen. Exit For stops at a formula's first
                ' match, so the count is of formulas rather than variables: two formulas that each
                ' use Ratio twice give 2.
                For Each f As Brinolin.OLAP.Data.Formula In _od.FormulaList
                    For Each fv As FormulaVariable In f.FormulaVariables
                        ' The Ratio measure is matched in four spellings, with and without
                        ' brackets around each part.
                        If fv.UniqueName = "[Measures].[Ratio]" Or fv.UniqueName = "Measures.[Ratio]" Or fv.UniqueName = "Measures.Ratio" Or fv.UniqueName = "[Measures].Ratio" Then
                            IsRatioUsed = True
                            UsedInFunction += 1
                            Exit For
                        End If
                    Next
                Next
                If IsRatioUsed Then
                    MessageBox.Show("You cannot deactivate percentage calculation now, because it is used in " & UsedInFunction.ToString & IIf(UsedInFunction = 1, " function.", " functions.") & ControlChars.CrLf & ControlChars.CrLf & "Please, remove " & IIf(UsedInFunction = 1, "this function", "these functions") & " first before deactivating percentage calculation.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Returning here leaves the dialog open and the object unchanged.
                    Exit Sub
                End If
            End If

            ' This runs for any accepted choice, including a switch from Column to Row. Only the
            ' fully bracketed Ratio name is searched for in the sort and filter tuples.
            If _od.SortTuple.IndexOf("[Measures].[Ratio]") >= 0 Then
                _od.SetSortDirection(OLAPData.SortDirection.NONE)
                _od.SortTuple = String.Empty
            End If
            If _od.FilterTuple.IndexOf("[Measures].[Ratio]") >= 0 Then
                _od.FilterType = OLAPData.FilterMode.None
                _od.FilterTuple = String.Empty
            End If


            If Me.optColumn.Checked Then
                _od.PercentageCalc = OLAPData.PercentageCalculation.Column
            ElseIf Me.optRow.Checked Then
                _od.PercentageCalc = OLAPData.PercentageCalculation.Row
            ElseIf Me.optTotal.Checked Then
                _od.PercentageCalc = OLAPData.PercentageCalculation.Total
            Else
                _od.PercentageCalc = OLAPData.PercentageCalculation.None
                ' Ratio entries are removed twice, once with an empty second argument and once
                ' with "Measures".
                _od.RemoveEliminatedMembers("Measures", String.Empty, "[Measures].[Ratio]")
                _od.RemoveEliminatedMembers("Measures", "Measures", "[Measures].[Ratio]")
            End If
            ' If the selected text is neither string, PercRelation keeps its previous value.
            If Me.cmbRelation.SelectedItem = "Parent" Then
                _od.PercRelation = OLAPData.PercentageRelation.Parent
            ElseIf Me.cmbRelation.SelectedItem = "Top Member" Then
                _od.PercRelation = OLAPData.PercentageRelation.TopMember
            End If

            ' Set on every accepted edit, even when nothing actually differs.
            _od.DirtyFlag = True
            Me.Close()
        Catch exc As Exception
            Call ClientHelper.HandleException(exc)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub LoadPercentage()
        Try
            Select Case Me._od.PercentageCalc
                Case OLAPData.PercentageCalculation.Column
                    Me.optColumn.Checked = True
                Case OLAPData.PercentageCalculation.None
                    Me.optNone.Checked = True
                Case OLAPData.PercentageCalculation.Row
                    Me.optRow.Checked = True
                Case OLAPData.PercentageCalculation.Total
                    Me.optTotal.Checked = True
            End Select

            ' Any relation other than Parent is shown as Top Member.
            If Me._od.PercRelation = OLAPData.PercentageRelation.Parent Then Me.cmbRelation.SelectedItem = "Parent" Else Me.cmbRelation.SelectedItem = "Top Member"

        Catch exc As Exception
            Call ClientHelper.HandleException(exc)
        End Try
    End Sub

    Private Sub frmPercentage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call LoadPercentage()

        Catch exc As Exception
            Call ClientHelper.HandleException(exc)
        End Try
    End Sub

End Class
