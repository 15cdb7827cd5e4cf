' Takes a search request from a text box, a search-type combo box and a clear-results check box,
' and passes it to listeners through SearchEvent. Clicking the search picture and pressing Enter
' in the text box both go through picSearch_Click. Toggling the check box raises
' ClearResultChanged. SearchEventArgs carries the text, the selected type and the check box state
' to the handlers.
Imports Brinolin.GUI.Controls
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
Partial Public Class SearchPanel
    Inherits System.Windows.Forms.UserControl

#Region " Overrides "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region " Events "
    Event ClearResultChanged(ByVal sender As Object, ByVal e As EventArgs)
    Event SearchEvent(ByVal sender As Object, ByVal e As SearchEventArgs)
#End Region

#Region " Private Methods"
    Private Sub Init()
        Try


        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub picSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSearch.Click
        Try
            MDXBuilder.ClearDisallowedCharacters(txtSearchText.Text)

            ' Length is used as a Boolean, so any non-empty text raises the event and empty text
            ' does nothing.
            If txtSearchText.Text.Length Then
                ' Handlers run synchronously under the wait cursor; Finally restores the default
                ' cursor even when a handler throws, and the error goes to
                ' ClientHelper.HandleException.
                Cursor = Cursors.WaitCursor
                RaiseEvent SearchEvent(Me, New SearchEventArgs(txtSearchText.Text, _
                                CStr(cmbSearchAlt.SelectedItem), chkClearResult.Checked))
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SearchPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting the first entry on load means the first search carries a search type instead
        ' of Nothing.
        cmbSearchAlt.SelectedIndex = 0
        Init()
    End Sub

    Private Sub txtSearchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchText.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' The click handler ignores its sender and arguments, so passing Nothing is enough
                ' to reuse it.
                picSearch_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub chkClearResult_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkClearResult.CheckedChanged
        RaiseEvent ClearResultChanged(Me, New EventArgs)
    End Sub
#End Region

End Class

Public Class SearchEventArgs
    Inherits EventArgs

    Private _sSearchText, _sSearchType As String
    Private _bClearSearch As Boolean

    Sub New(ByVal searchText As String, ByVal searchType As String, ByVal clearSearch As Boolean)
        _sSearchText = searchText
        _bClearSearch = clearSearch
        _sSearchType = searchType
    End Sub

    ReadOnly Property SearchText() As String
        Get
            Return _sSearchText
        End Get
    End Property

    ReadOnly Property SearchType() As String
        Get
            Return _sSearchType
        End Get
    End Property

    ''' <summary>
    ''' Returns the Boolean as text, "True" or "False", so handlers must compare strings or convert
    ''' it back.
    ''' </summary>
    ReadOnly Property ClearSearch() As String
        Get
            Return CStr(_bClearSearch)
        End Get
    End Property

End Class
End Namespace
