' Dialog for creating a user-defined formula or editing an existing one in a MyFunctionsTree. Both
' constructors put an MDXEditor into pnlContent, store the role and tree, fill the category list
' and then call Initialize, which hides the editor's function tree and attaches help text chosen
' by the role. The edit constructor also preloads the name, formula, category and advanced flag,
' and keeps the original name in _sFormulaName. On OK, IsValid checks the input. If it passes, the
' formula is edited or added, the tree's Init is called and the dialog closes; otherwise the
' message is shown and the dialog stays open.
Imports Brinolin.GUI.OLAPControls
Imports Brinolin.GUI.Controls
Imports Brinolin.XML.Helper
Imports Brinolin.OLAP.Data

Partial Public Class frmFormulaEditor
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal role As FormRole, ByVal myFunctionsTree As MyFunctionsTree, ByVal categories As Collections.ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '******************
        _mdxEditor = New MDXEditor
        ' The editor is created in code rather than by the designer, so it must be built and
        ' docked here before Initialize or any field below touches it.
        pnlContent.Controls.Add(_mdxEditor)
        _mdxEditor.Dock = DockStyle.Fill


        'Add any initialization after the InitializeComponent() call

        _myFunctionsTree = myFunctionsTree
        _enmFormRole = role

        'Set category list
        AddCategories(categories)

        Initialize()
        '******************


    End Sub

    Public Sub New(ByVal role As FormRole, ByVal myFunctionsTree As MyFunctionsTree, ByVal categories As Collections.ArrayList, ByVal category As String, ByVal name As String, ByVal formula As String, ByVal advanced As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '******************
        _mdxEditor = New MDXEditor
        pnlContent.Controls.Add(_mdxEditor)
        _mdxEditor.Dock = DockStyle.Fill


        'Add any initialization after the InitializeComponent() call

        _myFunctionsTree = myFunctionsTree
        _enmFormRole = role
        ' The name as it was when the dialog opened is kept apart from the text box, so IsValid
        ' and EditUDF can still find the existing entry after the user renames it.
        _sFormulaName = name
        _mdxEditor.MDX = formula
        txtFormulaName.Text = name

        'Set category list
        AddCategories(categories)
        ' This runs after AddCategories so the combo already holds the items to match against;
        ' with no category given, the first item chosen in AddCategories stays selected.
        If category IsNot Nothing Then
            cmbFormulaCategory.SelectedItem = category
        End If

        Initialize()
        ' This is set after Initialize has hidden the function tree. When advanced is True, the
        ' change fires chkAdvanced_CheckedChanged and shows the tree again; when it is False,
        ' Checked does not change and the tree stays hidden.
        chkAdvanced.Checked = advanced
        '******************


    End Sub

#Region " Class Variables "
    Private Const MINHEIGHT As Integer = 368
    Private Const MAXHEIGHT As Integer = 536
    Private _od As OLAPData
    Private _formula As Formula
    Private _enmFormRole As frmFormulaEditor.FormRole
    Private _myFunctionsTree As MyFunctionsTree
    Private _sFormulaName As String
    Private _mdxEditor As MDXEditor
#End Region

#Region " Public Enumerations "
    ''' <summary>
    ''' The role picks the help topic, decides how duplicate names are checked and decides whether
    ''' OK edits or adds.
    ''' </summary>
    Public Enum FormRole
        EditFunction
        NewFunction
    End Enum
#End Region

#Region " Private Functions "
    Private Sub AddCategories(ByVal categories As Collections.ArrayList)
        Try
            Dim category As String
            For Each category In categories
                Me.cmbFormulaCategory.Items.Add(category)
            Next

            ' This always preselects the first category; an empty list makes this assignment
            ' throw, which is rewrapped below as an ApplicationException.
            Me.cmbFormulaCategory.SelectedIndex = 0
        Catch ex As Exception
            Throw (New ApplicationException(ex.Message, ex))
        End Try

    End Sub

    Private Sub Initialize()
        Dim strHelpTopic As String
        Try

            ' The function tree starts hidden and is shown only through the advanced check box.
            _mdxEditor.FunctionsTree1.Visible = False


            'set help ref
            If _enmFormRole = FormRole.EditFunction Then
                strHelpTopic = "Edit Function"
            ElseIf _enmFormRole = FormRole.NewFunction Then
                strHelpTopic = "New Function"
            End If
            Brinolin.GUI.OLAPControls.General.AddDesc(Me, strHelpTopic)

        Catch ex As Exception
            Throw (New ApplicationException(ex.Message, ex))
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The checks are chained through blnValid, so message holds the first failure only; for
    ''' example, a blank name and a blank formula report just "You must enter a function name."
    ''' </summary>
    Private Function IsValid(ByRef message As String) As Boolean
        Dim blnValid As Boolean = True
        Try
            'Check for blank function name
            If Me.txtFormulaName.Text.Length = 0 Then
                blnValid = False
                message = "You must enter a function name."
            Else
                'Check for invalid function name
                Select Case Me.txtFormulaName.Text
                    Case "Add", "Subtract", "Multiply", "Divide"
                        blnValid = False
                        message = "The function name is not valid."
                End Select

            End If

            'Check for blank function
            If blnValid And Me._mdxEditor.MDX.Length = 0 Then
                blnValid = False
                message = "You must enter a function."
            End If

            'Check for existing function name
            If Me._enmFormRole = FormRole.NewFunction And blnValid Then
                ' A non-Nothing result from ExistsUDF counts as a name clash.
                If Not Me._myFunctionsTree._UDF.ExistsUDF(Me.txtFormulaName.Text) Is Nothing Then
                    blnValid = False
                    message = "A function with this name already exists."
                End If
            End If

            'Check for existing function name
            If (Me._enmFormRole = FormRole.EditFunction And blnValid) Then
                'if name changed
                If Not _sFormulaName = Me.txtFormulaName.Text Then
                    ' In edit mode the clash check runs only when the name changed, so saving
                    ' under the original name is not rejected as a duplicate.
                    If Not Me._myFunctionsTree._UDF.ExistsUDF(Me.txtFormulaName.Text) Is Nothing Then
                        blnValid = False
                        message = "A function with this name already exists."
                    End If
                End If
            End If


            Return blnValid
        Catch ex As Exception
            Throw (New ApplicationException(ex.Message, ex))
        End Try
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim message As String
        Try
            If Me.IsValid(message) Then
                If _enmFormRole = FormRole.EditFunction Then
                    ' Both the original and the new name are passed so the existing entry can be
                    ' renamed; the description is always sent as an empty string.
                    _myFunctionsTree._UDF.EditUDF(Me.cmbFormulaCategory.SelectedItem, _
                        Me._sFormulaName, Me.txtFormulaName.Text, Me._mdxEditor.MDX, _
                        String.Empty, Me.chkAdvanced.Checked)
                Else
                    _myFunctionsTree._UDF.AddUDF(Me.cmbFormulaCategory.SelectedItem, _
                    Me.txtFormulaName.Text, Me._mdxEditor.MDX, _
                        String.Empty, Me.chkAdvanced.Checked)
                End If

                ' Init is called on the tree after every successful add or edit and before the
                ' dialog closes.
                _myFunctionsTree.Init()

                Me.Close()
            Else
                ' Validation failures are reported as information, and the form stays open for
                ' correction.
                MessageBox.Show(message, "Claudia 2005", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub

    Private Sub chkAdvanced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdvanced.CheckedChanged
        Try
            If Me.chkAdvanced.Checked Then
                _mdxEditor.FunctionsTree1.Visible = True
            Else
                _mdxEditor.FunctionsTree1.Visible = False
            End If
        Catch ex As Exception
            ClientHelper.HandleException(ex)
        End Try
    End Sub
#End Region
End Class
