' Provides a dialog for creating or editing a named member selection on one dimension and for
' managing the server-side named sets listed in a grid. The constructor stores the member
' container and the set to edit, builds the MDX editor and grid through Initialize, then fills the
' grid from the passed list. On OK, IsValid checks the name and expression against the container's
' named-set list. Only if that passes does AddNamedSelection create or update the client set,
' apply the grid rows to the list and refresh the container. The create-set button writes a braced
' list of member unique names into the editor.
Namespace GUI.OLAPControls
Partial Public Class frmCreateMemberSet

    Public Sub New(ByVal DimensionMemberContainer As DimensionMemberContainer, ByVal editNamedSet As NamedSet, ByVal namedSets As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _explorer = DimensionMemberContainer
        _editNamedSet = editNamedSet
        _sDimension = DimensionMemberContainer.Dimension

        'Add any initialization after the InitializeComponent() call
        Initialize()

        ' Only client-side sets are edited in place. For a server-side set the second tab is
        ' selected and _editNamedSet is cleared, so the dialog then validates and saves as if
        ' creating a new set, and the NamedSet property returns Nothing.
        If Not _editNamedSet Is Nothing Then
            If _editNamedSet.Location = NamedSet.NamedSetLocation.Client Then
                _oldNamedSetName = _editNamedSet.Name
            Else
                tabNamedSet.SelectedIndex = 1
                _editNamedSet = Nothing
            End If
        End If

        If Not namedSets Is Nothing Then
            Dim exists As Boolean
            Dim namedSet As NamedSet

            ' The name, MDX and a flag become one grid row. The flag is whether a server-located
            ' set of that name is already in the container's list. AddNamedSelection later reads
            ' column 0 as a Boolean, column 1 as the name and column 2 as the MDX.
            For Each namedSet In namedSets
                exists = _explorer.NamedSetList.ExistsNamedSet(namedSet.Name, NamedSet.NamedSetLocation.Server)
                _grdNamedSet.AddNamedSet(namedSet.Name, namedSet.MDX, exists)
            Next
        End If

    End Sub

#Region " Procedure Initialize "

    Friend WithEvents MdxEditor As MDXEditor

    ''' <summary>
    ''' Must run after _editNamedSet is assigned because it pre-fills the name and expression from
    ''' it. It also creates the grid that the constructor fills afterwards.
    ''' </summary>
    Private Sub Initialize()
        Try
            Me.MdxEditor = New Brinolin.GUI.OLAPControls.MDXEditor
            Me.pnlExpression.Controls.Add(Me.MdxEditor)
            Me.MdxEditor.Dock = DockStyle.Fill

            If Not _editNamedSet Is Nothing Then
                If _editNamedSet.Location = NamedSet.NamedSetLocation.Client Then
                    Me.txtNamedSet.Text = _editNamedSet.Name
                    Me.MdxEditor.MDX = _editNamedSet.MDX
                End If
                Me.DescriptionPanel1.Description = "Edit Named Selection"
            End If

            _grdNamedSet = New NamedSetGrid
            _grdNamedSet.Dock = DockStyle.Fill
            Me.Panel1.Controls.Add(_grdNamedSet)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Procedure IsValid "

    ''' <summary>
    ''' Each check runs only while Result is still True, so message holds the first failure in this
    ''' order. Example: name "Top" with an empty expression yields "You must enter an expression."
    ''' If both name and expression are empty, every check is skipped and True is returned, so OK
    ''' still applies the grid rows.
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Dim Result As Boolean = True
        Try
            'Check if there is at least one named selection
            If Not Me.txtNamedSet.Text.Length = 0 Or Not Me.MdxEditor.MDX.Length = 0 Then
                'check if the textbox is filled with a name for this named selection
                If Me.txtNamedSet.Text.Length = 0 And Result = True Then
                    Result = False
                    message = "You must enter a name for the selection."
                End If

                'check if the expression editor contains an expression
                If Me.MdxEditor.MDX.Length = 0 And Result = True Then
                    Result = False
                    message = "You must enter an expression."
                End If

                'Check if there are invalid characters
                If Not NamedSetList.IsNamedSetNameValid(Me.txtNamedSet.Text) And Result = True Then
                    Result = False
                    message = "A named selection name can only contain letters, digits and whitespace."
                End If

                'Check for existing named selections
                If _editNamedSet Is Nothing Then
                    If Result = True Then
                        If _explorer.NamedSetList.ExistsNamedSet(Me.txtNamedSet.Text) Then
                            Result = False
                            message = "A named selection already exists by that name."
                        End If
                    End If
                Else
                    If Result = True Then
                        Dim namedSet As NamedSet = _explorer.NamedSetList.GetNamedSet(Me.txtNamedSet.Text, _editNamedSet)
                        If Not namedSet Is Nothing Then
                            Result = False
                            message = "A named selection already exists by that name."
                        End If
                    End If
                End If

                ' The duplicate-expression lookup also takes the edited set's name when editing,
                ' and only the MDX when creating.
                If Not _editNamedSet Is Nothing Then
                    If _explorer.NamedSetList.ExistsNamedSetByMDX(_editNamedSet.Name, Me.MdxEditor.MDX) And Result = True Then
                        Result = False
                        message = "A named selection with this expression already exists."
                    End If
                Else
                    If _explorer.NamedSetList.ExistsNamedSetByMDX(Me.MdxEditor.MDX) And Result = True Then
                        Result = False
                        message = "A named selection with this expression already exists."
                    End If
                End If
            End If
            Return Result
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

#Region " NamedSet "

    Private _explorer As DimensionMemberContainer
    Private _editNamedSet As NamedSet
    Private _sDimension As String
    Private _oldNamedSetName As String

    ''' <summary>
    ''' Holds the edited client set, or Nothing when creating or when a server set was passed in.
    ''' </summary>
    Public ReadOnly Property NamedSet() As NamedSet
        Get
            Return _editNamedSet
        End Get
    End Property

    ''' <summary>
    ''' Set only for client sets, before AddNamedSelection overwrites Name, so it keeps the name the
    ''' set had before the edit.
    ''' </summary>
    Public ReadOnly Property OldNamedSetName() As String
        Get
            Return _oldNamedSetName
        End Get
    End Property

    Public ReadOnly Property Dimension() As String
        Get
            Return _sDimension
        End Get
    End Property

#End Region

#Region " Event handlers "

    Private _grdNamedSet As NamedSetGrid


    ''' <summary>
    ''' Raised only when an existing client set is updated in place. It is not raised for new sets
    ''' or for grid changes.
    ''' </summary>
    Public Event NamedSetChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Cancel Button "

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#End Region

#Region " OK Button "

    ''' <summary>
    ''' The dialog closes only after a successful save. Otherwise the first validation message is
    ''' shown and the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim message As String
        If Me.IsValid(message) = True Then
            AddNamedSelection()
            Me.Close()
        Else
            MessageBox.Show(message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#End Region

#Region " Procedure GetNamedSetLocation "

    ''' <summary>
    ''' Tab 0 maps to Client and tab 1 to Server, so the tab that is active when saving decides
    ''' where a new set lives.
    ''' </summary>
    Private Function GetNamedSetLocation() As OLAP.Data.NamedSet.NamedSetLocation
        Try
            If Me.tabNamedSet.SelectedIndex = 0 Then
                Return OLAP.Data.NamedSet.NamedSetLocation.Client
            ElseIf Me.tabNamedSet.SelectedIndex = 1 Then
                Return OLAP.Data.NamedSet.NamedSetLocation.Server
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

#Region " Function GetMDXFromOLAPData "

    ''' <summary>
    ''' When the container is not dirty, the query is executed and the first member of each position
    ''' on axis 0 is used. Otherwise the container's selected members are used. Each name is
    ''' followed by a comma, and the last comma is then replaced by a closing brace. Example:
    ''' members A and B give "{A,B}"; no members give an empty string.
    ''' </summary>
    Private Function GetMDXFromOLAPData(ByVal od As OLAP.Data.OLAPData) As Object
        Dim sb As New System.Text.StringBuilder
        Try
            Dim mmbr As ADOMD.Member

            If Not _explorer.IsDirty Then
                Dim cs As ADOMD.Cellset = Brinolin.OLAP.Data.MDXBuilder.GETOLAPData(od, True)

                If cs.Axes(0).Positions.Count <> 0 Then
                    sb.Append("{")
                End If

                Dim pos As ADOMD.Position

                For Each pos In cs.Axes(0).Positions
                    mmbr = pos.Members(0)
                    sb.Append(mmbr.UniqueName)
                    sb.Append(",")
                Next
            Else
                If _explorer.GetSelectedMembers().Count <> 0 Then
                    sb.Append("{")
                End If
                Dim mdxSet As OLAP.Data.MDXSet
                For Each mdxSet In _explorer.GetSelectedMembers()
                    sb.Append(mdxSet.uniqueName)
                    sb.Append(",")
                Next
            End If


            ' A non-empty builder always holds "{" plus at least one name with a trailing comma,
            ' so removing the last character drops exactly that comma.
            If sb.Length <> 0 Then
                sb = sb.Remove(sb.Length - 1, 1)
                sb.Append("}")
            End If

            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

#End Region

#Region " Procedure AddNamedSelection "

    ''' <summary>
    ''' Runs only after IsValid has passed. Both the name and the expression must be non-empty for
    ''' the client set to be created or updated.
    ''' </summary>
    Private Sub AddNamedSelection()
        Try
            'Sla de wijzigingen op
            '
            If Not Me.txtNamedSet.Text.Length = 0 And Not Me.MdxEditor.MDX.Length = 0 Then
                Dim newNamedSet As NamedSet

                ' A new set takes its location from the active tab. An existing set is changed in
                ' place, and its Cellset is cleared so results computed for the old expression are
                ' not kept.
                If _editNamedSet Is Nothing Then
                    newNamedSet = New NamedSet(Me.txtNamedSet.Text, Me.GetNamedSetLocation, Me.MdxEditor.MDX)
                Else
                    _editNamedSet.Name = Me.txtNamedSet.Text
                    _editNamedSet.MDX = Me.MdxEditor.MDX
                    _editNamedSet.Cellset = Nothing
                    RaiseEvent NamedSetChanged(Me, New System.EventArgs)
                End If

                ' Only a newly built set is added to the list; an edited set is already in it.
                If _editNamedSet Is Nothing Then
                    _explorer.NamedSetList.Add(newNamedSet)
                End If
            End If


            'Toevoegen van de cases uit de grid
            '
            Dim r As Integer
            Dim mdx As String
            Dim NamedSet As NamedSet
            Dim NamedSetName As String

            ' Rows start at 1, so row 0 is skipped. A checked row adds a Server set unless any set
            ' with that name already exists. An unchecked row deletes the set of that name, so
            ' unticking a row removes it from the list.
            For r = 1 To _grdNamedSet.Rows.Count - 1
                NamedSetName = CType(_grdNamedSet.GetData(r, 1), String)
                mdx = CType(_grdNamedSet.GetData(r, 2), String)

                If CType(_grdNamedSet.GetData(r, 0), Boolean) Then
                    If Not _explorer.NamedSetList.ExistsNamedSet(NamedSetName) Then
                        NamedSet = New NamedSet(NamedSetName, NamedSet.NamedSetLocation.Server, mdx)
                        _explorer.NamedSetList.Add(NamedSet)
                    End If
                Else
                    _explorer.NamedSetList.DeleteNamedSet(NamedSetName)
                End If
            Next

            ' Runs once after all changes, whether or not a client set was saved, so the container
            ' shows the updated list.
            _explorer.SetRows()
            _explorer.Refresh()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " CreateExpression "

    ''' <summary>
    ''' Works on a copy of the report's data, keeping only the container's dimension and hierarchy
    ''' and clearing formulas and member names before the query is built. If that dimension is not
    ''' in the query, the container's selected members are joined directly. On success the
    ''' expression is written to the editor and the client tab is selected.
    ''' </summary>
    Private Sub cmdCreateExpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateSet.Click
        Dim sb As String = String.Empty

        Dim od As OLAP.Data.OLAPData = _explorer._container.OLAPData.GetOLAPDataCopy()
        If od.DimensionList.ExistsDimension(_explorer.Dimension, _explorer.Hierarchy) Then
            od.KeepDimension(_explorer.Dimension, _explorer.Hierarchy)
            od.FormulaList.Clear()
            od.MemberNameList.Clear()

            ' A failure while building or running the query shows a message and leaves the editor
            ' unchanged.
            Try
                sb = CType(Me.GetMDXFromOLAPData(od), String)
            Catch ex As Exception
                MessageBox.Show("An expression cannot be created now because there is probably an error in the query of the report.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Me.MdxEditor.MDX = sb
            Me.tabNamedSet.SelectedIndex = 0
        Else
            If _explorer.GetSelectedMembers().Count <> 0 Then
                sb = "{"
                Dim mdxSet As OLAP.Data.MDXSet
                For Each mdxSet In _explorer.GetSelectedMembers()
                    sb &= mdxSet.uniqueName & ","
                Next
                ' The loop leaves a trailing comma after the last name, which is removed before
                ' the closing brace is added.
                sb = sb.Remove(sb.Length - 1, 1)
                sb &= "}"
                Me.MdxEditor.MDX = sb
                Me.tabNamedSet.SelectedIndex = 0
            Else
                MessageBox.Show("No members are selected in the dimension '" & _explorer.Dimension & "'.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
