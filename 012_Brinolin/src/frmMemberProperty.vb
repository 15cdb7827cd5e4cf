Option Explicit On 

Imports ADODB
Imports Brinolin.OLAP.Data
Imports Brinolin.GUI.OLAPControls

''' <summary>
''' Dialog that lists each level's member properties for the chosen dimension and writes the ticked
''' ones back into _od.PropertyList on OK.
''' </summary>
Public Class frmMemberProperty
    Private _od As OLAPData             'we will work with this data
    Private _levels As New ArrayList     'levels mainly

    ' ''' <summary>
    ' ''' the class constructor, _od will hold a reference to Od data class
    ' ''' </summary>
    ' ''' <param name="od"></param>
    ' ''' <remarks></remarks>
    Public Sub New(ByVal dimensionGroups As ArrayList, ByVal od As OLAPData)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _od = od
        ' This must be set before AddDimensions, which reads _dimensionGroups.
        _dimensionGroups = dimensionGroups
        AddDimensions()

        ' Raise an event to Get members.
        RaiseEvent DimensionChangedEvent(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' DimensionChangedEvent will be raised, if user changed the selected dimension, and occures AFTER the first tuple has been selected/changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event DimensionChangedEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Sets the Levels (list of levels) for a certain dimensiongroup
    ''' </summary>
    ''' <value></value>
    ''' <remarks>levels are retrieved from the MDXQuery, and used to fill the Levels tree control</remarks>
    Public WriteOnly Property Levels() As ArrayList
        Set(ByVal value As ArrayList)
            ' This must be set before FillLevels is called, because FillLevels builds the tree
            ' from _levels.
            _levels = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the list with levels, depending of the Dimension and Hierarchy given
    ''' </summary>
    ''' <param name="dg">Name of the Dimension and hierarchy</param>
    ''' <remarks>fills treevwLevels with the levels and their member properties</remarks>
    Public Sub FillLevels(ByVal dg As DimensionGroup)
        'we subclasse properties of the OLAPMetaData, so first we must specify the Connectionobj in OLAPMetaData
        'This is a shared object, so the reference can set once
        Dim gotError As Boolean = False
        Dim thi As Exception
        Try
            Dim Dimension, Hierarchy As String
            Dimension = dg.Dimension
            Hierarchy = dg.Hierarchy
            Dim levels As ArrayList
            levels = _levels
            ' ConnectionObj is shared, so it must be set before GetProperties is called below.
            OLAPMetaData.ConnectionObj = _od.Conn()

            Dim lvl As String
            Dim nroot As TreeNode, node As TreeNode
            Dim rs As Recordset
            'Levels

            treevwLevels.Nodes.Clear()
            For Each lvl In levels
                ' The "(All)" level gets no node.
                If lvl <> "(All)" Then
                    nroot = New TreeNode(lvl)
                    treevwLevels.Nodes.Add(nroot)
                    Try
                        ' A failure here only skips this level's properties; its root node stays,
                        ' without children, and the loop goes on to the next level.
                        rs = OLAPMetaData.GetProperties(_od.Database, _od.Cube, dg.Dimension, dg.Hierarchy, lvl)
                        Dim _p As Brinolin.OLAP.Data._Property
                        While Not rs.EOF()
                            Dim s As String = CType(rs.Fields("PROPERTY_NAME").Value, String)
                            node = New TreeNode(s)
                            nroot.Nodes.Add(node)

                            For Each _p In _od.PropertyList
                                ' Ticked only when both name and level match, so a same-named
                                ' property stored for another level leaves this node unticked.
                                If (_p._Property = s) And (_p.Level = lvl) Then
                                    ' This fires BeforeCheck with Checked still False, so the
                                    ' formula-usage test is skipped while filling.
                                    node.Checked = True
                                End If

                            Next

                            rs.MoveNext()
                        End While
                        rs.Close()
                    Catch ex As Exception
                        thi = ex
                        gotError = True
                    End Try
                End If
            Next

            If gotError Then
                ' When several levels fail, only the last error's message is shown.
                MessageBox.Show("Member properties could not be retrieved because of the following error:" & _
                vbCrLf & vbCrLf & _
                thi.GetBaseException.Message, "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch t As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(t)
        End Try
    End Sub

#Region " Dimension Support "
    Private _dimensionGroups As ArrayList

    ''' <summary>
    ''' The current DimensionGroup, that we call get members for
    ''' </summary>
    ''' <value></value>
    ''' <remarks>read only, set by the selection in cmbDimensions</remarks>
    Public ReadOnly Property DimensionGroup() As DimensionGroup
        Get
            Return cmbDimensions.SelectedItem
        End Get
    End Property

    ''' <summary>
    ''' Adds the dimensions to the cmbDimensions control based on the _dimensiongroups
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub AddDimensions()
        Try
            Dim _dimensionGroups As ArrayList = Me._dimensionGroups
            If Not _dimensionGroups Is Nothing Then
                Dim dg As DimensionGroup
                For Each dg In _dimensionGroups
                    ' The Measures dimension has no levels with member properties, so it is never
                    ' offered.
                    If Not dg.Dimension = "Measures" Then
                        cmbDimensions.Items.Add(dg)
                    End If
                Next dg

                'Select first item
                If cmbDimensions.Items.Count Then
                    ' Setting SelectedIndex fires cmbDimensions_SelectedIndexChanged, which raises
                    ' DimensionChangedEvent while the constructor is still running.
                    cmbDimensions.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises a DimensionChangedEvent, use set the Current Dimension and to retrieve the new level
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbDimensions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDimensions.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            RaiseEvent DimensionChangedEvent(Me, New System.EventArgs)

        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Checks/Unchecks all subitems if a node is checked/unchecked, so (almost) every item works like in "MS Office".
    ''' AutoCheck off required
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub treevwLevels_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treevwLevels.AfterCheck
        Try
            Cursor = Cursors.WaitCursor
            Dim node As TreeNode
            For Each node In e.Node.Nodes
                ' Each child raises its own BeforeCheck, so a property used by a formula stays
                ' ticked even when its level is unticked.
                node.Checked = e.Node.Checked
            Next
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds all "checked" properties to the MDXQuery object
    ''' </summary>
    ''' <remarks>In case of an already existing property in the query, it will simply replace it</remarks>
    Private Sub AddProperties()
        Try
            Dim dg As Brinolin.GUI.OLAPControls.DimensionGroup
            ' If the combo is empty, dg is Nothing and the exception surfaces through cmdOK_Click.
            dg = cmbDimensions.SelectedItem
            Dim dimension As String
            Dim hierarchy As String
            dimension = dg.Dimension
            hierarchy = dg.Hierarchy

            Dim p As Brinolin.OLAP.Data._Property
            Dim newp As Brinolin.OLAP.Data._Property
            Dim node As TreeNode, nChild As TreeNode
            'Removing Measures from sorting and filtering tuple 
            For Each p In _od.PropertyList
                ' This must run before PropertyList.Clear. Every previously listed property resets
                ' sorting and filtering, even if it is still ticked.
                If _od.SortTuple.IndexOf("[Measures].[" & p._Property & "]") >= 0 Then
                    _od.SetSortDirection(OLAPData.SortDirection.NONE)
                    _od.SortTuple = String.Empty
                End If
                If _od.FilterTuple.IndexOf("[Measures].[" & p._Property & "]") >= 0 Then
                    _od.FilterType = OLAPData.FilterMode.None
                    _od.FilterTuple = String.Empty
                End If
            Next p

            'Remove all properties
            _od.PropertyList.Clear()

            For Each node In treevwLevels.Nodes
                For Each nChild In node.Nodes
                    If nChild.Checked Then
                        ' The check goes by name alone, so a name ticked on two levels is added
                        ' only for the first level in tree order.
                        If Not _od.PropertyList.ExistsByPropertyName(nChild.Text) Then
                            ' Every level in the tree belongs to the selected dimension, so its
                            ' dimension and hierarchy apply to all new properties.
                            newp = New Brinolin.OLAP.Data._Property(dimension, hierarchy, node.Text, nChild.Text)
                            _od.PropertyList.Add(newp)
                        End If
                    Else
                        ' This runs for every unticked property, including ones that were never in
                        ' the list.
                        _od.RemoveEliminatedMembers("Measures", "", "[Measures].[" & nChild.Text & "]")
                        _od.RemoveEliminatedMembers("Measures", "Measures", "[Measures].[" & nChild.Text & "]")
                    End If
                Next nChild
            Next node

            ' The flag is set on every OK, even when nothing was changed.
            _od.DirtyFlag = True
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            AddProperties()
            ' If AddProperties throws, the dialog stays open with the user's ticks intact.
            Me.Close()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Prevents a property to be deactivated, if it is used in measures (like formulas)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub treevwLevels_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treevwLevels.BeforeCheck
        ' Check only checked child nodes (to avoid confusion with selecting an entire level).
        Dim bFoundProperty As Boolean = False
        Try
            ' Only unticking a property node is guarded; ticking, and unticking a level node, are
            ' never blocked.
            If e.Node.Checked And Not (e.Node.Parent Is Nothing) Then
                Dim nCountUsage As Integer
                For Each formulaobj As Brinolin.OLAP.Data.Formula In _od.FormulaList
                    For Each fVar As Brinolin.OLAP.Data.FormulaVariable In formulaobj.FormulaVariables
                        If fVar.UniqueName = "[Measures].[" & e.Node.Text & "]" Then
                            bFoundProperty = True
                            nCountUsage += 1
                            ' Each formula is counted once, however often it uses the property.
                            ' For example, two formulas that each use it twice give nCountUsage =
                            ' 2.
                            Exit For
                        End If
                    Next
                Next

                If bFoundProperty Then
                    MessageBox.Show("You cannot remove this property from the report now, because it is used in " & nCountUsage.ToString() & IIf(nCountUsage = 1, " function.", " functions.") & _
                    vbCrLf & vbCrLf & _
                    "Please, remove " & IIf(nCountUsage = 1, "this function", "these functions") & " first before deactivating this property.", _
                    "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Cancelling keeps the node ticked, and AfterCheck is not raised.
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Raised again here because handlers attached after construction cannot receive the event
    ''' raised in New.
    ''' </summary>
    Private Sub frmMemberProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Raise an event to Get members.
            RaiseEvent DimensionChangedEvent(Me, New System.EventArgs)
        Catch ex As Exception
        End Try
    End Sub


End Class
