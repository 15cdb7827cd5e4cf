' Builds a dialog that sends checked reports to Excel or Powerpoint, into a new file or an
' existing one, and stores these choices as named exports in an OfficeExportFactory. The
' constructor fills a grid with one row per report and fills cmbNamedExports from the factory.
' GetOfficeExportList turns the checked rows back into export items by matching column 1 against
' each report's text. The grid's display model, driven by cmbExportTo, decides whether Excel or
' Powerpoint items are built. Several handlers set combo selections, which fire other handlers, so
' the order of assignments matters.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

Imports Brinolin.GUI
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.OLAP.Data.Metadata
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes

Public Class frmOfficeExport

  ''' <summary>
  ''' InitializeComponent must run before Initialize, because Initialize adds the grid to pnlGrid
  ''' and sets designer controls. Initialize must create the grid before AddReportsToGrid and
  ''' AddNamedExportLists use it.
  ''' </summary>
  Public Sub New(ByVal officeFactory As OfficeExportFactory, ByVal reports As ArrayList)
    MyBase.New()
    InitializeComponent()
    _officeFactory = officeFactory
    _reports = reports
    ' The trailing backslash lets file names be appended directly, as GetOfficeExportList does for
    ' its pictures.
    _sPath = Application.UserAppDataPath & "\"
    Initialize()
    AddReportsToGrid()
    AddNamedExportLists()
  End Sub

  Private WithEvents _officeGrid As OfficeExportGrid
  Private _reports As ArrayList
  Private _sPath As String
  Private _officeFactory As OfficeExportFactory
  ''' <summary>
  ''' This is the last item in cmbNamedExports and means that no saved export is loaded. Selections
  ''' are compared with it by text.
  ''' </summary>
  Private Const NEW_EXPORT As String = "New Named Export"

#Region " Form Methods "

  ''' <summary>
  ''' Checking optNewFile fires optNewFile_CheckedChanged, which disables the file box. Setting
  ''' cmbExportTo's index can fire its change handler, which uses _officeGrid, so the grid is
  ''' created first.
  ''' </summary>
  Private Sub Initialize()
    Try
      Me.optNewFile.Checked = True
      _officeGrid = New OfficeExportGrid
      Me.pnlGrid.Controls.Add(_officeGrid)
      Me._officeGrid.Dock = DockStyle.Fill
      Me._officeGrid.SetDisplayModel(OfficeExportHelper.OfficeApp.Powerpoint)
      Me.cmbExportTo.SelectedIndex = 0
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  Public Function GetOfficeGrid() As OfficeExportGrid
    Return _officeGrid
  End Function

  ''' <summary>
  ''' One item per checked grid row whose report holds data, in grid order. An Excel item gets a
  ''' fresh cellset of the report, because the export closes it; a Powerpoint item gets a picture of
  ''' the report saved under _sPath.
  ''' </summary>
  Public Function GetOfficeExportList() As OfficeExportList
    Try
      Dim officeExportList As New OfficeExportList(_officeGrid.GetDisplayModel)
      Dim rpt As Report
      Dim i As Integer
      officeExportList.ExistingFile = Me.optExistingFile.Checked
      officeExportList.OfficeFile = Me.txtFile.Text
      ' Row 0 is the header kept by AddReportsToGrid, so data rows start at 1.
      For i = 1 To _officeGrid.Rows.Count - 1
        ' Each row is compared with every report. Two reports with the same text would both add an
        ' item for one checked row.
        For Each rpt In _reports
          ' AndAlso short-circuits, so CanBeExported runs only for a checked row whose text
          ' matches.
          If CBool(_officeGrid.GetData(i, 0)) AndAlso rpt.Text = CStr(_officeGrid.GetData(i, 1)) AndAlso CanBeExported(rpt) Then
            If officeExportList.OfficeApp = OfficeExportHelper.OfficeApp.Excel Then
              Dim od As OLAPData = rpt.OlapDataContainer.Content.OLAPData
              ' Columns 3 to 5 hold the row's Excel settings. AddReportsToGrid seeds them with the
              ' row counter, 1 and 1.
              Dim xlExport As New ExcelExport(od, MDXBuilder.GETOLAPData(od, False), _officeGrid.GetData(i, 3), _officeGrid.GetData(i, 4), _officeGrid.GetData(i, 5))
              xlExport.Report = rpt.Text
              officeExportList.Add(xlExport)
            Else
              ' The picture name uses the grid row, so row 2 gives OfficeExport2.png under _sPath,
              ' and each call rewrites the same files. ChartPicture is true for every content type
              ' except Spreadsheet.
              Dim ppExport As New PowerpointExport(_sPath & "OfficeExport" & i & ".png", _officeGrid.GetData(i, 3), rpt.OlapDataContainer.OLAPContent <> OLAPConstants.OLAPContent.Spreadsheet)
              ppExport.Report = rpt.Text
              ' The grid saves its whole layout; charts and gauges save as drawn.
              If ppExport.ChartPicture Then
                rpt.OlapDataContainer.Content.SaveAsImage(ppExport.ImagePath, Dundas.Charting.WinControl.ChartImageFormat.Png)
              Else
                rpt.OlapDataContainer.Content.SaveAsImage(ppExport.ImagePath)
              End If
              officeExportList.Add(ppExport)
            End If
          End If
        Next
      Next
      Return officeExportList
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' The sorted names come first and NEW_EXPORT last. Selecting NEW_EXPORT fires
  ''' cmbNamedExports_SelectedIndexChanged, which rebuilds the grid and sets the new-file option.
  ''' </summary>
  Private Sub AddNamedExportLists()
    Try
      _officeFactory.Sort()
      Dim exportList As OfficeExportList
      For Each exportList In _officeFactory
        Me.cmbNamedExports.Items.Add(exportList.NamedExport)
      Next

      Me.cmbNamedExports.Items.Add(NEW_EXPORT)
      Me.cmbNamedExports.SelectedIndex = Me.cmbNamedExports.Items.Count - 1
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Setting Rows.Count to 1 drops all data rows, so earlier checks and settings are lost. Every
  ''' report is re-added as checked, numbered 1, 2, 3 in list order. Excel rows also get two
  ''' settings of 1.
  ''' </summary>
  Private Sub AddReportsToGrid()
    Try
      Dim counter As Integer = 1
      Dim rpt As Report

      Me._officeGrid.Rows.Count = 1
      For Each rpt In _reports
        If Me._officeGrid.GetDisplayModel = OfficeExportHelper.OfficeApp.Powerpoint Then
          _officeGrid.SetData(True, rpt.Text, rpt.OlapDataContainer.OLAPContent.ToString, counter)
          counter = counter + 1
        Else
          _officeGrid.SetData(True, rpt.Text, rpt.OlapDataContainer.OLAPContent.ToString, counter, 1, 1)
          counter = counter + 1
        End If
      Next

      _officeGrid.AutoSizeCols()
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' A report counts only once its content has fetched data. When every checked report fails this
  ''' test, ExportToOffice shows its no-data message.
  ''' </summary>
  Private Function CanBeExported(ByVal rpt As Report) As Boolean
    Try
      Return rpt.OlapDataContainer.Content.DataFetched
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Returns True with message untouched, or False with the first failing reason. The checks run in
  ''' order: a report must be checked, then for an existing file the path must be non-empty and must
  ''' exist.
  ''' </summary>
  Private Function IsValid(ByRef message As String) As Boolean
    Try
      Dim bReturnValue As Boolean = True
      Dim reportchecked As Boolean

      reportchecked = _officeGrid.IsReportchecked()
      If Not reportchecked Then
        message = "You have not chosen a report to export."
        bReturnValue = False
      End If

      If bReturnValue Then
        If Me.optExistingFile.Checked Then

          If Me.txtFile.Text.Length = 0 Then
            message = "You have not chosen a file to export to."
            bReturnValue = False
          End If

          ' The bReturnValue test keeps the empty-path message from being replaced by the
          ' missing-file message.
          If Not File.Exists(Me.txtFile.Text) And bReturnValue Then
            message = "The file '" & Me.txtFile.Text & "' does not exist"
            bReturnValue = False
          End If
        End If
      End If
      Return bReturnValue
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Function

  ''' <summary>
  ''' Reports flagged dirty are fetched again first, so CanBeExported sees current data. The Finally
  ''' block restores the cursor even when the export throws.
  ''' </summary>
  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
    Try
      Dim rpt As Report
      Dim message As String

      Cursor = Cursors.WaitCursor
      For Each rpt In _reports
        If rpt.olapDataContainer.Content.olapData.dirtyflag Then
          rpt.OlapDataContainer.Content.getOLAPData()
        End If
      Next

      If IsValid(message) Then
        ExportToOffice()
      Else
        MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    Catch ex As Exception
      ClientHelper.HandleException(ex)
    Finally
      Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' The text must match a cmbExportTo item such as "Excel" or "Powerpoint". A change fires
  ''' cmbExportTo_SelectedIndexChanged, which rebuilds the grid.
  ''' </summary>
  Public Sub SetOfficeApp(ByVal officeApp As String)
    Try
      Me.cmbExportTo.SelectedItem = officeApp
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Leaves exactly the rows for the given report text checked.
  ''' </summary>
  Public Sub SelectReport(ByVal report As String)
    Try
      Me._officeGrid.UncheckAll()
      Me._officeGrid.SetCheckedStatus(report)
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  Public Sub ExportToOffice()
    Try
      Dim officeExportList As OfficeExportList = Me.GetOfficeExportList

      ' An empty list means no checked row had fetched data.
      If officeExportList.Count = 0 Then
        MessageBox.Show("No reports could be exported because they do not contain any data.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else

        If Me.optExistingFile.Checked Then
          OfficeExportHelper.ExportToOffice(Me.txtFile.Text, officeExportList)

        Else
          OfficeExportHelper.ExportToOffice(officeExportList)
        End If

      End If
    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

#End Region

#Region " Event Handlers "

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Try
      Me.Close()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
    Try
      Dim filter As String
      Dim result As DialogResult
      Dim fileName As String

      ' The filter follows the application chosen in cmbExportTo.
      If Me.cmbExportTo.SelectedItem = "Excel" Then
        filter = "Excel files (*.xls)|*.xls"
      ElseIf Me.cmbExportTo.SelectedItem = "Powerpoint" Then
        filter = "Powerpoint files (*.ppt)|*.ppt"
      End If

      Dim fileDialog As New OpenFileDialog

      fileDialog.Filter = filter
      result = fileDialog.ShowDialog
      ' Only OK or Yes copies the chosen path. Cancelling keeps the previous text.
      If result = DialogResult.OK Or result = DialogResult.Yes Then
        fileName = fileDialog.FileName
        Me.txtFile.Text = fileName
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' One handler serves both radio buttons. The path box and the Browse button are enabled only for
  ''' an existing file.
  ''' </summary>
  Private Sub optNewFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNewFile.CheckedChanged, optExistingFile.CheckedChanged
    Try
      Me.txtFile.Enabled = Not Me.optNewFile.Checked
      Me.cmdBrowse.Enabled = Not Me.optNewFile.Checked
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Restores a saved export into the form. Selecting the application can fire cmbExportTo's
  ''' handler, which rebuilds the grid, selects NEW_EXPORT and clears txtFile. For that reason the
  ''' named export and the file fields are set after it.
  ''' </summary>
  Private Sub LoadNamedExport(ByVal exportList As OfficeExportList)
    Try
      Dim data As Object
      Dim ppt As PowerpointExport
      Dim xel As ExcelExport

      Me._officeGrid.UncheckAll()
      Me.cmbExportTo.SelectedItem = exportList.OfficeApp.ToString
      Me.cmbNamedExports.SelectedItem = exportList.NamedExport
      If exportList.ExistingFile Then
        Me.optExistingFile.Checked = True
        Me.txtFile.Text = exportList.OfficeFile
      Else
        Me.optNewFile.Checked = True
        Me.txtFile.Text = String.Empty
      End If

      ' The exact runtime type picks the SetExportData overload. Items of any other type are
      ' skipped.
      For Each data In exportList

        If data.GetType Is GetType(PowerpointExport) Then
          ppt = data
          _officeGrid.SetExportData(ppt)
        ElseIf data.GetType Is GetType(ExcelExport) Then
          xel = data
          _officeGrid.SetExportData(xel)
        End If
      Next

    Catch ex As Exception
      Throw New Exception(ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Changing the application rebuilds the rows for the new display model. It also drops the loaded
  ''' named export and the file path.
  ''' </summary>
  Private Sub cmbExportTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbExportTo.SelectedIndexChanged
    Try

      If Me.cmbExportTo.SelectedItem = "Powerpoint" Then
        _officeGrid.SetDisplayModel(OfficeExportHelper.OfficeApp.Powerpoint)
      ElseIf Me.cmbExportTo.SelectedItem = "Excel" Then
        _officeGrid.SetDisplayModel(OfficeExportHelper.OfficeApp.Excel)
      End If

      Me.cmbNamedExports.SelectedItem = NEW_EXPORT
      Me.txtFile.Text = String.Empty
      AddReportsToGrid()
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
    Try
      If Not Me.cmbNamedExports.SelectedItem = NEW_EXPORT Then
        Dim selected As String = Me.cmbNamedExports.SelectedItem

        Me._officeFactory.RemoveNamedExport(Me.cmbNamedExports.SelectedItem)
        Me.cmbNamedExports.Items.Remove(Me.cmbNamedExports.SelectedItem)
        ' Index 0 is the first remaining saved export, or NEW_EXPORT if none is left. The change
        ' loads that selection.
        Me.cmbNamedExports.SelectedIndex = 0
        MessageBox.Show("Named export '" & selected & "' has been deleted.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        MessageBox.Show("No named export has been chosen.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

  Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click, cmdSaveAs.Click
    Try
      Dim existingExport As OfficeExportList
      Dim named_export As String
      Dim exists As Boolean
      Dim officeExportList As OfficeExportList
      Dim col As New ArrayList

      Cursor = Cursors.WaitCursor

      ' Both Save buttons use this handler, and Save As is recognised by its caption. A name is
      ' asked for when nothing is loaded or on Save As. Otherwise the loaded name is reused, which
      ' overwrites that export.
      If Me.cmbNamedExports.SelectedItem = NEW_EXPORT Or DirectCast(sender, CustomButton).Text = Me.cmdSaveAs.Text Then
        named_export = ControlHelper.GetInputboxValue("Claudia 2005", "Save Office Export", "Named Export:")
      Else
        named_export = Me.cmbNamedExports.SelectedItem
      End If

      ' An empty name, as from a cancelled input box, saves nothing.
      If Not named_export.Length = 0 Then
        exists = Me._officeFactory.ExistsNamedExport(named_export)

        ' A duplicate name is refused only when starting from NEW_EXPORT. A Save As from a loaded
        ' export onto an existing name replaces that export.
        If exists And Me.cmbNamedExports.SelectedItem = NEW_EXPORT Then
          MessageBox.Show("A named export by that name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Sub
        Else
          ' Removing first means AddNamedExport never holds two lists with one name.
          Me._officeFactory.RemoveNamedExport(named_export)
          officeExportList = Me.GetOfficeExportList
          officeExportList.NamedExport = named_export
          Me._officeFactory.AddNamedExport(officeExportList)

          ' The combo is rebuilt from the sorted factory, with NEW_EXPORT last, so that its order
          ' matches AddNamedExportLists.
          Me.cmbNamedExports.Items.Clear()

          Me._officeFactory.Sort()
          For Each officeExportList In Me._officeFactory
            Me.cmbNamedExports.Items.Add(officeExportList.NamedExport)
          Next
          Me.cmbNamedExports.Items.Add(NEW_EXPORT)

          Me.cmbNamedExports.SelectedItem = named_export
          Me._officeGrid.IsDirty = False
          MessageBox.Show("Named export has been saved.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
      End If

    Catch ex As Exception
      ClientHelper.HandleException(ex)
    Finally
      Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Choosing NEW_EXPORT resets the grid to all reports checked and selects a new file. A saved
  ''' name that FindNamedExport cannot find leaves the form as it is.
  ''' </summary>
  Private Sub cmbNamedExports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNamedExports.SelectedIndexChanged
    Try
      If Not Me.cmbNamedExports.SelectedItem = NEW_EXPORT Then
        Dim officeExportList As OfficeExportList = Me._officeFactory.FindNamedExport(Me.cmbNamedExports.SelectedItem)

        If Not officeExportList Is Nothing Then
          LoadNamedExport(officeExportList)
        End If
      Else
        AddReportsToGrid()
        Me.txtFile.Text = String.Empty
        Me.optNewFile.Checked = True
      End If
    Catch ex As Exception
      ClientHelper.HandleException(ex)
    End Try
  End Sub

#End Region

#Region " Developer Methods "

  Private Sub FolderBrowserDialog1_HelpRequest(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderBrowserDialog1.HelpRequest

  End Sub

#End Region

End Class
