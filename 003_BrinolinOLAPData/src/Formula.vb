' Holds one calculated member definition for an OLAP cube and turns it into an MDX MEMBER clause.
' A caller fills in the name and the formula text. It also sets either a parent member or a
' dimension with an optional hierarchy, plus a list of FormulaVariable pairs that map names used
' in the text to member unique names. GetMDXFormula then substitutes each variable and appends
' optional solve order and format string settings, using the same placement rules as
' GetUniqueName. Binary serialization uses reflection over the public properties in both
' directions, and Clone builds an independent copy that includes fresh variable objects.
Imports System.Collections
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Reflection

''' -----------------------------------------------------------------------------
''' Project	 : OLAP
''' Class	 : Formula
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Within OLAP it is possible to define member formulas. Due to the dependencies 
''' within the class model and the fact that formulas are returned as CubeViewMember
''' objects by IOLAPData, it was deemed sensible to create a generic class to hold 
''' formula details
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
<Serializable()> Public Class Formula
    Implements IComparer, ISerializable, ICloneable

    ''' <summary>
    ''' Restores an instance from binary serialization by matching each stored entry name to a
    ''' public instance property and calling its setter; the entries are those written by
    ''' GetObjectData. The defaults set by the parameterless constructor are not applied here, so
    ''' fields hold only what the stream supplies. An entry with no property of that name leaves
    ''' objProperty as Nothing, and the next line then throws.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New()
        Try
            Dim iser As SerializationInfoEnumerator
            iser = info.GetEnumerator
            Dim objMethod As MethodInfo
            Dim objProperty As PropertyInfo

            While (iser.MoveNext())
                objProperty = Me.GetType.GetProperty(iser.Name, BindingFlags.Public Or BindingFlags.Instance)
                objMethod = objProperty.GetSetMethod
                If Not objMethod Is Nothing Then
                    objMethod.Invoke(Me, New Object() {iser.Value})
                End If
            End While
        Catch ex As Exception
            ' As in most methods here, the exception is replaced by a plain Exception with the
            ' same message and the original as inner exception, so callers see only the base type.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Try
            Dim objProperty As PropertyInfo
            Dim objProperties() As PropertyInfo
            ' Every public instance property is written under its own name, which is the name the
            ' deserialising constructor looks up. Adding a public property therefore adds an
            ' entry, and a read-only one would be written but skipped when reading.
            objProperties = Me.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            For Each objProperty In objProperties
                info.AddValue(objProperty.Name, objProperty.GetGetMethod.Invoke(Me, Nothing))
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the defaults that the string-building methods rely on: ParentMember must be a
    ''' non-Nothing string because GetUniqueName and GetMDXFormula read its Length, while dimension,
    ''' hierarchy, name and formula start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _variables = New ArrayList
        _bEnabled = True
        _bAdvanced = False
        _sParentMember = String.Empty
        _bDisplayFormat = False
        _sDisplayFormat = String.Empty
        _bSolveOrder = False
        _sSolveOrder = String.Empty
    End Sub

    Public Property Enabled() As Boolean
        Get
            Return _bEnabled
        End Get
        Set(ByVal Value As Boolean)
            _bEnabled = Value
        End Set
    End Property

    Private _bEnabled As Boolean

    ''' <summary>
    ''' Tells XmlSerializer that the untyped ArrayList holds FormulaVariable elements, so the list
    ''' can round-trip through XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(GetType(FormulaVariable))> _
    Public Property FormulaVariables() As ArrayList
        Get
            Return _variables
        End Get
        Set(ByVal Value As ArrayList)
            _variables = Value
        End Set
    End Property

    Public Property Advanced() As Boolean
        Get
            Return _bAdvanced
        End Get
        Set(ByVal Value As Boolean)
            _bAdvanced = Value
        End Set
    End Property

    Public Property Dimension() As String
        Get
            Return _sDimension
        End Get
        Set(ByVal Value As String)
            _sDimension = Value
        End Set
    End Property
    Public Property Hierarchy() As String
        Get
            Return _sHierarchy
        End Get
        Set(ByVal Value As String)
            _sHierarchy = Value
        End Set
    End Property

    ''' <summary>
    ''' GetMDXFormula appends DisplayFormatString as a FORMAT_STRING setting only while this is
    ''' true; the string alone has no effect.
    ''' </summary>
    Public Property DisplayFormat() As Boolean
        Get
            Return _bDisplayFormat
        End Get
        Set(ByVal Value As Boolean)
            _bDisplayFormat = Value
        End Set
    End Property
    Public Property DisplayFormatString() As String
        Get
            Return _sDisplayFormat
        End Get
        Set(ByVal Value As String)
            _sDisplayFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Gate for SolveOrderString, which GetMDXFormula appends unquoted after SOLVE_ORDER= only
    ''' while this is true.
    ''' </summary>
    Public Property SolveOrder() As Boolean
        Get
            Return _bSolveOrder
        End Get
        Set(ByVal Value As Boolean)
            _bSolveOrder = Value
        End Set
    End Property

    Public Property SolveOrderString() As String
        Get
            Return _sSolveOrder
        End Get
        Set(ByVal Value As String)
            _sSolveOrder = Value
        End Set
    End Property

    Private _bAdvanced As Boolean
    Private _variables As ArrayList
    Private _sParentMember As String
    Private _sDimension As String
    Private _sHierarchy As String
    Private _bDisplayFormat As Boolean
    Private _sDisplayFormat As String
    Private _bSolveOrder As Boolean
    Private _sSolveOrder As String

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This function returns the variables contained within a formula object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetVariables() As ArrayList
        ' Returns the live list, not a copy, so additions or removals made by the caller change
        ' this formula's variables.
        Try
            Return _variables
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adds a FormulaVariable object to the Variables ArrayList
    ''' </summary>
    ''' <param name="fv"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub AddVariable(ByVal fv As FormulaVariable)
        ' No duplicate check here, unlike the overload taking two strings, so the same object or
        ' an equal pair can be added twice.
        _variables.Add(fv)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This function is used to generate the formulas unique name. It checks the 
    ''' parent member and dimension and hierarchy properties. Parent member takes 
    ''' precedence over dimension and hierarchy
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetUniqueName() As String
        Dim sb As New StringBuilder
        Try
            ' A parent member takes precedence and is used as written, brackets included;
            ' otherwise the dimension is bracketed and the hierarchy is added only when present.
            ' Len treats Nothing as 0, so an unset hierarchy is skipped. Example: dimension Time,
            ' hierarchy Fiscal and name YTD give [Time].[Fiscal].[YTD]; with parent member
            ' [Time].[2000] the result is [Time].[2000].[YTD].
            If _sParentMember.Length <> 0 Then
                sb.Append(_sParentMember & ".")
            Else
                sb.Append("[" & _sDimension & "].")
                If Len(_sHierarchy) <> 0 Then
                    sb.Append("[" & _sHierarchy & "].")
                End If
            End If
            sb.Append("[" & _sFormulaName & "]")
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' accessor for the formula name
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property FormulaName() As String
        Get
            Return _sFormulaName
        End Get
        Set(ByVal Value As String)
            _sFormulaName = Value
        End Set
    End Property
    Private _sFormulaName As String

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Accessor for the formula, the actual code to be executed
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property Formula() As String
        Get
            Return _sFormula
        End Get
        Set(ByVal Value As String)
            _sFormula = Value
        End Set
    End Property
    Private _sFormula As String

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' accessor for the parent member
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property ParentMember() As String
        Get
            Return _sParentMember
        End Get
        Set(ByVal Value As String)
            ' Setting Nothing here makes GetUniqueName and GetMDXFormula throw on their Length
            ' check, since both expect at least an empty string.
            _sParentMember = Value
        End Set
    End Property

    Private Sub SetParentMember(ByVal od As Interfaces.IOLAPData, ByVal uniqueName As String)
        Try
            Dim cs As ADOMD.Cellset = MDXBuilder.GetParent(od, uniqueName)
            If cs.Axes(0).Positions.Count <> 0 Then
                ParentMember = cs.Axes(0).Positions(0).Members(0).UniqueName
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the variables matching a requested name
    ''' </summary>
    ''' <param name="variable"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetVariables(ByVal variable As String) As ArrayList
        Try
            ' Collects every variable whose name matches, in list order, into a new list; no match
            ' gives an empty list rather than Nothing.
            Dim variables As New ArrayList
            Dim fv As FormulaVariable
            For Each fv In GetVariables()
                If fv.VariableName = variable Then
                    variables.Add(fv)
                End If
            Next
            Return variables
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a single Variable matching the variable requested
    ''' </summary>
    ''' <param name="variable"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetVariable(ByVal variable As String) As FormulaVariable
        Try
            ' The flag is needed because For Each leaves fv holding the last element when nothing
            ' matches; only the first matching variable is returned.
            Dim bExists As Boolean = False
            Dim fv As FormulaVariable
            For Each fv In _variables
                If fv.VariableName = variable Then
                    bExists = True
                    Exit For
                End If
            Next
            If bExists Then
                Return fv
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This variable adds new variables to the variables ArrayList.
    ''' </summary>
    ''' <param name="uniqueName"></param>
    ''' <param name="variableName"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub AddVariable(ByVal uniqueName As String, ByVal variableName As String)
        Try
            'check that the value doesn't exist
            Dim bExists As Boolean = False
            Dim fv As FormulaVariable
            For Each fv In _variables
                ' A pair counts as a duplicate only when both unique name and variable name match.
                ' For example, adding ("[Measures].[Sales]", "a") twice stores one entry, but
                ' ("[Measures].[Cost]", "a") is added as a second variable named a. The loop does
                ' not stop at a match; it only sets the flag.
                If fv.UniqueName = uniqueName And fv.VariableName = variableName Then
                    bExists = True
                End If
            Next
            If bExists = False Then
                _variables.Add(New FormulaVariable(uniqueName, variableName))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This function builds an MDX statement for the formula member and reports
    ''' whether it could be built
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function IsValid() As Boolean
        Try
            Dim sb As New StringBuilder
            Dim bValidMDX As Boolean = True
            Dim sMember As String
            Try
                sb.Append("WITH MEMBER ")
                If ParentMember IsNot Nothing Then
                    sMember = ParentMember & ".[" & FormulaName & "]"
                    sb.Append(sMember)
                Else
                    sMember = "[" & Dimension & "].[" & FormulaName & "]"
                    sb.Append(sMember)
                End If
                sb.Append(" AS '")
                sb.Append("' ")
                sb.Append("SELECT {")
                sb.Append(sMember)
                sb.Append("} on axis(0) from ")
            Catch ex As Exception
                bValidMDX = False
            End Try
            Return bValidMDX
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This function checks the variables of the formula against the variable names.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function VariablesSet() As Boolean
        Try
            Dim variableexists As New ArrayList
            Dim bExists As Boolean = False
            Dim variableName As String
            Dim fv As FormulaVariable
            For Each variableName In _variables
                bExists = False
                For Each fv In _variables
                    If variableName = fv.VariableName Then
                        bExists = True
                        Exit For
                    End If
                Next
                If bExists = False Then
                    Exit For
                End If
            Next
            Return bExists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces each occurrence of variable, which GetMDXFormula passes with a leading question
    ''' mark, when the character after it is not a letter or digit or when it ends the string. The
    ''' preceding character is not checked, and String.IndexOf makes the match case-sensitive.
    ''' </summary>
    Private Sub ReplaceVariablesAdvanced(ByRef mdx As String, ByVal variable As String, ByVal uniqueName As String)
        Try
            Dim pos As Integer
            pos = mdx.IndexOf(variable)
            While pos >= 0
                If pos < mdx.Length - variable.Length Then
                    Dim ch As Char = CType(mdx.Substring(pos + variable.Length, 1), Char)
                    If Not Char.IsLetterOrDigit(ch) Then
                        mdx = mdx.Remove(pos, variable.Length)
                        mdx = mdx.Insert(pos, uniqueName)
                        ' The search resumes after the inserted unique name, so the replacement is
                        ' never rescanned even if it contains the variable. Example: in ?a+?ab
                        ' with ?a mapped to [X], the first match gives [X]+?ab and the search
                        ' restarts at 3. The second ?a is followed by b, so it is left as is.
                        pos = pos + uniqueName.Length
                    Else
                        pos = pos + variable.Length
                    End If
                ElseIf pos = mdx.Length - variable.Length Then
                    mdx = mdx.Remove(pos, variable.Length)
                    mdx = mdx.Insert(pos, uniqueName)
                    pos = pos + uniqueName.Length
                End If
                pos = mdx.IndexOf(variable, pos)
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This variable checks for variables that are alone within the formula
    ''' </summary>
    ''' <param name="mdx"></param>
    ''' <param name="variable"></param>
    ''' <param name="uniqueName"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ReplaceVariables(ByRef mdx As String, ByVal variable As String, ByVal uniqueName As String)
        Dim lastPos As Integer = 0
        Dim bAloneBefore As Boolean = True
        Dim bAloneAfter As Boolean = True
        Dim pos As Integer
        Dim before, after As Char()
        ' A variable is replaced only when it stands alone: preceded by the start of the string or
        ' a character from the before set, and followed by the end or a character from the after
        ' set. Spaces are in neither set, so the a in a + b is not replaced.
        before = New Char() {"("c, "+"c, "-"c, "*"c, "/"c, "^"c}
        after = New Char() {")"c, "+"c, "-"c, "*"c, "/"c, "^"c}
        Try
            pos = mdx.IndexOf(variable)
            While pos >= 0
                Dim s As String
                If pos > 0 Then
                    s = mdx.Substring(pos - 1, 1)
                    If s.IndexOfAny(before) < 0 Then
                        bAloneBefore = False
                    End If
                End If
                If pos + variable.Length < mdx.Length Then
                    s = mdx.Substring(pos + variable.Length, 1)
                    If s.IndexOfAny(after) < 0 Then
                        bAloneAfter = False
                    End If
                End If

                ' Example: in (a+b)*ab with a mapped to [X], the first a sits between ( and +, so
                ' it becomes [X], giving ([X]+b)*ab. The a at index 8 is followed by b, so the
                ' search moves one character on and finds nothing more.
                If bAloneAfter And bAloneBefore Then
                    mdx = mdx.Remove(pos, variable.Length)
                    mdx = mdx.Insert(pos, uniqueName)
                    lastPos = pos + uniqueName.Length
                Else
                    ' Moving only one character past a rejected match lets overlapping occurrences
                    ' still be tested.
                    lastPos = pos + 1
                End If
                pos = mdx.IndexOf(variable, lastPos)
                ' Both flags must be reset for each match because the tests above can only clear
                ' them.
                bAloneAfter = True
                bAloneBefore = True
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This returns the MDX version of the formula as a string suitable for passing
    ''' to the server
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetMDXFormula() As String
        Try
            Dim sb As New StringBuilder
            Dim members As New ArrayList
            ' Substitution works on a copy of the formula text, so _sFormula itself keeps its
            ' variable names.
            Dim mdx As String = _sFormula
            ' Builds MEMBER <unique name> AS '<text>' followed by optional settings, with the
            ' member placed by the same rules as GetUniqueName. With SolveOrder on and
            ' SolveOrderString 2 the tail is ,SOLVE_ORDER=2. With DisplayFormat on and
            ' DisplayFormatString #,##0 it adds ,FORMAT_STRING='#,##0'.
            sb.Append("MEMBER ")
            If _sParentMember.Length <> 0 Then
                sb.Append(_sParentMember & ".")
            Else
                sb.Append("[" & _sDimension & "].")
                If Len(_sHierarchy) <> 0 Then
                    sb.Append("[" & _sHierarchy & "].")
                End If
            End If
            sb.Append("[" & _sFormulaName & "] AS '")
            Dim fv As FormulaVariable
            Dim uniqueName, variableName As String
            ' Variables are substituted one after another in list order, so a later variable can
            ' match text that an earlier replacement inserted. Advanced mode expects variables
            ' written as ?name in the text, while simple mode matches the bare name between
            ' operators or parentheses.
            For Each fv In _variables
                variableName = fv.VariableName
                uniqueName = fv.UniqueName
                If Advanced Then
                    ReplaceVariablesAdvanced(mdx, "?" & variableName, uniqueName)
                Else
                    ReplaceVariables(mdx, variableName, uniqueName)
                End If
            Next
            ' The substituted text passes through MDXBuilder.AdjustSingleQuot before being
            ' enclosed in the single quotes of the AS clause.
            mdx = MDXBuilder.AdjustSingleQuot(mdx)
            sb.Append(mdx)
            sb.Append("'")
            If _bSolveOrder Then
                sb.Append(",SOLVE_ORDER=")
                sb.Append(_sSolveOrder)
            End If
            If _bDisplayFormat Then
                sb.Append(",FORMAT_STRING=")
                sb.Append("'" & _sDisplayFormat & "'")
            End If
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Overrides Function ToString() As String
        ' Returns the formula name, so lists and other displays show it.
        Return _sFormulaName
    End Function

    ''' <summary>
    ''' x and y are typed Object, so FormulaName is resolved by late binding at run time, and an
    ''' object without it throws. Equal names give 0 and every other pair gives 1, so the result
    ''' tells equality only, not an ordering.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If x.FormulaName = y.FormulaName Then
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Copies every property and builds a new FormulaVariable for each entry, so changing the
    ''' clone's variable list or its variables leaves this instance untouched; the immutable strings
    ''' are shared.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim result As New Formula
        Try
            result.Advanced = Advanced
            result.Dimension = Dimension
            result.DisplayFormat = DisplayFormat
            result.DisplayFormatString = DisplayFormatString
            result.Enabled = Enabled
            result.Formula = Formula
            result.FormulaName = FormulaName
            result.Hierarchy = Hierarchy
            result.ParentMember = ParentMember
            result.SolveOrder = SolveOrder
            result.SolveOrderString = SolveOrderString
            Dim fv As FormulaVariable
            For Each fv In FormulaVariables
                result.FormulaVariables.Add(New FormulaVariable(fv.UniqueName, fv.VariableName))
            Next
            Return result
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
End Class
