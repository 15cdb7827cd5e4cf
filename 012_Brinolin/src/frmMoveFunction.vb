' Lets the user move checked functions from one user category to another within a MyFunctionsTree.
' The constructor stores the tree and then fills both category lists. Selecting the first source
' category raises the source-list change handler, which lists that category's functions as
' top-level nodes. OK validates the choice, moves each checked function to the target category,
' calls Init on the tree and closes the form. Errors go to ClientHelper.HandleException.
Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.OLAPControls

Public Class frmMoveFunction
    Inherits System.Windows.Forms.Form

    Private _myFunctions As MyFunctionsTree

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal myFunctions As MyFunctionsTree)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _myFunctions = myFunctions
        ' The tree must be stored first, because selecting a category here already fires the
        ' handler that reads functions from it.
        AddCategories()
    End Sub

#End Region

    ''' <summary>
    ''' Returns False with a user message when nothing is checked or both lists name the same
    ''' category. If both checks fail, the second message replaces the first. Only top-level nodes
    ''' are examined.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Try
            Dim bFunctionCheck As Boolean = False
            Dim bReturn As Boolean = True

            Dim node As TreeNode
            For Each node In treevwFunctions.Nodes
                If node.Checked Then
                    bFunctionCheck = True
                End If
            Next
            If Not bFunctionCheck Then
                bReturn = False
                message = "You have not chosen any function to move."
            End If
            If cmbFrom.SelectedItem = cmbTo.SelectedItem Then
                bReturn = False
                message = "You must choose a category to move functions to that are different from the category the functions reside in now."
            End If
            Return bReturn
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Sub AddCategories()
        Try
            Dim categories As ArrayList = _myFunctions.GetCategories

            cmbFrom.Items.Clear()
            cmbTo.Items.Clear()
            Dim sCategories As String
            For Each sCategories In categories
                ' "Predefined functions" is left out of both lists, so it can be neither the
                ' source nor the target of a move.
                If Not sCategories.Equals("Predefined functions") Then
                    cmbFrom.Items.Add(sCategories)
                    cmbTo.Items.Add(sCategories)
                End If
            Next
            ' Throws if no category remains, because index 0 does not exist; the error is rethrown
            ' with its message.
            cmbFrom.SelectedIndex = 0
            cmbTo.SelectedIndex = 0
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub MoveFunctions()
        Try
            Dim sFrom As String = CStr(cmbFrom.SelectedItem)
            Dim sTo As String = CStr(cmbTo.SelectedItem)
            Dim node As TreeNode
            ' Each checked node's text is passed as the function name, and the target category is
            ' the only other argument.
            For Each node In treevwFunctions.Nodes
                If node.Checked = True Then
                    _myFunctions.MoveFunction(node.Text, sTo)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim message As String
            If IsValid(message) Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                MoveFunctions()
                ' Runs once, after every move and before the form closes.
                _myFunctions.Init()
                Me.Close()
            Else
                MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            ' Restores the cursor on every path, including validation failure and errors.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmbFrom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFrom.SelectedIndexChanged
        Try
            Dim functions As ArrayList = _myFunctions.GetFunctions(CStr(cmbFrom.SelectedItem))

            Dim funct As String
            ' Clearing first makes the list show only the newly selected category, so earlier
            ' checks are lost.
            treevwFunctions.Nodes.Clear()
            For Each funct In functions
                treevwFunctions.Nodes.Add(funct)
            Next
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
End Class
