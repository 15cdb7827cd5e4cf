' Dialog letting the user pick one of the supplied items from a combo box; OK keeps the selection,
' while Cancel empties the list before closing.
Imports Brinolin.GUI.Helper

Public Class frmItemCollection

    Public Sub New(ByVal title As String, ByVal longDescription As String, ByVal shortDescription As String, ByVal items As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lblDescription.Text = shortDescription
        Me.DescriptionPanel.Description = longDescription
        Me.Text = title
        ' Runs after InitializeComponent so the combo box exists; an empty list makes this throw.
        FillCombobox(items)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Clearing leaves no item selected, unlike OK.
            Me.cmbItems.Items.Clear()
            Me.Close()

        Catch exp As Exception
            ClientHelper.HandleException(exp)
        End Try
    End Sub

    Private Sub FillCombobox(ByVal items As ArrayList)
        Try
            Dim it As Object
            For Each it In items
                cmbItems.Items.Add(it)
            Next
            ' Preselects the first item; with zero items the index is out of range, and the error
            ' is rethrown wrapped.
            cmbItems.SelectedIndex = 0
        Catch exp As Exception
            Throw New Exception(exp.Message, exp)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
