' Provides a formula text box for charts and the style records used when drawing chart sums.
' StartEdit resets the box and shows it at the top left. AddMember inserts member names at the
' cursor and records each one as a variable on the shared Formula. Enter calls EndEdit(True),
' which strips the leading "=", registers any other typed names as variables and opens the
' add-formula dialog. Escape hides the box instead. Hiding or showing the box re-runs Initialize,
' which replaces the Formula, so variables gathered before a hide are not carried into the next
' edit.
Option Explicit On 

Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml

Imports DundasWinChart
Imports DundasWinGauge
Imports Microsoft.Office.Interop.Owc11

Imports Brinolin.GUI.Controls
Imports Brinolin.GUI.Controls.ClientHelper
Imports Brinolin.OLAP.Constants
Imports Brinolin.General.Attributes
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Helper
Imports Brinolin.XML.Helper
Imports Brinolin.GUI.Helper

Imports Brinolin.OLAP.Statistics

Namespace GUI.OLAPControls

    Public Class ChartFormulaEditor
        Inherits System.Windows.Forms.RichTextBox
        ''' <summary>
        ''' Chart whose OLAPData.DimensionList supplies the dimension groups passed to the formula
        ''' dialog.
        ''' </summary>
        Private _chart As OLAPChart
        ''' <summary>
        ''' Collects the variables for the current edit; Initialize recreates it, so it only lives
        ''' for one visible session.
        ''' </summary>
        Private _formula As Formula
        Public Sub New(ByVal chart As OLAPChart)
            MyBase.New()
            _chart = chart
            Initialize()
        End Sub
        ''' <summary>
        ''' Also runs from StartEdit and VisibleChanged, so every new edit starts with a fresh
        ''' Formula and the text "=".
        ''' </summary>
        Private Sub Initialize()
            'Set initial properties
            Me.Width = 200
            Me.Height = 60
            Me.ForeColor = Color.Gray
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.Text = "="
            Me.Multiline = True

            'Instantiate objects used in formula editing
            _formula = New Formula
        End Sub

        Private Sub ChartFormulaEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
            Try
                ' The text must always begin with "=" because EndEdit drops the first character
                ' with Substring(1); restoring it here keeps that true after the user clears the
                ' box.
                If Me.Text.Length = 0 Then
                    'Display the equals sign again since it has been deleted
                    Me.Text = "="
                    Me.SelectionStart = 1
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub
        Private Sub ChartFormulaEditor_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectionChanged
            Try
                ' Position 0 would let typing go before the "=" prefix, so the cursor is pushed
                ' just past it.
                If Me.SelectionStart = 0 And Me.Text.Length <> 0 Then
                    'Returning to the program may cause formatting changes to take place
                    'which caues the cursor to go to the start of the line.  Set the cursor back to the end
                    Me.SelectionStart = 1
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub
        Public Sub StartEdit()
            'Set initial properties
            Initialize()
            Me.Left = 2
            Me.Top = 2

            Me.Visible = True
            Me.Focus()
        End Sub
        Public Sub EndEdit(ByVal applyFormula As Boolean)
            'Create a dimension container
            Dim oColl As New ArrayList
            ' The dimension groups are built whether or not the formula is applied, but only the
            ' dialog uses them.
            For Each oContainer As DimensionContainer In _chart.OLAPData.DimensionList
                'Create a DimensionGroup
                oColl.Add(New DimensionGroup(oContainer.Dimension, oContainer.Hierarchy))

            Next
            If applyFormula Then
                'Update the chart with the new formula
                _formula.Enabled = True
                ' Drops the "=" prefix, so "=A+B" is stored as "A+B".
                _formula.Formula = Me.Text.Substring(1)

                'Add unknown variable names in the formula as formula variables
                Dim oVariables As ArrayList
                Dim sVariable As String
                Dim oFV As FormulaVariable
                oVariables = FormulaHelper.GetVariables(_formula.Formula, False)
                For Each sVariable In oVariables
                    ' Names already added by AddMember keep their member unique name; any other
                    ' name gets an empty unique name so the dialog can resolve it.
                    If _formula.GetVariable(sVariable) Is Nothing Then
                        oFV = New FormulaVariable(String.Empty, sVariable)
                        _formula.AddVariable(oFV)
                    End If
                Next
                'Show the add formula dialog
                Dim f As frmAddFormula = New frmAddFormula(_chart, oColl, _formula, frmAddFormula.FormulaMode.Add)
                ' The dialog is shown modeless and owned by the form that hosts the editor, and it
                ' receives this edit's Formula object.
                f.Owner = Me.FindForm
                f.Show()
            End If


            'Reset values
            Me.Visible = False
        End Sub

        ''' <summary>
        ''' Inserts a member at the cursor as a formula variable named after its caption, and
        ''' records the dimension it came from; a later call replaces that dimension.
        ''' </summary>
        Public Sub AddMember(ByVal dimension As String, ByVal member As ADOMD.Member)
            'Add information on a member in a formula
            Try
                ' Keeps the insertion point after the "=" prefix.
                If Me.SelectionStart < 1 Then Me.SelectionStart = 1
                ' Assigning Text resets the selection, so the position is saved first; for
                ' example, "=A+" with the cursor at 3 and a name of length 5 leaves the cursor at
                ' 8.
                Dim selStart As Integer = Me.SelectionStart
                Dim sName As String = member.Caption
                ' The caption is converted by FormulaHelper before use, so the inserted text may
                ' differ from the caption.
                sName = FormulaHelper.GetValidVariable(sName)
                'Set the variable to be the caption
                Me.Text = Me.Text.Insert(Me.SelectionStart, sName)
                Me.SelectionStart = selStart + sName.Length

                'Add the member as a variable
                _formula.AddVariable(New FormulaVariable(member.UniqueName, sName))
                _formula.Dimension = dimension

            Catch ex As Exception
                ' Wraps and rethrows instead of handling locally, leaving the caller to report the
                ' failure.
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub


        Private Sub ChartFormulaEditor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
            Try
                'Set the initial values
                Me.Initialize()
                Me.SelectionStart = 1
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub


        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            Try
                'Use a keypress to end the editor
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
                    ' A length of 1 means only the "=" prefix is present, so there is nothing to
                    ' apply.
                    If Me.Text.Length <= 1 Then
                        MessageBox.Show("You have not entered a formula.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Handled = True
                        Exit Sub
                    Else
                        Me.EndEdit(True)
                    End If
                ElseIf e.KeyCode = Keys.Cancel Or e.KeyCode = Keys.Escape Then
                    Me.EndEdit(False)
                    e.Handled = True
                    Exit Sub
                Else
                    ' Other keys go on to normal text entry.
                    e.Handled = False
                End If
            Catch ex As Exception
                ClientHelper.HandleException(ex)
            End Try
        End Sub
    End Class

End Namespace


'Holds formatting info for the chart sums, ie. background color, border color, etc.
Public Class ChartSumStyle
    ''' <summary>
    ''' The default constructor leaves the name and both colours unset; only the font gets a value.
    ''' </summary>
    Private _sStyleName As String
    Private _borderColor As Color
    Private _backColor As Color
    Private _font As System.Drawing.Font

    Public Sub New(ByVal styleName As String, ByVal borderColor As Color, ByVal backColor As Color, ByVal fnt As Font)
        _sStyleName = styleName
        _backColor = backColor
        _borderColor = borderColor
        _font = fnt
    End Sub
    Public Sub New()
        'Call the default constructor
        _font = New Font("Arial", 12, FontStyle.Regular)
    End Sub
    <SaveAttribute("StyleName", True, SaveAttribute.ElementType.Attribute)> _
    Public Property StyleName() As String
        Get
            Return _sStyleName
        End Get
        Set(ByVal Value As String)
            _sStyleName = Value
        End Set
    End Property
    <SaveAttribute("BorderColor", True, SaveAttribute.ElementType.Attribute)> _
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
        End Set
    End Property
    <SaveAttribute("BackColor", True, SaveAttribute.ElementType.Attribute)> _
    Public Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Font carries no SaveAttribute; its parts are marked through FontName, FontSize and Bold
    ''' instead.
    ''' </summary>
    Public Property Font() As System.Drawing.Font
        Get
            Return _font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _font = Value
        End Set
    End Property
    <SaveAttribute("FontName", True, SaveAttribute.ElementType.Attribute)> _
    Public Property FontName() As String
        Get
            Return _font.Name
        End Get
        Set(ByVal Value As String)
            ' Font objects are immutable, so each setter builds a new Font from the current
            ' values; setting FontSize 14 on Arial 12 Regular gives Arial 14 Regular.
            _font = New Font(Value, _font.Size, _font.Style)
        End Set
    End Property
    <SaveAttribute("FontSize", True, SaveAttribute.ElementType.Attribute)> _
    Public Property FontSize() As Single
        Get
            Return _font.Size
        End Get
        Set(ByVal Value As Single)
            _font = New Font(_font.Name, Value, _font.Style)
        End Set
    End Property
    <SaveAttribute("Bold", True, SaveAttribute.ElementType.Attribute)> _
    Public Property Bold() As Boolean
        Get
            Return _font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' The whole style is replaced with Bold or Regular, so any other style flags on the
            ' current font do not survive the change.
            If Value = True Then
                _font = New Font(_font.Name, _font.Size, FontStyle.Bold)
            Else
                _font = New Font(_font.Name, _font.Size, FontStyle.Regular)
            End If
        End Set
    End Property

End Class
'Holds a list of ChartSumStyle objects
Public Class ChartSumStyleList
    Inherits ArrayList
    Public Sub New()
        'Call the default constructor
        MyBase.New()
    End Sub
    'Returns whether a name exists in the arraylist
    Public Function Exists(ByVal styleName As String) As Boolean
        ' Linear scan using a case-sensitive String.Equals that stops at the first match; "Total"
        ' does not match "total".
        Dim bExists As Boolean = False
        Dim chartObj As ChartSumStyle
        Try
            ' Each element is cast to ChartSumStyle here, so a non-style item in the list raises
            ' an error that is wrapped and rethrown.
            For Each chartObj In Me
                If chartObj.StyleName.Equals(styleName) Then
                    bExists = True
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try


    End Function
End Class
