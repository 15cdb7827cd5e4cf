' Lets the user pick levels of one dimension hierarchy by checking tree nodes, then writes those
' choices into the OLAP data. The constructor stores the data, dimension and hierarchy and fills
' the tree, one node per level name. On OK, IsValid requires at least one checked node. The
' dimension's slicer container is then fetched or created and its MDX list cleared, and all
' members of each checked level are added by that node's position. getolapdata is called on the
' selected report's content before and after these changes.
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Math
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Controls

Partial Public Class frmLevels

    Private _od As OLAPData
    Private _sDimension As String
    Private _sHierarchy As String

    Public Sub New(ByVal od As OLAPData, ByVal dimension As String, ByVal hierarchy As String, ByVal levels As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _od = od
        _sDimension = dimension
        _sHierarchy = hierarchy
        AddLevels(levels)
    End Sub

#Region " Form Methods "

    ''' <summary>
    ''' Nodes are added in list order, and cmdOK_Click relies on that order, because a node's
    ''' position becomes the level index passed to AddAllMembersInLevel.
    ''' </summary>
    Private Sub AddLevels(ByVal levels As ArrayList)
        Dim imageIndex As Integer = 6
        Try
            For Each level As System.String In levels
                Dim levelnode As New TreeNode(level)
                levelnode.ImageIndex = 6
                levelnode.SelectedImageIndex = 6
                treevwLevels.Nodes.Add(levelnode)
                imageIndex += 1
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts checked nodes; with none, it returns False and sets message, otherwise message is
    ''' left as passed in.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Try
            Dim bValid As Boolean = True
            Dim checked As Integer = 0
            For Each levelnode As TreeNode In treevwLevels.Nodes
                If (levelnode.Checked) Then
                    checked += 1
                End If
            Next

            If checked = 0 Then
                bValid = False
                message = _
                    "You have not chosen any levels."
            End If

            Return bValid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

#Region " Event Handlers "

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Index advances for every node, checked or not, so it always equals the node's
            ' position; checking only the third node passes index 2.
            Dim index As Integer = 0
            Dim message As String
            If (IsValid(message)) Then
                Main._frmMain._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.getolapdata()

                Dim dimContainer As DimensionContainer = _
                    _od.DimensionList.GetDimension(_sDimension, _sHierarchy)
                ' When no container exists for this dimension and hierarchy, a new one is added as
                ' a slicer.
                If dimContainer Is Nothing Then
                    dimContainer = _od.DimensionList.Add(_sDimension, _
                        _sHierarchy, DimensionContainer.DimensionType.Slicer)
                End If
                ' Clearing first means only the levels checked now remain, not earlier selections.
                dimContainer.MDXList.Clear()
                For Each levelnode As TreeNode In treevwLevels.Nodes
                    If (levelnode.Checked) Then
                        _od.AddAllMembersInLevel( _
                            dimContainer.Dimension, _
                            dimContainer.Hierarchy, _
                            index)
                    End If
                    index += 1
                Next

                Main._frmMain._frmProject.reportContainer.SelectedReport.OlapDataContainer.Content.getolapdata()
                Me.Close()
            Else
                MessageBox.Show( _
                    message, _
                    "Claudia 2005", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub treevwLevels_MouseDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles treevwLevels.MouseDown
        Try
            ' Each node is inverted on its own rather than all set alike, so a checked and an
            ' unchecked node become unchecked and checked.
            If (e.Clicks = 2 And e.Button = MouseButtons.Left) Then
                For Each levelnode As TreeNode In treevwLevels.Nodes
                    levelnode.Checked = Not (levelnode.Checked)
                Next
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
