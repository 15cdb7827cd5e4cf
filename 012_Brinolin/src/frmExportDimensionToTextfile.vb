' Shows a dialog that writes the members of one chosen OLAP dimension to a text file. The
' constructor fills the dimension combo from the given list. DimensionChangedEvent is raised at
' construction, on load and on every dimension change. Level checkboxes appear only after Levels
' is set and FillLevels is called. On OK, IsValid requires a file name and a checked level.
' ExportFile then narrows a data copy to the chosen dimension, runs the query and writes each
' member of a checked level, followed by the chosen separator.
#Region " Imports "
Imports System.IO
Imports ADOMD
#End Region

Public Class frmExportDimensionToTextfile
    Inherits System.Windows.Forms.Form

    Public Event DimensionChangedEvent(ByVal sender As Object, ByVal e As EventArgs)

#Region " Constructor "
    ''' <summary>
    ''' The separator index is set before Initialize so GetSign always has a selection. An empty
    ''' dgList makes Initialize fail on SelectedIndex = 0, and that failure is rethrown wrapped.
    ''' </summary>
    Public Sub New(ByVal dgList As ArrayList, ByVal od As OLAP.Data.OLAPData)

        Me.InitializeComponent()

        Me.cmbSeparator.SelectedIndex = 0

        Me._dgList = dgList
        Me._od = od
        Me.Initialize()

    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Events raised here, including the one fired by setting cmbDimension.SelectedIndex, reach no
    ''' outside handler, because nothing can subscribe before the constructor returns. The Load
    ''' handler raises the event again for that reason.
    ''' </summary>
    Private Sub Initialize()
        Try
            Me.treevwLevels.CheckBoxes = True
            Me.treevwLevels.ImageList = Me.imgList
            Me.cmbDimension.Items.Clear()
            For Each dg As GUI.OLAPControls.DimensionGroup In Me._dgList
                Me.cmbDimension.Items.Add(dg)
            Next
            Me.cmbDimension.SelectedIndex = 0
            Me.cmbExportWhat.SelectedIndex = 0

            RaiseEvent DimensionChangedEvent(Me, New EventArgs())

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Only stores the level names for FillLevels. Setting it does not rebuild the tree by itself.
    ''' </summary>
    Public WriteOnly Property Levels() As ArrayList
        Set(ByVal Value As ArrayList)
            Me._levels = Value
        End Set
    End Property
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Maps the separator combo's text to the string written after each member. Text matching none
    ''' of the four names leaves sign as Nothing, and appending Nothing adds no separator.
    ''' </summary>
    Private Function GetSign() As String
        Try
            Dim item As Object = Me.cmbSeparator.SelectedItem
            Dim sign As String
            If item = "Comma" Then
                sign = ","
            ElseIf item = "NewLine" Then
                sign = vbCrLf
            ElseIf item = "Semicolon" Then
                sign = ";"
            ElseIf item = "Tab" Then
                sign = vbTab
            End If
            Return sign
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Every early exit shows a message and returns without creating a file. Only unexpected
    ''' failures outside the inner handlers are rethrown to the caller.
    ''' </summary>
    Public Sub ExportFile(ByVal file As String)
        Dim sb As New System.Text.StringBuilder()
        Dim count As Integer = 0
        Try
            'get the seperator
            Dim sign As String = Me.GetSign()

            'get the datagrid members
            Dim od As OLAP.Data.OLAPData = _od.GetOLAPDataCopy()

            Dim dg As Brinolin.GUI.OLAPControls.DimensionGroup = _
             CType(cmbDimension.SelectedItem, Brinolin.GUI.OLAPControls.DimensionGroup)

            ' Both checks show the same message: the dimension must exist in the copy, and its
            ' MDXList must have at least one entry.
            If Not od.DimensionList.ExistsDimension(dg.Dimension, dg.Hierarchy) Then
                MessageBox.Show("There are no members to export for this dimension.", "Claudia 2005", _
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If CType(od.DimensionList.GetDimension(dg.Dimension, dg.Hierarchy).MDXList, ArrayList).Count = 0 Then
                MessageBox.Show("There are no members to export for this dimension.", "Claudia 2005", _
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'keep only the dimension needed
            od.KeepDimension(dg.Dimension, dg.Hierarchy)

            'build the mdx
            Dim cs As Cellset
            Try
                ' Any failure building or running the query is reported with its own message.
                cs = OLAP.Data.MDXBuilder.GETOLAPData(od, False)
            Catch ex As Exception
                MessageBox.Show(ex.GetBaseException.Message, "Claudia 2005", _
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            'create the textfile
            For Each pos As Position In cs.Axes(0).Positions
                Dim mem As Member = pos.Members(0)
                Dim lev As Integer = mem.LevelDepth
                ' The tree node index is taken as the member's level depth. For example, a member
                ' with LevelDepth 2 is exported only when the third node is checked.
                If Me.treevwLevels.Nodes(lev).Checked Then
                    If Me.cmbExportWhat.SelectedItem = "Caption" Then sb.Append(mem.Caption) Else sb.Append(mem.UniqueName)
                    ' The separator follows every member, including the last. Three captions with
                    ' Comma give "A,B,C,", and with NewLine each member ends its own line.
                    sb.Append(sign)
                    count += 1
                End If
            Next

            'messagebox if no items to export
            If count = 0 Then
                MessageBox.Show("There are no members to export for the level(s) you have chosen.", "Claudia 2005", _
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'write to file
            Try
                ' FileMode.Create replaces any existing file. The Finally closes the writer, which
                ' flushes the text, and closes the stream even if the writer could not be built.
                Dim fs As New FileStream(file, FileMode.Create)
                Dim sw As StreamWriter = Nothing
                Try
                    sw = New StreamWriter(fs)
                    sw.Write(sb)
                Finally
                    If Not sw Is Nothing Then sw.Close()
                    fs.Close()
                End Try
            Catch ex As IO.IOException
                ' An IOException while opening or writing is reported as a locked file. Any other
                ' failure shows its base message instead.
                MessageBox.Show("Data cannot be exported to file '" & file & "' because it is probably locked by another application.", _
                 "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Catch ex As Exception
                MessageBox.Show(ex.GetBaseException.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            'check for succes
            If System.IO.File.Exists(file) Then
                Dim message As String
                message = "The file '" & Me.txtFile.Text & "' has been created." & vbCrLf & vbCrLf
                ' IIf picks the wording from count. For example, 1 gives "1 member was exported."
                ' and 4 gives "4 members were exported."
                message &= count.ToString & IIf(count = 1, " member was ", " members were ") & "exported."
                MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("The file has not been created." & vbCrLf & vbCrLf & "An error occured.", _
                 "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The tree is cleared even when no levels were set, which leaves nothing to check and makes
    ''' IsValid refuse the export. Image indexes start at 6 and rise by one per level, so the third
    ''' level uses image 8, and imgList must hold that many images.
    ''' </summary>
    Public Sub FillLevels(ByVal dg As GUI.OLAPControls.DimensionGroup)
        Try
            Dim levDepth As Integer = 6
            Me.treevwLevels.Nodes.Clear()
            Dim lev As ArrayList = Me._levels
            If Not lev Is Nothing Then
                For Each l As String In lev
                    Dim node As New TreeNode(l)
                    node.ImageIndex = levDepth
                    node.SelectedImageIndex = levDepth
                    Me.treevwLevels.Nodes.Add(node)
                    levDepth += 1
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            Dim sfd As New SaveFileDialog
            sfd.Filter = "text files (*.txt)|*.txt"
            Dim res As DialogResult = sfd.ShowDialog()
            If res = DialogResult.OK Then Me.txtFile.Text = sfd.FileName
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' message is assigned only when the result is False. The level check runs only when a file
    ''' name is present, so only the first problem found is reported.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Try
            Dim valid As Boolean = True
            If Me.txtFile.Text.Length = 0 Then
                valid = False
                message = "You have not specified a file."
            End If

            Dim checked As Boolean = False
            If valid Then
                For Each tn As TreeNode In Me.treevwLevels.Nodes
                    If tn.Checked Then
                        checked = True
                        Exit For
                    End If
                Next
                If Not checked Then
                    valid = False
                    message = "You have not specified a level."
                End If
            End If

            Return valid
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Gives event handlers the DimensionGroup currently selected in the combo.
    ''' </summary>
    Public ReadOnly Property DimensionGroup() As Brinolin.GUI.OLAPControls.DimensionGroup
        Get
            Return CType(Me.cmbDimension.SelectedItem, Brinolin.GUI.OLAPControls.DimensionGroup)
        End Get
    End Property
#End Region

#Region " Button Events "
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim msg As String
            If Not Me.IsValid(msg) Then
                MessageBox.Show(msg, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If Me.txtFile.Text.Length = 0 Then Exit Sub
            Me.ExportFile(Me.txtFile.Text)
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region " Private Events "
    ''' <summary>
    ''' Lets a listener refresh the levels whenever the user picks another dimension.
    ''' </summary>
    Private Sub cmbDimension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDimension.SelectedIndexChanged
        Try
            RaiseEvent DimensionChangedEvent(Me, New EventArgs())
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' By load time, handlers attached after construction can react. Any exception they throw here
    ''' is discarded without a message.
    ''' </summary>
    Private Sub frmExportDimensionToTextfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            RaiseEvent DimensionChangedEvent(Me, New EventArgs())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A left double-click flips each node's check state on its own. Mixed selections are inverted
    ''' rather than all set to checked or unchecked.
    ''' </summary>
    Private Sub treevwLevels_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treevwLevels.MouseDown
        Try
            If e.Clicks = 2 And e.Button = Windows.Forms.MouseButtons.Left Then
                For Each tn As TreeNode In Me.treevwLevels.Nodes
                    tn.Checked = Not tn.Checked
                Next
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Private Variables "
    ''' <summary>
    ''' Each item must be a DimensionGroup, or the For Each in Initialize fails on the cast.
    ''' </summary>
    Private _dgList As ArrayList
    Private _od As OLAP.Data.OLAPData
    Private _levels As ArrayList

#End Region

End Class
