' Shows a dialog where the user picks a cube from a grid and a content type from a combo box, then
' asks the owning ReportContainer to add a report for that choice. The constructor fills the combo
' and the grid from the given cube list. OK and a left double-click on the grid both go through
' AddReport. Cancel closes the dialog and tells the container to hide its rectangle action and
' repaint. The constructor helpers rethrow errors, while the event handlers pass them to
' ClientHelper.HandleException.
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Constants.OLAPConstants

Public Class frmNewReport

#Region "Instance Variables"

    Private _reportContainer As ReportContainer
    Private _enmOLAPContent As OLAPContent
    Private _sProvider As String
#End Region

#Region "Constructors"

    Public Sub New(ByVal owner As ReportContainer, _
                   ByVal cubes As ArrayList, _
                   ByVal olapContent As OLAPContent)
        MyBase.New()

        MyClass.InitializeComponent()

        ' This must be set before Init, because Init selects the combo item whose text equals this
        ' value's name.
        _enmOLAPContent = olapContent
        MyClass.Init()
        MyClass.FillWithReports(cubes)

        _reportContainer = owner
    End Sub

#End Region

#Region "Private Methods"

    Private Sub Init()
        Try
            ' These strings must match OLAPContent member names, because the handlers turn the
            ' selected item back into the enum with Enum.Parse.
            Me.cmbContent.Items.Add("Chart")
            Me.cmbContent.Items.Add("Gauge")
            Me.cmbContent.Items.Add("PerspectiveChart")
            Me.cmbContent.Items.Add("Spreadsheet")
            Me.cmbContent.SelectedItem = Me._enmOLAPContent.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub FillWithReports(ByVal cubes As ArrayList)
        Try
            ' Only the header row is kept, so the cube at list index n lands in grid row n + 1;
            ' for example, cubes(0) fills row 1.
            Me.flxCubes.Rows.Count = 1
            Me.flxCubes.Cols.Count = 4
            Me.flxCubes.SetData(0, 0, "Cube")
            Me.flxCubes.SetData(0, 1, "Database")
            Me.flxCubes.SetData(0, 2, "Server")
            Me.flxCubes.SetData(0, 3, "Provider")
            ' The provider stays stored in each row but is hidden from the user.
            Me.flxCubes.Cols(3).Visible = False
            Dim nCube As Integer
            Dim objCube As Cube
            For nCube = 0 To cubes.Count - 1
                Me.flxCubes.Rows.Add()
                ' Each element is converted to Cube here; an element of another type fails and the
                ' error is rethrown by the Catch.
                objCube = cubes(nCube)
                Me.flxCubes.SetData(nCube + 1, 0, objCube.Cube)
                Me.flxCubes.SetData(nCube + 1, 1, objCube.Database)
                Me.flxCubes.SetData(nCube + 1, 2, objCube.Server)
                Me.flxCubes.SetData(nCube + 1, 3, objCube.Provider)
            Next nCube
            Me.flxCubes.AutoSizeCols()
            ' Sorting by cube name reorders the rows, so a row no longer matches its list index;
            ' AddReport therefore reads the values back from the grid, not from the list.
            Me.flxCubes.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)
            Me.flxCubes.Select(1, 0)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles cmdCancel.Click
        Try
            Me.Close()
            Me._reportContainer.HideRectangleAction()
            Me._reportContainer.Refresh()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
                            Handles cmdOK.Click
        Try
            MyClass.AddReport()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub AddReport()
        Try
            MyBase.Cursor = Cursors.WaitCursor
            ' Row 0 is the header, so a valid selection is a data row from 1 to Rows.Count - 1;
            ' anything else shows the message instead.
            If Me.flxCubes.RowSel >= 1 And Me.flxCubes.RowSel < Me.flxCubes.Rows.Count Then
                Dim row As Integer = Me.flxCubes.RowSel
                Dim enmContent As OLAPContent = [Enum].Parse(GetType(OLAPContent), Me.cmbContent.SelectedItem)
                Dim sProvider As String = Me.flxCubes.GetData(row, 3)
                Dim sServer As String = Me.flxCubes.GetData(row, 2)
                Dim sDatabase As String = Me.flxCubes.GetData(row, 1)
                Dim sCubeName As String = Me.flxCubes.GetData(row, 0)
                ' The cell values are read before the dialog closes, and the container is called
                ' only afterwards.
                Me.Close()
                Dim report As Report
                Dim sReportName As String
                ' For ReportDesigner the report gets a fixed title; every other content type is
                ' named after its cube.
                If enmContent = OLAPContent.ReportDesigner Then
                    sReportName = "Reporting Designer"
                Else
                    sReportName = sCubeName
                End If
                report = Me._reportContainer.AddReport(sReportName, sServer, sDatabase, sCubeName, enmContent)
                Me._reportContainer.SelectedReport = report
            Else
                MessageBox.Show("You have not chosen a cube.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmNewReport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Resets the wait cursor that AddReport sets, since a successful AddReport closes this
        ' form.
        MyBase.Cursor = Cursors.Default
    End Sub


    Private Sub cmbContent_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbContent.SelectedIndexChanged
        Try
            Dim enmContent As OLAPContent = [Enum].Parse(GetType(OLAPContent), Me.cmbContent.SelectedItem)
            Me.flxCubes.Enabled = True
            Me.lblCubes.Enabled = True
            ' PerspectiveChart gets a spaced title; other types use their enum name, so Chart
            ' gives "New Chart".
            If enmContent = OLAPContent.PerspectiveChart Then
                Me.DescriptionPanel.Description = "New Perspective Chart"
            Else
                Me.DescriptionPanel.Description = "New " & enmContent.ToString
            End If
            Me.DescriptionPanel.Invalidate()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmNewReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.flxCubes.Focus()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub flxCubes_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles flxCubes.MouseDown
        Try
            ' Two clicks with the left button count as a double-click and add the report just as
            ' OK does.
            If e.Clicks = 2 And e.Button = MouseButtons.Left Then MyClass.AddReport()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
