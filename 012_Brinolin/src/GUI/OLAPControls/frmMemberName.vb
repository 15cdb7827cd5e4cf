Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.Helper
Imports C1.Win.C1FlexGrid

Namespace GUI.OLAPControls
''' -----------------------------------------------------------------------------
''' 
''' Class	: frmMemberName
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' 	This console is used to view and edit the member names specified for a given
'''     dimension: PNL or MCA column.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class frmMemberName
    Inherits System.Windows.Forms.Form

    'contains the list of member names associated with a dimension: PNL or MCA
    Private _memberNameList As MemberNameList


#Region " Constructor(s) "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize()
    End Sub
#End Region


#Region " Public Properties "
    Public Property MemberNameList() As MemberNameList
        Get
            Return Me._memberNameList
        End Get
        Set(ByVal Value As MemberNameList)
            Me._memberNameList = Value
        End Set
    End Property

#End Region

#Region " Public Methods "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Adds the member names associated to the property MemberNameList.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub AddMemberNames()
        Try
            Dim member As MemberName

            ' A list of Nothing leaves only the header row.
            If Not _memberNameList Is Nothing Then
                For Each member In _memberNameList
                    Me.AddMemberName(True, member.memberName, member.UniqueName)
                Next
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
#End Region

#Region " Private Methods "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Initializes the form.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Initialize()
        Try
            'initialize form
            flxMemberNames.Rows.Count = 1
            ' Column 0 holds the Included flag, column 1 the member name and column 2 the unique
            ' name; every handler relies on these positions.
            flxMemberNames.Cols.Count = 3
            flxMemberNames.Rows.Fixed = 1
            ' There is no fixed column, so the Included check box stays editable.
            flxMemberNames.Cols.Fixed = 0
            flxMemberNames.Cols(0).DataType = GetType(Boolean)
            flxMemberNames.AllowDragging = AllowDraggingEnum.None
            ' Rows stay in list order, since row r maps to list index r - 1.
            flxMemberNames.AllowSorting = AllowSortingEnum.None
            flxMemberNames.ExtendLastCol = True

            'populate column headers
            flxMemberNames.SetData(0, 0, "Included")
            flxMemberNames.SetData(0, 1, "Member Name")
            flxMemberNames.SetData(0, 2, "Unique Name")

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Adds a new member name to the form.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub AddMemberName(ByVal included As Boolean, ByVal memberName As String, ByVal uniqueName As String)
        Try
            flxMemberNames.Rows.Add()
            ' The new row is always the last one.
            Dim row As Integer = flxMemberNames.Rows.Count - 1
            flxMemberNames.SetData(row, 0, included)
            flxMemberNames.SetData(row, 1, memberName)
            flxMemberNames.SetData(row, 2, uniqueName)

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try
    End Sub
#End Region

#Region " Event Processing "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Closes the console.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Captures those member names that are no longer used.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim row As Integer

        Try
            ' Walks the rows from last to first so each RemoveAt shifts only items already
            ' visited. Row r maps to list index r - 1 because row 0 is the header; with three rows
            ' and rows 1 and 3 unchecked, index 2 is removed and then index 0.
            For row = flxMemberNames.Rows.Count - 1 To 1 Step -1
                ' Column 0 is typed Boolean in Initialize, so the check box value converts to a
                ' Boolean here.
                If Not flxMemberNames.GetData(row, 0) Then
                    Me._memberNameList.RemoveAt(row - 1)
                End If
            Next
            Me.Close()

        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Captures the edit associated to a member name.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub flxMemberNames_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxMemberNames.AfterEdit
        Dim member As MemberName

        Try
            ' This uses the same offset of one between row and list index, which holds only while
            ' the rows were added from the list in list order.
            member = _memberNameList(e.Row - 1)
            If Not member Is Nothing Then
                ' Edits are written into the list as soon as a cell is committed, so closing with
                ' Cancel does not undo them; only the exclusions wait for OK.
                member.memberName = flxMemberNames.GetData(e.Row, 1)
                member.UniqueName = flxMemberNames.GetData(e.Row, 2)
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try

    End Sub

    Private Sub flxMemberNames_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flxMemberNames.ValidateEdit
        Dim message As String

        Try
            ' The message only informs the user; the empty value is still accepted.
            If e.Col <> 0 AndAlso flxMemberNames.Editor.Text.Length = 0 Then
                If e.Col = 1 Then
                    message = "You have not specified a member name."
                ElseIf e.Col = 2 Then
                    message = "You have not specified a unique name."
                End If
                MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            ClientHelper.HandleException(ex)

        End Try
    End Sub
#End Region


End Class
End Namespace
