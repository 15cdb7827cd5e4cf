' A dialog where the user ticks reports in a tree and picks a sheet, then each ticked report's
' relation collection is attached to that sheet's tab page. The constructor fills the tree from
' the report list and the combo box from the sheet tab pages' captions. The OK handler finds the
' tab page again by the chosen caption, so sheet captions act as lookup keys. ReportTreeNode keeps
' each report with its tree node.
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls

Public Class frmMoveReports
    Inherits System.Windows.Forms.Form

    Private _reports As ArrayList
    Private _sheets As ArrayList

    Public Sub New(ByVal reports As ArrayList, ByVal sheets As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _reports = reports
        _sheets = sheets

        Initialize()

    End Sub

    Private Sub Initialize()
        Dim report As Report
        Dim tabpage As Tabpage
        Try
            Me.Text = "Claudia 2005"

            For Each report In _reports
                Me.treevwReports.Nodes.Add(New ReportTreeNode(report))
            Next

            For Each tabpage In _sheets
                Me.cmbSheets.Items.Add(tabpage.Text)
            Next

            ' If the sheet list is empty, this index is out of range and the error is rethrown as
            ' an ApplicationException.
            Me.cmbSheets.SelectedIndex = 0
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim bReportSelected As Boolean = False
        Dim relationCollection As RelationCollection
        Dim report As Report
        Dim treevwReportNode As ReportTreeNode
        Dim tabpage As Tabpage
        Dim sTabName As String

        Try
            sTabName = CStr(cmbSheets.SelectedItem)

            tabpage = Main._frmMain._frmProject.tabSheets.GetTabpage(sTabName)

            ' Only ticked nodes are moved; unticked reports keep their current sheet.
            For Each treevwReportNode In Me.treevwReports.Nodes
                If treevwReportNode.Checked Then

                    bReportSelected = True

                    report = CType(treevwReportNode.Report, Report)

                    relationCollection = Main._frmMain._frmProject._relations.FindRelationCollection(report)

                    ' Setting the tab page on the relation collection is what moves the report to
                    ' the chosen sheet.
                    relationCollection.Tabpage = tabpage

                End If
            Next

            If bReportSelected Then

                Main._frmMain._frmProject.tabSheets.SelectTabpage(tabpage)

                Me.Close()
            Else
                MessageBox.Show("You have not selected a report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


End Class

Public Class ReportTreeNode
    Inherits TreeNode

    Private _report As Report

    Public Sub New(ByVal report As Report)
        MyBase.New()

        ' The caption comes from the report viewed as a UserControl, so a report that is not a
        ' UserControl fails this cast.
        MyBase.Text = CType(report, System.Windows.Forms.UserControl).Text

        _report = report

    End Sub

    ''' <summary>
    ''' Typed as Object, so the OK handler casts it back to Report.
    ''' </summary>
    Public Property Report() As Object
        Get
            Return _report
        End Get
        Set(ByVal Value As Object)
            _report = CType(Value, Report)
        End Set
    End Property

End Class
