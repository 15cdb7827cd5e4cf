''' <summary>
''' Puts a DimensionManagerManager grid into the content panel and acts as a confirm dialog for it.
''' When OK is clicked, it checks that at least one grid row has a true value in column 0, raises
''' AddDimensions with the grid as sender, and then closes. The grid is created after
''' InitializeComponent because pnlContent has to exist before the grid can be added to it.
''' </summary>
Public Class frmDimensionManagerManager

    Public Event AddDimensions(ByVal sender As Object, ByVal e As System.EventArgs)
    Public WithEvents _flxDimensionsManager As GUI.OLAPControls.DimensionManagerManager

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize()
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Counts the rows whose column 0 converts to True, starting at row 1 so that row 0 is never
    ''' counted. For example, if rows 1 to 3 hold True, False and True, the result is 2.
    ''' </summary>
    Private Function GetVisibilityCount() As Integer
        Dim mVis As Integer = 0
        Try
            For i As Integer = 1 To Me._flxDimensionsManager.Rows.Count - 1
                If Convert.ToBoolean(Me._flxDimensionsManager.GetData(i, 0)) Then
                    mVis += 1
                End If
            Next
            Return mVis
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Sub Initialize()
        Try

            Me._flxDimensionsManager = New GUI.OLAPControls.DimensionManagerManager
            Me.pnlContent.Controls.Add(_flxDimensionsManager)
            Me._flxDimensionsManager.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Event Handlers "
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim mVis As Integer = GetVisibilityCount()

            ' A count of zero stops here, so no event is raised and the dialog stays open for the
            ' user to change the grid.
            If mVis = 0 Then
                MessageBox.Show("At least one dimension must be visible.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The event is raised before Close, so handlers get the grid while the form is still
            ' open.
            RaiseEvent AddDimensions(Me._flxDimensionsManager, New EventArgs)

            Me.Close()
        Catch ex As Exception
            GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


#End Region
End Class
