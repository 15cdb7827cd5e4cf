' Backs an options dialog that edits a report's OLAP display settings and some application-wide
' settings. On load, the controls are filled from the report's OLAP data object, from the
' application settings and from a registry flag. On OK, IsValid checks the input first, and only
' then are the values written back. Writing back can add a default slicer, refetches the report's
' OLAP data, re-points background images, sets up the autosave timer and stores the registry flag.
' When no report is supplied, the OLAP controls are disabled and only the general settings can be
' changed.
Imports Microsoft.Win32
Imports Brinolin.GUI.Controls

''' <summary>
''' This form is used to work with OLAP options for a Report.
''' </summary>
Public Class frmOptions

    ''' <summary>
    ''' The report whose OLAP data this dialog edits; it may be Nothing, and the load and save code
    ''' both check for that.
    ''' </summary>
    Private _report As GUI.OLAPControls.Report
    ''' <summary>
    ''' Subkey under HKEY_LOCAL_MACHINE that holds the AutoUpdate flag, used by both registry
    ''' helpers.
    ''' </summary>
    Private Const UPDATEREGPATH As String = "SOFTWARE\\Brinolin\\Claudia"
    Public Property Report() As GUI.OLAPControls.Report
        Get
            Return _report
        End Get
        Set(Value As GUI.OLAPControls.Report)
            _report = Value
        End Set
    End Property
    ''' <summary>
    ''' Initializes a new instance of frmOptions
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(report As GUI.OLAPControls.Report)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _report = report
        ' set form caption
        Me.Text = "Claudia 2005"
    End Sub

    ''' <summary>
    ''' Checks if frmOptions has valid values entered
    ''' </summary>
    ''' <returns>True if the entered values are valid</returns>
    ''' <remarks></remarks>
    Private Function IsValid(ByRef message As String) As Boolean
        ' Reports only the first problem found: the formatting check at the second If runs only
        ' while valid is still True, so message never gets overwritten.
        Try
            Dim valid As Boolean = True
            Dim value As Double
            If chkDivideBy.Checked Then
                If ClientHelper.IsNumberValid(System.Globalization.NumberStyles.Float, txtDivideBy.Text, value) = False Then
                    message = "You have not entered a numeric value to divide values with."
                    valid = False
                Else
                    If ClientHelper.ParseDouble(txtDivideBy.Text, System.Globalization.NumberStyles.Float) < Double.MinValue Or ClientHelper.ParseDouble(txtDivideBy.Text, System.Globalization.NumberStyles.Float) > Double.MaxValue Then
                        message = "The value you want to divide with is too small or too high."
                        valid = False
                    End If
                End If
            End If
            If chkCustFormatting.Checked And valid = True Then
                If txtCustFormatting.Text.Length = 0 Then
                    message = "You have not entered an expression for customized formatting."
                    valid = False
                End If
            End If
            Return valid
        Catch ex As Exception
            ' Rewraps the exception with the same message, so the caller's handler sees it with
            ' the original as the inner exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Sub SetUpdatingComponents(update As Boolean)
        Try
            ' Opened writable; if the subkey does not exist, OpenSubKey returns Nothing and no
            ' value is written.
            Using reg As RegistryKey = Registry.LocalMachine.OpenSubKey(UPDATEREGPATH, True)
            If Not (reg Is Nothing) Then
                ' Stored as "TRUE" or "FALSE", which matches the exact-case comparison in
                ' GetUpdatingComponents.
                reg.SetValue("AutoUpdate", update.ToString.ToUpper)
            End If
            End Using
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Function GetUpdatingComponents() As Boolean
        Try
            ' A missing key or a missing value gives False, so components are treated as not
            ' auto-updating by default.
            Using reg As RegistryKey = Registry.LocalMachine.OpenSubKey(UPDATEREGPATH)
            If Not (reg Is Nothing) Then
                Dim val As String = reg.GetValue("AutoUpdate")
                If val = "TRUE" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
            End Using
        Catch ex As Exception
            ' After the exception is handled, the function falls off the end and returns the
            ' default Boolean value, False.
            ClientHelper.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Saves the options and closes the form
    ''' </summary>
    ''' <param name="sender">variable <u>sender</u> as <b>Object</b></param>
    ''' <param name="e">variable <u>e</u> as <b>EventArgs</b></param>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim message As String
            ' Nothing is saved unless every check passes; otherwise the else branch shows the
            ' message and the form stays open.
            If IsValid(message) Then
                'save modifications to OLAPData Object
                If Not _report Is Nothing Then
                    ' All option changes are written to this object before GetOLAPData is called,
                    ' so the refetch uses the new settings.
                    With CType(_report.OlapDataContainer.Content.olapdata, OLAP.Data.OLAPData)
                        ' Runs only when the report has no slicer dimension at all; it seeds one
                        ' from the project's dimension manager.
                        If .DimensionList.GetDimensions(OLAP.Data.DimensionContainer.DimensionType.Slicer).Count = 0 Then
                            For Each dimension As GUI.OLAPControls.DimensionMemberContainer In Main._frmMain._frmProject._DimensionManager.GetDimensions
                                ' Exit For follows in both branches, so at most one slicer is
                                ' added: the first managed dimension not already in the list.
                                If Not .DimensionList.ExistsDimension(dimension.Dimension, dimension.Hierarchy) Then
                                    Dim slicer As OLAP.Data.DimensionContainer = .DimensionList.Add(dimension.Dimension, dimension.Hierarchy, OLAP.Data.DimensionContainer.DimensionType.Slicer)
                                    If slicer.Hierarchy.Length = 0 Then
                                        ' Without a hierarchy the set is "[Dim].DefaultMember";
                                        ' with dimension Time and hierarchy Fiscal it becomes
                                        ' "[Time].[Fiscal].DefaultMember".
                                        slicer.MDXList.Add(New OLAP.Data.MDXSet("[" & slicer.Dimension & "].DefaultMember", "[" & slicer.Dimension & "].DefaultMember", OLAP.Constants.OLAPConstants.DrillAction.DefaultMember, 0))
                                        Exit For
                                    Else
                                        If Not slicer.Hierarchy.Length = 0 Then
                                            slicer.MDXList.Add(New OLAP.Data.MDXSet("[" & slicer.Dimension & "].[" & slicer.Hierarchy & "].DefaultMember", "[" & slicer.Dimension & "].[" & slicer.Hierarchy & "].DefaultMember", OLAP.Constants.OLAPConstants.DrillAction.DefaultMember, 0))
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                        If chkDivideBy.Checked Then
                            ' Parsing is safe to repeat here because IsValid has already accepted
                            ' this text with the same number style.
                            Dim divideNumber As Double = ClientHelper.ParseDouble(txtDivideBy.Text, System.Globalization.NumberStyles.Float)
                            .DivideByEnabled = True
                            .DivideByNumber = divideNumber
                        Else
                            .DivideByEnabled = False
                        End If
                        If chkCustFormatting.Checked Then
                            .CustomFormat = txtCustFormatting.Text
                            .CustomFormattingEnabled = True
                        Else
                            .CustomFormattingEnabled = False
                        End If
                        If cmbNoDecimals.SelectedItem = "Automatic" Then
                            ' -1 is the marker for "Automatic"; frmOptions_Load maps it back to
                            ' that combo item.
                            .NoOfDecimals = -1
                        Else
                            .NoOfDecimals = cmbNoDecimals.SelectedItem
                        End If
                        ' Get the cellset
                        _report.OlapDataContainer.Content.GetOLAPData()
                    End With

                End If
                ' Images that still use the old background path are moved to the new one. This
                ' must run before AppSettings is overwritten, or the old path is lost.
                For Each oImage As GUI.OLAPControls.PresentationImage In Main._frmMain._frmProject._presentationImage
                    If oImage.imagePath = AppSettings.ReportAreaBackgroundImage Then
                        oImage.imagePath = txtBackgroundImage.Text
                    End If
                Next
                AppSettings.ReportAreaBackgroundImage = txtBackgroundImage.Text
                Main._frmMain._frmProject.SetReportAreaImage()

                If chkAutoSave.Checked Then
                    Main._frmMain._frmProject.tmrAutoSave.Enabled = True
                    ' The control holds minutes and the timer wants milliseconds; for example, 5
                    ' minutes gives 5 * 1000 * 60 = 300000.
                    Main._frmMain._frmProject.tmrAutoSave.Interval = numAutosave.Value * 1000 * 60
                Else
                    Main._frmMain._frmProject.tmrAutoSave.Enabled = False
                End If
                AppSettings.Autosave = chkAutoSave.Checked
                If chkAutoSave.Checked Then AppSettings.AutosaveMin = Integer.Parse(numAutosave.Value)

                SetUpdatingComponents(chkUpdateComponents.Checked)
                Me.Close()
            Else
                ' Switches to the second tab, where the options that failed validation are shown.
                tabQuery.SelectedIndex = 1
                MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form
    ''' </summary>
    ''' <param name="sender">variable <u>sender</u> as <b>Object</b></param>
    ''' <param name="e">variable <u>e</u> as <b>EventArgs</b></param>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub chkDivideBy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDivideBy.CheckedChanged
        Try
            txtDivideBy.Enabled = chkDivideBy.Checked
            If chkDivideBy.Checked Then
                ' Checking the box clears the old divisor, so the user starts from an empty field.
                txtDivideBy.Text = String.Empty
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both tabs are enabled up front; only the individual OLAP controls below are turned
            ' off when there is no report.
            TabPage1.Enabled = True
            TabPage3.Enabled = True

            chkAutoSave.Checked = AppSettings.Autosave
            numAutosave.Enabled = AppSettings.Autosave
            If chkAutoSave.Checked Then
                ' The stored minute count is loaded only when autosave is on, so the control keeps
                ' its default otherwise.
                numAutosave.Value = AppSettings.AutosaveMin
            End If
            txtBackgroundImage.Text = AppSettings.ReportAreaBackgroundImage
            chkUpdateComponents.Checked = GetUpdatingComponents()


            ' Without a report there is no OLAP data to show, so the OLAP controls are disabled
            ' and the rest of the load is skipped.
            If _report Is Nothing Then
                Dim setEnabled As Boolean = False
                chkDivideBy.Enabled = setEnabled
                txtDivideBy.Enabled = setEnabled
                cmbNoDecimals.Enabled = setEnabled
                chkCustFormatting.Enabled = setEnabled
                txtCustFormatting.Enabled = setEnabled
                Exit Sub
            End If
            Dim enabled As Boolean = True
            chkDivideBy.Enabled = enabled
            txtDivideBy.Enabled = enabled
            cmbNoDecimals.Enabled = enabled
            chkCustFormatting.Enabled = enabled
            txtCustFormatting.Enabled = enabled
            Dim olapData As OLAP.Data.OLAPData = CType(_report.OlapDataContainer.Content.olapdata, OLAP.Data.OLAPData)
            chkDivideBy.Checked = olapData.DivideByEnabled
            ' Called directly to sync txtDivideBy's enabled state. It runs before the stored
            ' number is put in, because the handler clears the text when the box is checked.
            chkDivideBy_CheckedChanged(Nothing, Nothing)
            If olapData.DivideByEnabled Then
                txtDivideBy.Text = olapData.DivideByNumber
            End If
            ' Any value other than -1 is shown as its string form, which has to match one of the
            ' combo's items to be selected.
            If Not olapData.NoOfDecimals = -1 Then
                cmbNoDecimals.SelectedItem = olapData.NoOfDecimals.ToString
            Else
                cmbNoDecimals.SelectedItem = "Automatic"
            End If

            chkCustFormatting.Checked = olapData.CustomFormattingEnabled
            ' Syncs the dependent controls. If custom formatting is on, this disables the decimals
            ' combo that the lines above had just enabled.
            chkCustFormatting_CheckedChanged(Nothing, Nothing)
            If olapData.CustomFormattingEnabled Then
                txtCustFormatting.Text = olapData.CustomFormat
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub chkCustFormatting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustFormatting.CheckedChanged
        Try
            Dim enabled As Boolean = chkCustFormatting.Checked
            txtCustFormatting.Enabled = enabled
            ' Custom formatting and a fixed number of decimals exclude each other, so the decimals
            ' controls are enabled only while custom formatting is off.
            lblNoOfDecimals.Enabled = Not enabled
            cmbNoDecimals.Enabled = Not enabled
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub chkAutoSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSave.CheckedChanged
        ' Keeps the minutes control usable only while autosave is checked, which matches the save
        ' code that reads it only in that case.
        numAutosave.Enabled = chkAutoSave.Checked
    End Sub

    Private Sub cmdImageBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImageBrowse.Click
        Try
            'create filter - only images are supported
            Dim filter As String = "Jpeg files (*.jpg;*.jpeg)|*.jpg;*.jpeg|Gif files (*.gif)|*.gif|Metafiles (*.emf)|*.emf|Bmp files (*.bmp)|*.bmp|Png files (*.png)|*.png|All graphic files (*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png)|*.emf;*.bmp;*.gif;*.jpg;*.jpeg;*.png"
            'show fileopen dialog
            Dim ImageDialog As New OpenFileDialog
            With ImageDialog
                .Title = "Select Image"
                .Multiselect = False
                ' The last filter entry lets the user see every supported image type at once.
                .Filter = filter
            End With
            Dim result As DialogResult = ImageDialog.ShowDialog
            If result = DialogResult.OK Then
                'Load image for current report object
                txtBackgroundImage.Text = ImageDialog.FileName
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
