' Shows a dialog that lists the reports needing OLAP data as checkable tree nodes and pre-checks
' the ones already linked. AddReports must run first, since it stores the active report and the
' linked list that OK later uses. On OK, the linked list is cleared and each checked report is
' added to the active report's LinkedReports. Cancel closes the dialog without touching either
' list.
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.Constants

Namespace GUI.OLAPControls
Public Class frmReportsLinked
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the caller's dependantReports list itself, so clearing it on OK empties the caller's
    ''' list too.
    ''' </summary>
    Private _linkedReports As ArrayList
    Private _activeReport As Report

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    Public Sub AddReports(ByVal activeReport As Report, ByVal reports As ArrayList, ByVal dependantReports As ArrayList)
        Try
            Dim reportTreeNode As DependantReportTreeNode
            _activeReport = activeReport
            _linkedReports = dependantReports
            For Each reportItem As Report In reports
                ' Reports whose content is DataNotRequired get no node, so they can never be
                ' chosen as links.
                If reportItem.OlapDataContainer.OLAPContent <> OLAPConstants.OLAPContent.DataNotRequired Then
                    reportTreeNode = New DependantReportTreeNode(reportItem.Text, reportItem)
                    treevwReports.Nodes.Add(reportTreeNode)
                    Dim currentReport As Report
                    ' Matching is by object identity (Is), not by title. A report in
                    ' dependantReports but not in reports gets no node.
                    For Each currentReport In dependantReports
                        If (currentReport Is reportItem) Then
                            reportTreeNode.Checked = True
                        End If
                    Next
                End If
            Next
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            UpdateDependantReports()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub UpdateDependantReports()
        Try
            Dim hasChecked As Boolean = False
            ' Requires AddReports to have run first. Otherwise _linkedReports is Nothing, and the
            ' resulting exception reaches cmdOK_Click's handler.
            _linkedReports.Clear()
            Dim depRepTreeNode As DependantReportTreeNode
            For Each depRepTreeNode In treevwReports.Nodes
                If depRepTreeNode.Checked Then
                    hasChecked = True
                    ' Only checked nodes are added. Unchecked reports are not removed from
                    ' LinkedReports by this loop.
                    _activeReport.OlapDataContainer.Content.LinkedReports.Add(depRepTreeNode.Report)
                End If
            Next
            Me.Close()
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message, ex)
        End Try
    End Sub


    ' Toggle the check state of all reports
    Private Sub treevwLevels_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treevwReports.MouseDown
        Try
            ' if double clicked
            If (e.Clicks = 2) And (e.Button = Windows.Forms.MouseButtons.Left) Then
                Dim child As Windows.Forms.TreeNode
                For Each child In Me.treevwReports.Nodes
                    child.Checked = Not child.Checked
                Next
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub


End Class
End Namespace
