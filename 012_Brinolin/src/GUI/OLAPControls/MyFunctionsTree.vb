' Shows user-defined functions as a collapsible tree in a C1FlexGrid and lets the user add, edit,
' move, delete and import them through the UDF object held in _UDF. Init rebuilds every row from
' _UDF: row 0 is the root at node level 0, categories sit at level 1 and functions at level 2.
' Most actions read the node level of the selected row to decide whether to act on that row or to
' ask the user to pick from a list. The add, edit, delete and import paths call Init after
' changing _UDF so the grid matches the data again, and _UDF's DocumentChanged event writes the
' changed XmlDocument to isolated storage. The category "Predefined functions" and the functions
' Add, Subtract, Multiply and Divide are kept out of the pick lists and are refused for deletion
' and editing.
Option Explicit On 

Imports Brinolin.GUI.Controls
Imports C1.Win
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace GUI.OLAPControls

#Region "UDF Tree"
''' <summary>
''' This control manages the user defined functions/calculations that are specified
''' in the UDF-file
''' </summary>
Partial Public Class MyFunctionsTree
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

#Region "Events"
    ''' <summary>
    ''' Raised on a single left click on a function row (level 2), carrying that function's Name
    ''' attribute; category and root rows never raise it.
    ''' </summary>
    Public Event DragStart(ByVal sender As Object, ByVal e As DragStartEventArgs)
    ''' <summary>
    ''' Raised on every mouse-up over the grid, whether or not a DragStart came before it.
    ''' </summary>
    Public Event DragEnd(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Declared WithEvents so that _UDF_DocumentChanged is attached. It is created in the
    ''' constructor before Init, which reads from it.
    ''' </summary>
    Friend WithEvents _UDF As UDF

    ''' <summary>
    ''' Taken from imgList index 0 and drawn for level 0 and 1 rows; its width is also the text
    ''' offset for every row, including function rows.
    ''' </summary>
    Private _imgFolder As Image
    ''' <summary>
    ''' Taken from imgList index 1 and drawn for rows deeper than level 1.
    ''' </summary>
    Private _imgFunction As Image
    ''' <summary>
    ''' Exact category name that is hidden from pick lists and from GetCategories, and refused by
    ''' IsDeleteCategoryAllowed.
    ''' </summary>
    Private Const PREDEFINED As String = "Predefined functions"

#End Region

