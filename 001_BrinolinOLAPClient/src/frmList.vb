''' <summary>
''' Shows a short label, a longer description and a combo box filled from the caller's list,
''' preselecting the first item unless the list is empty. The form does not close itself: OK and
''' Cancel each raise Action carrying the matching dialog result, and the handler decides what
''' happens next. OK also sets a wait cursor, which is reset only when the form closes, so it stays
''' if the handler keeps the form open.
''' </summary>
Public Class frmList

    Public Event Action(ByVal sender As Object, ByVal e As ListEventArgs)

    Public Sub New(ByVal longText As String, ByVal shortText As String, ByVal list As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lblText.Text = shortText
        Me.DescriptionPanel1.Description = longText
        FillList(list)
        Me.Text = "Claudia 2005"
    End Sub

    Private Sub FillList(ByVal list As ArrayList)
        Try
            Me.cmbItems.Items.Clear()
            For Each item As Object In list
                Me.cmbItems.Items.Add(item)
            Next
            If Me.cmbItems.Items.Count <> 0 Then
                Me.cmbItems.SelectedIndex = 0
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent Action(Me, New ListEventArgs(System.Windows.Forms.DialogResult.Cancel))
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Cursor = Cursors.WaitCursor
        RaiseEvent Action(Me, New ListEventArgs(System.Windows.Forms.DialogResult.OK))
    End Sub

    Private Sub frmList_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Cursor = Cursors.Default
    End Sub
End Class
