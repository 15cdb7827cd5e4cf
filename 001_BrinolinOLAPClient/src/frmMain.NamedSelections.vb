' Menu and event handlers on the main form act on the open project held in _frmProject: its
' dimension manager's active explorer, the selected report's content, and its OLAP data. Editing
' or deleting a named selection is a two-step flow: a public method lists the explorer's named
' sets in a modal frmList, and that dialog's Action event runs a private handler that reads the
' chosen name. The edit handler then opens frmCreateMemberSet, whose NamedSetChanged event calls
' NamedSet_Changed to push the edited set into the selected report's OLAP data. Other handlers
' save or load chart templates, toggle correlation lines, open member properties, and handle
' project closing. Most handlers pass exceptions to ClientHelper.HandleException instead of
' letting them propagate.
#Region "------------ IMPORTS ------------"
Option Explicit On
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.OLAP.Helper
Imports System.Environment
Imports Brinolin.OLAP.Office
Imports Brinolin.General.Attributes
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Four arithmetic operations, numbered by default from Add = 0 to Divide = 3.
    ''' </summary>
    Enum Calculation
        Add
        Subtract
        Multiplication
        Divide
    End Enum

    ''' <summary>
    ''' Starts the edit flow by showing the names of the active explorer's named sets. If the list
    ''' is empty, it shows a message and stops. If there is no active explorer, nothing happens.
    ''' </summary>
    Public Sub EditNamedSelection()
        Try
            Dim NamedSelectColl As New ArrayList
            Dim exp As DimensionMemberContainer = Me._frmProject._DimensionManager.ActiveExplorer
            If Not exp Is Nothing Then
                If exp.NamedSetList.Count = 0 Then
                    MessageBox.Show("There are no named selections in the selected dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                For Each nset As NamedSet In exp.NamedSetList
                    NamedSelectColl.Add(nset.Name)
                Next
                Dim frmSelect As New frmList("Edit Named Selection", "Named Selection:", NamedSelectColl)
                ' The handler is the private (sender, ListEventArgs) overload below, which
                ' receives the dialog result and the chosen name.
                AddHandler frmSelect.Action, AddressOf EditNamedSelection
                frmSelect.ShowDialog()
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the list dialog's result for editing. On OK it closes the list, looks up the chosen
    ''' named set, and opens the member set editor on it. Any other result only closes the list.
    ''' </summary>
    Private Sub EditNamedSelection(ByVal sender As Object, ByVal e As ListEventArgs)
        Try

            If e.Dialogresult = Windows.Forms.DialogResult.OK Then
                ' The selection is read before Close, because it comes from the dialog's combo
                ' box.
                Dim selectedText As String = CType(CType(sender, frmList).cmbItems.SelectedItem, String)
                CType(sender, frmList).Close()
                Dim exp As DimensionMemberContainer = Me._frmProject._DimensionManager.ActiveExplorer
                If exp.NamedSetList.Count = 0 Then
                    Exit Sub
                End If
                Dim nset As NamedSet = exp.NamedSetList.GetNamedSet(selectedText)
                If Not exp Is Nothing Then

                    ' Re-runs the query while the data is marked dirty, so the data read next
                    ' carries a current connection, database and cube.
                    If (_frmProject.GetOlapData.DirtyFlag) Then
                        _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
                    End If
                    Dim data As Brinolin.OLAP.Data.OLAPData = _frmProject.GetOlapData
                    ' ConnectionObj must be set before GetNamedSetsArray, which reads the named
                    ' sets from the server for this database, cube and dimension.
                    OLAPMetaData.ConnectionObj = data.Conn
                    Dim namedSetColl As ArrayList = OLAPMetaData.GetNamedSetsArray(data.Database, data.Cube, exp.Dimension)
                    Dim frmMemberSet As New GUI.OLAPControls.frmCreateMemberSet(exp, nset, namedSetColl)

                    ' Only the edit path subscribes to NamedSetChanged; NewNamedSelection opens
                    ' the same form without it.
                    AddHandler frmMemberSet.NamedSetChanged, AddressOf NamedSet_Changed
                    frmMemberSet.ShowDialog()
                End If
            Else
                CType(sender, frmList).Close()
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies an edited named set to the selected report's OLAP data. The lookup uses the set's
    ''' old name, so a rename replaces the entry and a new name or MDX is carried over. If no report
    ''' is selected, or the old name is not in the list, nothing changes.
    ''' </summary>
    Private Sub NamedSet_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If IsReportSelected() Then
                Dim nsView As frmCreateMemberSet = CType(sender, frmCreateMemberSet)
                Dim namedset As GUI.OLAPControls.NamedSet = nsView.NamedSet
                Dim dimension As String = nsView.Dimension
                Dim od As OLAP.Data.OLAPData = _
                    CType(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.OlapData, OLAP.Data.OLAPData)
                If od.NamedSetList.ExistsByName(nsView.OldNamedSetName) Then
                    od.NamedSetList.EditNamedSet(nsView.OldNamedSetName, namedset.Name, namedset.MDX)
                End If

            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Public Sub ClearSearchResult()

        Try
            Me._frmProject._DimensionManager.ClearSearchResultList()
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The dialog receives the project's chart sum style list itself, not a new list.
    ''' </summary>
    Public Sub ChartSumStyles()
        Try
            Dim frmChartSum As New frmChartSumStyle(Me._frmProject._chartSumStyleList)
            frmChartSum.ShowDialog()
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the list dialog's result for deletion. On OK it removes the chosen set from the
    ''' explorer's list and refreshes the explorer rows with SetRows. It then removes the same name
    ''' from the OLAP data's NamedSetList, so both lists stay in step. Any other result only closes
    ''' the list.
    ''' </summary>
    Private Sub DeleteNamedSelectionEvent(ByVal sender As Object, ByVal e As ListEventArgs)
        Try

            If e.Dialogresult = Windows.Forms.DialogResult.OK Then
                Dim selectedText As String = CType(CType(sender, frmList).cmbItems.SelectedItem, String)
                CType(sender, frmList).Close()
                Dim exp As DimensionMemberContainer = Me._frmProject._DimensionManager.ActiveExplorer
                If Not exp Is Nothing Then
                    exp.NamedSetList.DeleteNamedSet(selectedText)
                    exp.SetRows()
                    _frmProject.GetOlapData.NamedSetList.Remove(selectedText)
                End If

            Else
                CType(sender, frmList).Close()
            End If

        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try


    End Sub

    Public Sub Properties()
        Try
            Dim frmProp As New frmProperties
            frmProp.SetData(Me._frmProject.reportContainer.SelectedReport)
            frmProp.ShowDialog()
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the first DimensionGroup whose Dimension equals the given name; later duplicates
    ''' stay. Any error is rethrown as a new Exception with the same message and the original as its
    ''' inner exception.
    ''' </summary>
    Friend Sub RemoveDimensionFromDimensionGroupList(ByVal dimension As String, ByVal dimensions As ArrayList)
        Try
            For Each dg As DimensionGroup In dimensions
                If dg.Dimension = dimension Then
                    dimensions.Remove(dg)
                    ' The loop stops at once because removing from an ArrayList during For Each
                    ' invalidates the enumerator; the next MoveNext would throw.
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the member properties dialog. A query built from hand-written MDX must first be
    ''' converted; if ConvertManualQuery returns False, the method stops. On success the flag is
    ''' cleared and the query is run again. The dialog then lists the dimension groups from the
    ''' dimension and layout managers, minus Measures.
    ''' </summary>
    Public Sub MemberProperties()
        Try
            Dim data As OLAP.Data.OLAPData = Me._frmProject.GetOlapData
            If data.UserMDX Then
                Dim result As Boolean = ApplicationHelper.ConvertManualQuery(data)
                If Not result Then
                    Exit Sub
                Else

                    data.UserMDX = False
                    Dim rc As Report = Me._frmProject.reportContainer.SelectedReport
                    rc.OlapDataContainer.Content.GetOLAPData()
                End If
            End If

            Dim dims As ArrayList = Me._frmProject.GetDimensionGroupsIncludingLayoutManager()
            ' Measures is taken out so it is never offered in the dialog; if it was the only
            ' group, the count below is 0 and the message is shown.
            RemoveDimensionFromDimensionGroupList("Measures", dims)

            If Not dims Is Nothing Then
                If dims.Count = 0 Then
                    MessageBox.Show("No member properties are available at the moment. Only properties belonging to dimensions visible in 'Dimension Manager' or in 'Layout Manager' are available.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim frmMemProp As New frmMemberProperty(dims, data)
                AddHandler frmMemProp.DimensionChangedEvent, AddressOf DimensionChangedEvent
                ' Levels are filled for the dialog's current dimension group before it opens, so
                ' the first view is populated.
                frmMemProp.FillLevels(frmMemProp.DimensionGroup)
                frmMemProp.ShowDialog()
            Else
                MessageBox.Show("The cube '" & data.Cube & "' does not contain any dimensions or it has not been connected to." & vbNewLine & vbNewLine & "Please, reconnect to server and try again.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when data has been retrieved. The content is cast to PerspectiveChart, so any
    ''' other content type raises InvalidCastException, which goes to HandleException.
    ''' </summary>
    Public Sub AddCorrelationLine()
        Try
            If IsDataRetrievedInOLAPDataConsumer() Then
                CType(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, GUI.OLAPControls.PerspectiveChart).AddCorrelation()

            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)

        End Try
    End Sub
    Public Sub RemoveCorrelationLine()
        Try
            If IsDataRetrievedInOLAPDataConsumer() Then
                CType(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, GUI.OLAPControls.PerspectiveChart).RemoveCorrelation()
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Public Sub MaximizeDimensions()
        Try
            Me._frmProject._DimensionManager.MaximizeDimensions()
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    Public Sub MinimizeDimensions()
        Try
            Me._frmProject._DimensionManager.MinimizeDimensions()
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Casts the report content to OLAPChart before any dialog opens, so non-chart content fails
    ''' straight into HandleException. TemplateMode is switched on before Save, so the serializer
    ''' writes in template mode to the chosen XML file.
    ''' </summary>
    Public Sub SaveTemplate()
        Try
            Dim chart As Brinolin.GUI.OLAPControls.OLAPChart = CType(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, Brinolin.GUI.OLAPControls.OLAPChart)
            Dim sav As New SaveFileDialog
            sav.Filter = "XML files (*.xml)|*.xml"
            Dim dlgres As DialogResult = sav.ShowDialog
            If dlgres = Windows.Forms.DialogResult.OK Then
                Dim strTemplate As String = sav.FileName
                chart.Serializer.TemplateMode = True
                chart.Serializer.Save(strTemplate)
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors SaveTemplate: the OLAPChart cast comes first, and TemplateMode is set before
    ''' LoadTemplate reads the chosen XML file.
    ''' </summary>
    Public Sub LoadTemplate()
        Try
            Dim chart As Brinolin.GUI.OLAPControls.OLAPChart = CType(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content, Brinolin.GUI.OLAPControls.OLAPChart)
            Dim op As New OpenFileDialog
            op.Filter = "XML files (*.xml)|*.xml"
            Dim dlgres As DialogResult = op.ShowDialog
            If dlgres = Windows.Forms.DialogResult.OK Then
                Dim strTemplate As String = op.FileName
                chart.Serializer.TemplateMode = True
                chart.LoadTemplate(strTemplate)
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads True only when IntelliChart is on and the project's lock flag is set. Every other case
    ''' returns the Boolean default, False. Setting the property is ignored while IntelliChart is
    ''' off.
    ''' </summary>
    Public Property LockIntelliChart() As Boolean
        Get
            If Me.IntelliChart AndAlso Me._frmProject._bLockIntelliChart Then
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)

            If Me.IntelliChart Then
                Me._frmProject._bLockIntelliChart = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts the delete flow in the same way as the edit flow. The chosen name goes to
    ''' DeleteNamedSelectionEvent.
    ''' </summary>
    Public Sub DeleteNamedSelection()
        Try
            Dim NamedSelectColl As New ArrayList
            Dim exp As DimensionMemberContainer = Me._frmProject._DimensionManager.ActiveExplorer
            If Not exp Is Nothing Then
                If exp.NamedSetList.Count = 0 Then
                    MessageBox.Show("There are no named selections in the selected dimension.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                For Each nset As NamedSet In exp.NamedSetList
                    NamedSelectColl.Add(nset.Name)
                Next
                Dim frmSelect As New frmList("Delete Named Selection", "Named Selection:", NamedSelectColl)
                AddHandler frmSelect.Action, AddressOf DeleteNamedSelectionEvent
                frmSelect.ShowDialog()
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the member set editor with Nothing as the named set, so the form starts with no
    ''' existing set. The stale-data refresh and connection setup match the edit path.
    ''' </summary>
    Public Sub NewNamedSelection()
        Try

            Dim exp As DimensionMemberContainer = Me._frmProject._DimensionManager.ActiveExplorer
            If Not exp Is Nothing Then

                If _frmProject.GetOlapData.DirtyFlag Then
                    _frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.GetOLAPData()
                End If
                Dim data As Brinolin.OLAP.Data.OLAPData = _frmProject.GetOlapData
                OLAPMetaData.ConnectionObj = data.Conn
                Dim namedSetColl As ArrayList = OLAPMetaData.GetNamedSetsArray(data.Database, data.Cube, exp.Dimension)
                Dim frmMemberSet As New GUI.OLAPControls.frmCreateMemberSet(exp, Nothing, namedSetColl)
                frmMemberSet.ShowDialog()

            End If

        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the color slider of the selected report's relation collection, then refreshes the
    ''' content so the reset is drawn. It does nothing when no report is selected, there is no
    ''' relation collection, or the collection has no slider.
    ''' </summary>
    Public Sub ResetSliderColors()
        Try
            If IsReportSelected() Then
                Dim oSlider As OLAPFilterSlider
                Dim rcol As RelationCollection = Me._frmProject.Relations.FindRelationCollection(Me._frmProject.reportContainer.SelectedReport)
                If Not rcol Is Nothing Then
                    oSlider = rcol.ColorSlider
                    If Not oSlider Is Nothing Then
                        oSlider.Slider.ResetSlider()
                        Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.Refresh()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a project is open and has at least one relation. If an exception is
    ''' handled here, the function returns the Boolean default, False.
    ''' </summary>
    Public Function ExistsReport() As Boolean
        Try
            If Me.IsProjectOpen Then
                If Me._frmProject.Relations.Count = 0 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Draws the number of positions on axis 0 of the selected report's cell set, 4 pixels right of
    ''' lblSaving and 2 pixels from the top. Any exception during painting is ignored, so the status
    ''' bar never shows an error dialog.
    ''' </summary>
    Private Sub stBar_DrawItem(ByVal sender As Object, ByVal sbdevent As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles stBar.DrawItem
        Try
            If CType(IsSelectedReportOlapDataConsumer(), Boolean) Then
                sbdevent.Graphics.DrawString(Me._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.CellSet.Axes(0).Positions.Count.ToString, Me.Font, Brushes.Black, Me.lblSaving.Left + Me.lblSaving.Width + 4, 2)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets HasBeenStarted in the app settings when the main form closes.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        AppSettings.HasBeenStarted = True
    End Sub

    ''' <summary>
    ''' Acts as a one-shot timer: the first tick disables the timer and hides lblTime.
    ''' </summary>
    Private Sub tmrPerf_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPerf.Tick
        Try
            tmrPerf.Enabled = False
            Me.lblTime.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets the project window close only when CloseProjectImpl returns Yes or No. Any other
    ''' result, such as Cancel, keeps it open by setting e.Cancel.
    ''' </summary>
    Private Sub _frmProject_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim dlgres As DialogResult = Me.CloseProjectImpl()
            If dlgres = DialogResult.Yes Or dlgres = DialogResult.No Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            ' Analyze the name of the exception and displays the related error.
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

End Class