#Region "Public constructor"
    ''' <summary>
    ''' The public constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitializeComponent()
        Try

            With Me

                ' With no rows and no fixed header row, row indexes line up with tree nodes; Init
                ' then creates the root as row 0.
                .Rows.Count = 0
                .Cols.Count = 1
                .Rows.Fixed = 0
                .Cols.Fixed = 0
                .ExtendLastCol = True
                .AllowEditing = False
                .AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                .Dock = DockStyle.Fill
                .AllowDragging = C1FlexGrid.AllowDraggingEnum.None
                ' Owner drawing hands every cell to FunctionsTree_OwnerDrawCell, which paints the
                ' background, expander box, icon and text.
                .DrawMode = C1FlexGrid.DrawModeEnum.OwnerDraw
                ' Makes column 0 the tree column, so the node levels set in Init control the
                ' outline and expand/collapse.
                Tree.Column = 0
                .FocusRect = C1FlexGrid.FocusRectEnum.None
                .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

                _imgFolder = imgList.Images(0)
                _imgFunction = imgList.Images(1)

                ' Must exist before Init runs, because Init reads categories and functions from
                ' it.
                _UDF = New UDF

                Call Init()

            End With

        Catch ex As Exception
            ' Rethrows with the same message and keeps the original exception as the inner
            ' exception.
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns False only for the four built-in formula names. EditFunction and EditFunctionByName
    ''' also use it to refuse editing, not only deletion.
    ''' </summary>
    Private Function IsDeleteFunctionAllowed(ByVal formula As String) As Boolean
        Dim returnValue As Boolean

        Try

            Select Case formula
                Case "Add", "Subtract", "Multiply", "Divide"
                    returnValue = False
                Case Else
                    returnValue = True
            End Select

            Return returnValue
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only for the predefined category name. EditCategory also uses it to refuse
    ''' renaming, on the old name or the new one depending on the path.
    ''' </summary>
    Private Function IsDeleteCategoryAllowed(ByVal category As String) As Boolean
        Dim returnValue As Boolean

        Try

            Select Case category
                Case PREDEFINED
                    returnValue = False
                Case Else
                    returnValue = True
            End Select

            Return returnValue
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes the four built-in names from the given list in place. ArrayList.Remove ignores names
    ''' that are absent and removes only the first match, so a list without them comes back
    ''' unchanged.
    ''' </summary>
    Private Sub RemovePredefinedFunctions(ByRef functions As ArrayList)
        Try

            functions.Remove("Add")
            functions.Remove("Subtract")
            functions.Remove("Divide")
            functions.Remove("Multiply")

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Remove functions"
    ''' <summary>
    ''' Removes the function that is selected in the FunctionTree
    ''' </summary>
    <CustomMenuItem("Delete Function", 2, True)> _
    Public Sub DeleteFunction()

        ' Two paths: if a function row is selected, it is deleted after a Yes/No prompt. Otherwise
        ' the user picks from all non-built-in functions, with a message and no dialog when none
        ' remain.
        Try

            Dim functions As ArrayList
            Dim functionToDelete As String

            ' Level 2 means the selected row is a function, so its cell text is the function name
            ' passed to DeleteUDF.
            If Me.Rows(Me.RowSel).Node.Level = 2 Then
                functionToDelete = CType(Me.GetData(Me.RowSel, 0), String)

                If IsDeleteFunctionAllowed(functionToDelete) = False Then
                    MessageBox.Show("This function cannot be deleted.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If MessageBox.Show("Do you really want to delete this function?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    _UDF.DeleteUDF(functionToDelete)
                    ' Rebuilding drops the deleted row; the whole grid is recreated, not just one
                    ' row.
                    Init()
                End If
            Else
                functions = Me.GetFunctions
                ' Built-ins are taken out before counting, so a store that holds only the four
                ' built-ins counts as having nothing to delete.
                RemovePredefinedFunctions(functions)

                If functions.Count = 0 Then
                    MessageBox.Show("There are no functions to delete.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' A Nothing result is treated as no choice and ends the method without deleting
                ' anything.
                functionToDelete = CType(ControlHelper.GetItem("Claudia 2005", "Delete Function", "Function:", functions), String)

                If Not functionToDelete Is Nothing Then

                    ' Repeats the built-in check on the chosen name before deleting.
                    If IsDeleteFunctionAllowed(functionToDelete) = False Then
                        MessageBox.Show("This function cannot be removed", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' In this list path, choosing the function in the dialog is the only
                    ' confirmation; there is no Yes/No prompt.
                    _UDF.DeleteUDF(functionToDelete)

                    Init()

                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Get functions and categories"
    ''' <summary>
    ''' Returns all available categories
    ''' </summary>
    Public Function GetCategories() As ArrayList

        ' Filters the predefined category out of what _UDF returns. Init reads _UDF directly, so
        ' the tree still shows that category while every list built from this method hides it.
        Try

            Dim list As ArrayList

            list = _UDF.GetCategories()

            list.Remove(PREDEFINED)

            Return list

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns all available functions
    ''' </summary>
    Public Function GetFunctions() As ArrayList

        Try

            ' Includes the built-in functions; callers that offer choices pass the result through
            ' RemovePredefinedFunctions.
            Return _UDF.GetFunctions()

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns all function names contained in the given category
    ''' </summary>
    ''' <param name="category">String containing the function category name</param>
    Public Function GetFunctions(ByVal category As String) As ArrayList
        Try
            ' Passes the category straight to _UDF without filtering built-ins.
            Return _UDF.GetFunctions(category)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The parameter is untyped and is cast to String for the lookup. An unknown name gives False.
    ''' A found node must carry an Advanced attribute that Boolean.Parse accepts, such as "True" or
    ''' "false"; otherwise the error is rethrown as ApplicationException.
    ''' </summary>
    Public ReadOnly Property IsAdvanced(ByVal formulaName) As Boolean
        Get
            Dim returnValue As Boolean = False
            Dim attr As XmlAttribute

            Try

                Dim node As XmlNode = _UDF.ExistsUDF(CType(formulaName, String))

                If Not node Is Nothing Then
                    attr = node.Attributes.GetNamedItem("Advanced")
                    returnValue = Boolean.Parse(attr.InnerText)
                End If

                Return returnValue

            Catch ex As Exception
                Throw New ApplicationException(ex.Message, ex)
            End Try
        End Get
    End Property

#End Region

#Region "Get functions formula"
    ''' <summary>
    ''' Returns the Formula attribute text of the named function node. If the name is not found, or
    ''' the attribute is missing, the resulting error comes back wrapped in an ApplicationException.
    ''' </summary>
    Public Function GetFormula(ByVal formulaName) As String

        Dim attr As XmlAttribute

        Try

            Dim node As XmlNode = _UDF.ExistsUDF(CType(formulaName, String))
            attr = node.Attributes.GetNamedItem("Formula")
            Dim formula As String = attr.InnerText
            Return formula

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Function
#End Region

#Region "Remove categories"
    ''' <summary>
    ''' Removes a function category if selected in the FunctionTree
    ''' </summary>
    <CustomMenuItem("Delete Category", 5, True)> _
    Public Sub DeleteCategory()

        ' Three paths: a selected category row is used directly, while any other selected row, the
        ' root or no selection leads to a pick list. In every path the predefined category is
        ' refused, and a category that still holds functions gets a warning before deletion.
        Try

            Dim RowToEdit As Integer = Me.RowSel
            Dim result As DialogResult
            Dim count As Integer
            Dim categories As ArrayList
            Dim categoryToDelete As String

            ' Row 0 is the "My Functions" root, so RowSel of 1 or more means a category or
            ' function row is selected.
            If RowToEdit >= 1 Then

                If Me.Rows(RowToEdit).Node.Level = 1 Then
                    categoryToDelete = CType(Me.GetData(RowToEdit, 0), String)

                    If IsDeleteCategoryAllowed(categoryToDelete) = False Then
                        MessageBox.Show("This function category cannot be deleted.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' UDFCount gives the number of functions in the category and decides which
                    ' prompt is shown; for example, 3 leads to the warning and 0 to the plain
                    ' confirmation.
                    count = _UDF.UDFCount(categoryToDelete)

                    If count > 0 Then
                        ' Button2 is the default, so pressing Enter answers No and keeps the
                        ' category with its functions.
                        result = MessageBox.Show("There are functions in this function category." & vbCrLf & vbCrLf & "Do you want to delete this category anyway?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                        If result = DialogResult.Yes Then
                            _UDF.DeleteCategory(categoryToDelete)
                            Init()
                        End If
                    Else
                        If MessageBox.Show("Do you really want to delete this function category?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            _UDF.DeleteCategory(categoryToDelete)
                            Init()
                        End If
                    End If

                Else
                    ' A function row is selected here, so the category comes from the pick list,
                    ' not from the grid.
                    categories = Me.GetCategories
                    categories.Remove(PREDEFINED)

                    If categories.Count = 0 Then
                        MessageBox.Show("There are no function categories to delete.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    categoryToDelete = CType(ControlHelper.GetItem("Claudia 2005", "Delete Function Category", "Function Category:", categories), String)

                    If Not categoryToDelete Is Nothing Then
                        If IsDeleteCategoryAllowed(categoryToDelete) = False Then
                            MessageBox.Show("This function category cannot be deleted.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        count = _UDF.UDFCount(categoryToDelete)

                        If count > 0 Then
                            result = MessageBox.Show("There are functions in this function category." & vbCrLf & vbCrLf & "Do you want to delete this category anyway?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                            If result = DialogResult.Yes Then
                                _UDF.DeleteCategory(categoryToDelete)
                                Init()
                            End If
                        Else
                            ' An empty category chosen from the list is deleted at once; only the
                            ' selected-row path asks again for empty categories.
                            _UDF.DeleteCategory(categoryToDelete)
                            Init()
                        End If
                    End If
                End If

            Else

                ' Nothing or only the root is selected, so the category is chosen from the pick
                ' list.
                categories = Me.GetCategories()
                categories.Remove(PREDEFINED)

                If categories.Count = 0 Then
                    MessageBox.Show("There are no function categories to delete.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                categoryToDelete = CType(ControlHelper.GetItem("Claudia 2005", "Delete Function Category", "Function Category:", categories), String)

                If Not categoryToDelete Is Nothing Then

                    If IsDeleteCategoryAllowed(categoryToDelete) = False Then
                        MessageBox.Show("This category cannot be deleted.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    count = _UDF.UDFCount(categoryToDelete)

                    If count > 0 Then
                        result = MessageBox.Show("There are functions in this function category." & vbCrLf & vbCrLf & "Do you want to delete this function category anyway?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)

                        If result = DialogResult.Yes Then
                            _UDF.DeleteCategory(categoryToDelete)
                            Init()
                        End If
                    Else
                        _UDF.DeleteCategory(categoryToDelete)
                        Init()
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region " Move function"
    ''' <summary>
    ''' Moves one function from one category to another one
    ''' </summary>
    Public Sub MoveFunction(ByVal formula As String, ByVal categoryTo As String)

        Try
            ' Only updates _UDF; the grid is not rebuilt here and shows the old placement until
            ' Init runs.
            _UDF.MoveFunction(formula, categoryTo)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Requires at least two user categories and at least one non-built-in function. For example, a
    ''' single category "Math" with five functions gets the category message, because there is
    ''' nowhere to move to.
    ''' </summary>
    <CustomMenuItem("Move Functions", 6, False)> _
    Public Sub MoveFunctions()

        Try

            Dim categories As ArrayList
            Dim functions As ArrayList
            Dim frmMove As frmMoveFunction

            categories = Me.GetCategories
            categories.Remove(PREDEFINED)

            functions = Me.GetFunctions
            RemovePredefinedFunctions(functions)

            ' Both counts are taken after the predefined entries are removed, so the predefined
            ' category never counts as a target.
            If categories.Count > 1 And functions.Count <> 0 Then

                frmMove = New frmMoveFunction(Me)
                frmMove.ShowDialog()

            Else

                If categories.Count <= 1 Then
                    MessageBox.Show("The number of function categories must be more than one.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If functions.Count = 0 Then
                    MessageBox.Show("There are no functions to move.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

#End Region


#Region "Edit Functions"
    ''' <summary>
    ''' Edits a function.
    ''' </summary>
    ''' <param name="name">The name of the function</param>
    Public Sub EditFunctionByName(ByVal name As String)

        ' Looks the function up by name and passes its formula, name, category and Advanced flag
        ' to the editor in EditFunction role. An unknown name leaves node as Nothing, and reading
        ' its attributes then fails into the Catch.
        Try

            Dim node As XmlNode
            Dim categories As ArrayList
            Dim frmEdit As frmFormulaEditor
            Dim formula As String
            Dim functionToEdit As String
            Dim category As String, advanced As Boolean

            node = _UDF.ExistsUDF(name)
            categories = Me.GetCategories()
            categories.Remove(PREDEFINED)

            formula = node.Attributes.GetNamedItem("Formula").InnerText
            functionToEdit = node.Attributes.GetNamedItem("Name").InnerText
            ' The category is the Name attribute of the function element's XML parent, so function
            ' elements must sit directly under their category element.
            category = node.ParentNode.Attributes.GetNamedItem("Name").InnerText
            advanced = Boolean.Parse(node.Attributes.GetNamedItem("Advanced").InnerText)

            If IsDeleteFunctionAllowed(functionToEdit) = False Then
                MessageBox.Show("This function cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The category list passed here has the predefined category removed, so the editor
            ' never offers it as a target.
            frmEdit = New frmFormulaEditor(frmFormulaEditor.FormRole.EditFunction, Me, categories, category, functionToEdit, formula, advanced)
            frmEdit.ShowDialog()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the xmlnode of the selected function
    ''' </summary>
    Public Function GetFunctionName() As XmlNode

        ' Returns the XML node, not a name, for a selected function row, and Nothing for root or
        ' category rows. If an error is handled in the Catch, the function also returns Nothing,
        ' which the MouseDown handler treats as not a function.
        Dim node As XmlNode

        Try

            Dim RowToEdit As Integer = Me.RowSel

            If Me.Rows(RowToEdit).Node.Level = 2 Then
                node = _UDF.ExistsUDF(CType(Me.GetData(RowToEdit, 0), String))
                Return node
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Edits the selected function
    ''' </summary>
    <CustomMenuItem("Edit Function", 1, False)> _
    Public Sub EditFunction()

        ' Three paths like DeleteCategory: a selected function row is edited directly, while a
        ' selected category row or no selection leads to a pick list of non-built-in functions.
        Try

            Dim category As String, advanced As Boolean

            Dim RowToEdit As Integer = Me.RowSel
            ' GetCategories already drops the predefined category, so it is never offered in the
            ' editor.
            Dim categories As ArrayList = Me.GetCategories()
            Dim formula As String, node As XmlNode
            Dim functionToEdit As String
            Dim frmEdit As frmFormulaEditor
            Dim functions As ArrayList

            If Me.RowSel >= 1 Then

                If Me.Rows(RowToEdit).Node.Level = 2 Then
                    node = _UDF.ExistsUDF(CType(Me.GetData(RowToEdit, 0), String))

                    formula = node.Attributes.GetNamedItem("Formula").InnerText
                    functionToEdit = node.Attributes.GetNamedItem("Name").InnerText
                    category = node.ParentNode.Attributes.GetNamedItem("Name").InnerText
                    advanced = Boolean.Parse(node.Attributes.GetNamedItem("Advanced").InnerText)

                    If IsDeleteFunctionAllowed(functionToEdit) = False Then
                        MessageBox.Show("This function cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    frmEdit = New frmFormulaEditor(frmFormulaEditor.FormRole.EditFunction, Me, categories, category, functionToEdit, formula, advanced)
                    frmEdit.ShowDialog()

                Else

                    functions = Me.GetFunctions
                    RemovePredefinedFunctions(functions)
                    ' Only this path sorts the choices; the no-selection path shows them in the
                    ' order _UDF returns.
                    functions.Sort()

                    If functions.Count = 0 Then
                        MessageBox.Show("There are no functions to edit.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    formula = CType(ControlHelper.GetItem("Claudia 2005", "Edit Function", "Function:", functions), String)

                    ' The pick dialog returned Nothing, so the user made no choice.
                    If formula Is Nothing Then Exit Sub

                    If formula.Length <> 0 Then
                        If IsDeleteFunctionAllowed(formula) = False Then
                            MessageBox.Show("This function cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        ' The chosen value is a function name, so its Formula attribute replaces
                        ' it before the editor opens.
                        node = _UDF.ExistsUDF(formula)
                        formula = node.Attributes.GetNamedItem("Formula").InnerText
                        functionToEdit = node.Attributes.GetNamedItem("Name").InnerText
                        category = node.ParentNode.Attributes.GetNamedItem("Name").InnerText
                        advanced = Boolean.Parse(node.Attributes.GetNamedItem("Advanced").InnerText)

                        frmEdit = New frmFormulaEditor(frmFormulaEditor.FormRole.EditFunction, Me, categories, category, functionToEdit, formula, advanced)
                        frmEdit.ShowDialog()
                    End If
                End If

            Else

                ' With no row or only the root selected, the user picks the function to edit.
                functions = Me.GetFunctions
                RemovePredefinedFunctions(functions)

                If functions.Count = 0 Then
                    MessageBox.Show("There are no functions to edit.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                formula = CType(ControlHelper.GetItem("Claudia 2005", "Edit Function", "Function:", functions), String)

                If Not formula Is Nothing AndAlso formula.Length <> 0 Then

                    If IsDeleteFunctionAllowed(functionToEdit) = False Then
                        MessageBox.Show("This function cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    node = _UDF.ExistsUDF(formula)
                    formula = node.Attributes.GetNamedItem("Formula").InnerText
                    functionToEdit = node.Attributes.GetNamedItem("Name").InnerText
                    category = node.ParentNode.Attributes.GetNamedItem("Name").InnerText
                    advanced = Boolean.Parse(node.Attributes.GetNamedItem("Advanced").InnerText)

                    frmEdit = New frmFormulaEditor(frmFormulaEditor.FormRole.EditFunction, Me, categories, category, functionToEdit, formula, advanced)
                    frmEdit.ShowDialog()

                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "New function"
    ''' <summary>
    ''' Opens the formula editor to add a new function.
    ''' If there does not exist any category an opportunity to create one will be
    ''' given. 
    ''' </summary>
    <CustomMenuItem("New Function", 0, False)> _
    Public Sub AddFunction()

        ' With no user category, the user is offered AddCategory instead. After a category is
        ' created, the editor is not opened; the user has to start New Function again.
        Try

            Dim categories As ArrayList

            categories = Me.GetCategories
            categories.Remove(PREDEFINED)

            If categories.Count = 0 Then
                Dim result As DialogResult
                result = MessageBox.Show("There does not exist any categories." & vbCrLf & vbCrLf & "Do you want to create a new function category?", "Claudia 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then AddCategory()
            Else
                ' NewFunction role with only the target categories; the editor also receives this
                ' control.
                Dim frmAdd As New frmFormulaEditor(frmFormulaEditor.FormRole.NewFunction, Me, categories)
                frmAdd.ShowDialog()
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a new function to a category which is specified in the method call
    ''' </summary>
    Public Function AddFunctionImpl(ByVal name As String, ByVal category As String, ByVal formula As String, ByVal advanced As Boolean)

        ' Adds the function through _UDF with an empty string as the fourth argument, then
        ' rebuilds the grid. It does not check for duplicate names itself; ImportFunctions checks
        ' with ExistsUDF before calling it.
        Try

            _UDF.AddUDF(category, name, formula, "", advanced)
            Init()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function
#End Region

#Region "Add category"
    ''' <summary>
    ''' Edits the selected function category
    ''' </summary>
    <CustomMenuItem("Edit Category", 4, False)> _
    Public Sub EditCategory()

        ' Renames a category through an input box prefilled with the current name. The
        ' selected-row path checks only the old name. The list paths check only the new name,
        ' which blocks renaming a category to the predefined name.
        Try

            Dim RowToEdit As Integer = Me.RowSel
            Dim categories As ArrayList
            Dim category As String, newCategory As String

            If Me.RowSel >= 1 Then

                If Me.Rows(RowToEdit).Node.Level = 1 Then
                    category = CType(Me.GetData(RowToEdit, 0), String)

                    If IsDeleteCategoryAllowed(category) = False Then
                        MessageBox.Show("This function category cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' An empty answer counts as no change, and EditCategoryImpl is not called.
                    newCategory = ControlHelper.GetInputboxValue("Claudia 2005", "Edit Function Category", "Function Category:", category)

                    If newCategory.Length <> 0 Then
                        EditCategoryImpl(category, newCategory)
                    End If
                Else
                    categories = Me.GetCategories
                    categories.Remove(PREDEFINED)

                    If categories.Count = 0 Then
                        MessageBox.Show("There are no function categories to edit.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    category = CType(ControlHelper.GetItem("Claudia 2005", "Edit Function Category", "Function Category:", categories), String)

                    If Not category Is Nothing Then

                        newCategory = ControlHelper.GetInputboxValue("Claudia 2005", "Edit Function Category", "Function Category:", category)

                        If newCategory.Length <> 0 Then

                            If IsDeleteCategoryAllowed(newCategory) = False Then
                                MessageBox.Show("This function category cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If

                            EditCategoryImpl(category, newCategory)

                        End If
                    End If
                End If

            Else
                categories = Me.GetCategories
                categories.Remove(PREDEFINED)

                If categories.Count = 0 Then
                    MessageBox.Show("There are no function categories to edit.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                category = CType(ControlHelper.GetItem("Claudia 2005", "Edit Function Category", "Function Category:", categories), String)

                If Not category Is Nothing Then

                    newCategory = ControlHelper.GetInputboxValue("Claudia 2005", "Edit Function Category", "Function Category:", category)

                    If newCategory.Length <> 0 Then

                        If IsDeleteCategoryAllowed(newCategory) = False Then
                            MessageBox.Show("This function category cannot be edited.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        EditCategoryImpl(category, newCategory)

                    End If

                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    Public Sub EditCategoryImpl(ByVal CurrentName As String, ByVal ChangeTo As String)

        Try
            ' _UDF performs the rename; Init then redraws the tree with the new name in sorted
            ' position.
            _UDF.EditCategory(CurrentName, ChangeTo)
            Init()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a new category and update's the UDF-file which is kept in isolated 
    ''' storage
    ''' </summary>
    <CustomMenuItem("New Category", 3, False)> _
    Public Sub AddCategory()

        ' Asks for a name and ignores an empty answer. A name that ExistsCategory already finds is
        ' refused with a message, so only new names reach AddCategoryImpl.
        Try

            Dim CategoryName As String

            CategoryName = ControlHelper.GetInputboxValue("Claudia 2005", "New Function Category", "Enter the name of the function category:")

            If CategoryName.Length <> 0 Then

                If _UDF.ExistsCategory(CategoryName) IsNot Nothing Then
                    MessageBox.Show("A function category with this name already exists.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                AddCategoryImpl(CategoryName)

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

    Public Function AddCategoryImpl(ByVal Category As String) As Integer

        Try

            ' No duplicate check here; callers other than AddCategory must check names themselves.
            _UDF.AddCategory(Category)
            Init()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)

        End Try

    End Function
#End Region

#Region "Init"
    ''' <summary>
    ''' Initializes the FunctionTree
    ''' </summary>
    Public Sub Init()

        ' Rebuilds all rows from _UDF, sorting categories and the functions inside each. For
        ' example, categories "Stats" with "Mean" and "Finance" with "NPV" produce rows: 0 "My
        ' Functions" (level 0), 1 "Finance" (1), 2 "NPV" (2), 3 "Stats" (1), 4 "Mean" (2).
        Try

            Dim categories As New ArrayList
            Dim functions As ArrayList
            Dim index As Integer
            Dim category As String, func As String

            ' Cuts the grid back to one row, which becomes the root; all older category and
            ' function rows are discarded.
            Me.Rows.Count = 1
            Me.Rows(0).IsNode = True
            Me.Rows(0).Node.Level = 0
            Me.SetData(0, 0, "My Functions")

            ' Taken straight from _UDF, so the predefined category and its built-in functions do
            ' appear in the tree.
            categories = _UDF.GetCategories
            categories.Sort()

            For Each category In categories
                Me.Rows.Add()
                ' Rows.Add appends at the end, so the new row's index is always the last one.
                index = Me.Rows.Count - 1
                Me.Rows(index).IsNode = True
                Me.Rows(index).Node.Level = 1
                Me.SetData(index, 0, category)

                ' Functions are added straight after their category row; this order is what lets
                ' the tree nest level 2 rows under the level 1 row above them.
                functions = _UDF.GetFunctions(category)
                functions.Sort()

                For Each func In functions
                    Me.Rows.Add()
                    index = Me.Rows.Count - 1
                    Me.Rows(index).IsNode = True
                    Me.Rows(index).Node.Level = 2
                    Me.SetData(index, 0, func)
                Next
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub
#End Region

#Region "Import functions"

    ''' <summary>
    ''' Lets the user select several XML files and imports each one in turn; every file shows its
    ''' own count message.
    ''' </summary>
    Public Sub ImportFunctions()

        Try

            Dim open As New OpenFileDialog
            Dim result As DialogResult
            Dim files() As String, file As String

            With open
                .AddExtension = True
                .Multiselect = True
                .Filter = "XML files (*.xml)|*.xml"
                .Title = "Select XML-file"
                result = .ShowDialog()
            End With

            If result = DialogResult.OK Then
                files = open.FileNames

                For Each file In files
                    ImportFunctions(file)
                Next
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Imports the functions from one file, skipping the predefined category, built-in formulas and
    ''' names that already exist. A file that does not exist is skipped, yet it still shows "No
    ''' functions were imported."
    ''' </summary>
    Public Sub ImportFunctions(ByVal file As String)

        Dim ImportCount As Integer = 0
        Dim attr As XmlAttribute
        Dim advanced As Boolean

        Try

            If System.IO.File.Exists(file) Then

                Dim udfFile As New XmlDocument()

                ' With no resolver, Load does not fetch external resources such as DTDs or
                ' entities referenced by the file.
                udfFile.XmlResolver = Nothing
                udfFile.Load(file)

                ' The file must have a root element named XML holding Category elements; otherwise
                ' the whole file is refused.
                If udfFile.SelectNodes("XML/Category").Count = 0 Then
                    Throw New ApplicationException("There does not exist any categories in this file.")
                Else
                    Dim CollNode As XmlNode
                    Dim udfNode As XmlNode
                    Dim CategoryName As String, Formula As String, Name As String
                    For Each CollNode In udfFile.SelectNodes("XML/Category")
                        attr = CollNode.Attributes.GetNamedItem("Name")

                        ' A Category element without a Name attribute is passed over silently,
                        ' along with its functions.
                        If Not IsNothing(attr) Then
                            CategoryName = attr.InnerText

                            ' The predefined category is skipped entirely, whatever functions it
                            ' lists.
                            If CategoryName.Equals(PREDEFINED) = False Then
                                For Each udfNode In CollNode.SelectNodes("./UDF")
                                    attr = udfNode.Attributes.GetNamedItem("Formula")
                                    ' A function without a Formula aborts the rest of the file.
                                    ' Functions added earlier from the same file stay in _UDF.
                                    If IsNothing(attr) Then
                                        Throw New ApplicationException("The file you have specified is not of the correct format.")
                                    Else
                                        Formula = attr.InnerText
                                        Select Case Formula
                                            ' Built-in formulas are skipped silently and are not
                                            ' counted.
                                            Case "Add", "Divide", "Multiply", "Subtract"
                                            Case Else
                                                attr = udfNode.Attributes.GetNamedItem("Name")
                                                If IsNothing(attr) Then
                                                    Throw New ApplicationException("The file you have specified is not of the correct format.")
                                                Else
                                                    Name = attr.InnerText
                                                    attr = udfNode.Attributes.GetNamedItem("Advanced")
                                                    If IsNothing(attr) Then
                                                        Throw New ApplicationException("The file you have specified is not of the correct format.")
                                                    Else
                                                        advanced = Boolean.Parse(attr.InnerText)
                                                        ' A name that already exists anywhere is skipped
                                                        ' without a message; only new names are counted.
                                                        If _UDF.ExistsUDF(Name) Is Nothing Then
                                                            ' Each added function triggers Init through
                                                            ' AddFunctionImpl, so the grid is rebuilt once per
                                                            ' imported function.
                                                            Call AddFunctionImpl(Name, CategoryName, Formula, advanced)
                                                            ImportCount = ImportCount + 1
                                                        End If
                                                    End If
                                                End If
                                        End Select

                                    End If
                                Next
                            End If
                        End If
                    Next

                End If
            End If

            ' Builds the count message: 0 gives "No functions were imported.", 1 gives "1 function
            ' was imported." and 3 gives "3 functions were imported."
            MessageBox.Show(IIf(ImportCount = 0, "No", ImportCount.ToString) & IIf(ImportCount > 1 Or ImportCount = 0, " functions were", " function was") & " imported.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try

    End Sub

#End Region

#Region "Draw cell method"
    ''' <summary>
    ''' Paints each cell itself and sets e.Handled so the grid draws nothing more. Any drawing error
    ''' is ignored, so a failing cell keeps whatever the grid shows instead of raising an error.
    ''' </summary>
    Private Sub FunctionsTree_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles Me.OwnerDrawCell

        ' The indent is EXPLORER_GAP + (level - 1) * TREE_GAP: level 0 gives 17, level 1 gives 30
        ' and level 2 gives 43 pixels from the cell's left edge.
        Const EXPLORER_GAP As Integer = 30
        Const TREE_GAP As Integer = 13

        Try

            Dim x As Integer, y As Integer
            Dim gap As Integer
            Dim IsSelected As Boolean
            Dim gradientFull As LinearGradientBrush
            Dim gradientQuarter As LinearGradientBrush
            Dim penGradient As Pen

            ' A row counts as selected only when it is the RowSel row; that row gets the filled
            ' background and white text.
            If Me.RowSel = e.Row Then
                IsSelected = True
            Else
                IsSelected = False
            End If

            ' Both gradient colours are the same, so the selected background is a solid fill.
            gradientFull = New LinearGradientBrush(e.Bounds, Color.DarkKhaki, Color.DarkKhaki, LinearGradientMode.Horizontal)
            gradientQuarter = New LinearGradientBrush(e.Bounds, Color.Black, Color.LightGray, LinearGradientMode.Vertical)
            penGradient = New Pen(gradientQuarter, 2)

            gap = EXPLORER_GAP + (Me.Rows(e.Row).Node.Level - 1) * TREE_GAP

            'Draw custom background
            If IsSelected Then
                e.Graphics.FillRectangle(gradientFull, e.Bounds)
            Else
                e.Graphics.FillRectangle(System.Drawing.Brushes.White, e.Bounds)
            End If

            'Draw cell structure
            If e.Row <> Me.Rows.Count - 1 AndAlso Me.Rows(e.Row + 1).Node.Level > Me.Rows(e.Row).Node.Level Then
                'Draw the rectangle that surrounds the "+" or "-" sign
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, e.Bounds.X + gap - 16, Convert.ToInt32(e.Bounds.Y + e.Bounds.Height / 2 - 4), 8, 8)

                'X and Y coordenates to draw the horizontal line of the "+" or "-" sign

                x = e.Bounds.X + gap - 14

                ' The expander box is 8 by 8, starting 16 pixels left of the icon and 4 pixels
                ' above the vertical centre. x starts 2 pixels inside it and y is the box's
                ' middle; for example, bounds Y 20 and height 18 give a box top of 25 and y = 29.
                ' Only rows whose next row is deeper get a box, so the last row and function rows
                ' never do.
                y = Convert.ToInt32(e.Bounds.Y + e.Bounds.Height / 2 - 4) + 4

                'If the row is expanded, draw a "-"
                If Me.Rows(e.Row).Node.Expanded Then

                    ' Expanded nodes get only a 4-pixel horizontal stroke, forming "-".
                    e.Graphics.DrawLine(System.Drawing.Pens.Black, x, y, x + 4, y)
                Else

                    'If the row is collapsed, draw a "+"
                    e.Graphics.DrawLine(System.Drawing.Pens.Black, x, y, x + 4, y)
                    ' Collapsed nodes add a vertical stroke through the middle of the horizontal
                    ' one, forming "+".
                    e.Graphics.DrawLine(System.Drawing.Pens.Black, x + 2, y - 2, x + 2, y + 2)
                End If
            End If

            'Draw custom picture
            'Use gap as the X coordinate to draw this cell's image
            If Me.Rows(e.Row).Node.Level = 0 Or Me.Rows(e.Row).Node.Level = 1 Then
                ' The icon sits at the indent itself, to the right of the expander box.
                e.Graphics.DrawImage(_imgFolder, gap + e.Bounds.X, e.Bounds.Y + 1)
            ElseIf Me.Rows(e.Row).Node.Level > 1 Then
                e.Graphics.DrawImage(_imgFunction, gap + e.Bounds.X, e.Bounds.Y + 1)
            End If

            'Draw the string
            If IsSelected Then
                ' Text starts after the folder image width and is centred vertically by
                ' subtracting the measured text height from the cell height and halving the rest.
                e.Graphics.DrawString(CType(Me.GetData(e.Row, 0), String), Me.Font, _
                    Brushes.White, _imgFolder.Width + gap + e.Bounds.X, _
                    e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(CType(Me.GetData(e.Row, 0), String), Me.Font).Height) / 2)
            Else
                e.Graphics.DrawString(CType(Me.GetData(e.Row, 0), String), Me.Font, _
                    Brushes.Black, _imgFolder.Width + gap + e.Bounds.X, _
                    e.Bounds.Y + (e.Bounds.Height - e.Graphics.MeasureString(CType(Me.GetData(e.Row, 0), String), Me.Font).Height) / 2)
            End If

            'Tell FlexGrid this one was handled
            e.Handled = True

        Catch
            'Ignore errors
        End Try

    End Sub
#End Region

#Region "UDF changed"
    ''' <summary>
    ''' Saves the changed document to isolated storage as the UDF file each time _UDF reports a
    ''' change. The sender must be the XmlDocument; any other type makes the cast fail into the
    ''' Catch.
    ''' </summary>
    Private Sub _UDF_DocumentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _UDF.DocumentChanged
        Try
            Call IsolatedStorageHelper.SaveFile(IsolatedStorageHelper.FileType.UDF, CType(sender, XmlDocument))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Key down"
    ''' <summary>
    ''' The Delete key on a category row runs DeleteCategory and on a function row runs
    ''' DeleteFunction, both with their usual prompts; the root row is ignored. Errors go to
    ''' ClientHelper instead of being rethrown.
    ''' </summary>
    Private Sub MyFunctionsTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            If e.KeyCode = Keys.Delete Then
                Dim RowToEdit As Integer = Me.RowSel

                If Me.Rows(RowToEdit).Node.Level <> 0 Then

                    If Me.Rows(RowToEdit).Node.Level = 1 Then
                        Me.DeleteCategory()
                    ElseIf Me.Rows(RowToEdit).Node.Level = 2 Then
                        Me.DeleteFunction()
                    End If
                End If
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Mouse down"
    ''' <summary>
    ''' Displays the context menu if the right mouse button is clicked. A single left
    ''' click on a function starts dragging it, a double click expands or collapses the node.
    ''' </summary>
    Private Sub MyFunctionsTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' The row under the pointer is selected first, so the context menu, the drag start and
        ' GetFunctionName all act on the clicked row, not on the previous selection.
        Try

            Dim contextMenu As ContextMenu
            Dim Row As Integer, Col As Integer, hit As C1FlexGrid.HitTestInfo
            Dim node As XmlNode
            Dim Position As Point
            Dim functionName As String

            hit = Me.HitTest(e.X, e.Y)
            Row = hit.Row
            Col = hit.Column

            ' Selects only when the hit lands inside the rows and in column 0; the Refresh
            ' repaints the new selected row at once.
            If Row >= 0 And Row <= Me.Rows.Count - 1 And Col = 0 Then
                MyBase.Select(Row, Col)
                Me.Refresh()
            End If

            Position = MousePosition

            If e.Button = Windows.Forms.MouseButtons.Right And e.Clicks = 1 Then
                ' The menu is built for this control and shown at the click point, in coordinates
                ' relative to the grid.
                contextMenu = ControlHelper.GetContextMenu(Me)
                contextMenu.Show(Me, New Point(e.X, e.Y))
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                ' GetFunctionName returns a node only for level 2 rows, so clicks on categories or
                ' the root start no drag.
                node = GetFunctionName()
                If Not node Is Nothing Then
                    functionName = node.Attributes.GetNamedItem("Name").InnerText
                    RaiseEvent DragStart(Me, New DragStartEventArgs(functionName))
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 2 Then
                ' A second hit test finds the row to toggle; double clicks outside the rows change
                ' nothing.
                hit = Me.HitTest(e.X, e.Y)
                If hit.Row >= 0 And hit.Row < Me.Rows.Count Then
                    Me.Rows(hit.Row).Node.Expanded = Not Me.Rows(hit.Row).Node.Expanded
                End If
            End If

        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Mouse up"
    Private Sub MyFunctionsTree_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            ' Raised on every mouse-up; errors from listeners are swallowed so a mouse-up never
            ' throws.
            RaiseEvent DragEnd(Me, New EventArgs)
        Catch
        End Try
    End Sub
#End Region

End Class

#End Region

End Namespace
