' Checks and takes apart formulas typed for calculated members. GetVariables pulls variable names
' out of a formula, either as runs that start with a letter or, in advanced mode, as names written
' after a '?'. ExistsVariable and GetValidVariable help callers test and clean those names.
' Validate walks the text one pair of neighbouring characters at a time, using CheckValidityOfChar
' for allowed characters and IsVariableNameValid for digit-then-letter runs, and reports the
' failing index and a message through ByRef arguments. IsFunctionValid instead runs a test query
' through OLAPData and MDXBuilder. Every method is Shared and keeps no state between calls.
Imports Brinolin.OLAP.Data

Namespace GUI.OLAPControls
    Public Class FormulaHelper

        ''' <summary>
        ''' Scans the formula once, left to right. bGetVariable marks that a name is being read and
        ''' iVarStart holds its first index; the name is cut out with Substring when a delimiter or
        ''' the end of the text is reached. The result keeps the order in which names were found and
        ''' repeats a name each time it appears, so "a+a" yields two entries. An empty formula
        ''' yields an empty list.
        ''' </summary>
        Public Shared Function GetVariables(ByVal formula As String, ByVal advanced As Boolean) As ArrayList

            Try
                Dim bGetVariable As Boolean = False
                Dim pos As Integer = 0
                Dim iVarStart, iVarLength As Integer
                Dim brackets(5) As Char
                Dim lstSequences As New ArrayList

                For Each c As Char In formula
                    ' In plain mode a name begins with a letter and may continue with letters and
                    ' digits. A leading digit never starts a name, so "2x" yields only "x".
                    If Not advanced Then
                        If Char.IsLetter(c) And Not bGetVariable And Not formula.Length = 1 Then
                            bGetVariable = True
                            iVarStart = pos
                            ' A letter at the last index cannot be closed by a later delimiter, so
                            ' it is added at once. For example, the "b" at index 2 of "a+b" is
                            ' added here.
                            If pos = formula.Length - 1 Then
                                lstSequences.Add(c.ToString)
                            End If

                        ElseIf Char.IsLetter(c) And Not bGetVariable And formula.Length = 1 Then
                            lstSequences.Add(c.ToString)
                        ElseIf (Not Char.IsLetterOrDigit(c) And c <> "(") Or pos = formula.Length - 1 Then
                            If bGetVariable Then
                                ' At the last position a letter or digit is included because no
                                ' delimiter follows it. In "a+bc" the run starting at 2 ends at 3,
                                ' giving length 2 and "bc"; in "(a+b)" the ")" is left out.
                                iVarLength = pos - iVarStart + IIf(pos = formula.Length - 1 And Char.IsLetterOrDigit(c), 1, 0)
                                Dim strVar As String
                                strVar = formula.Substring(iVarStart, iVarLength)
                                lstSequences.Add(strVar)
                                bGetVariable = False
                            End If
                        ElseIf c = "(" Then
                            If bGetVariable Then
                                bGetVariable = False
                            End If
                        End If
                    Else
                        ' In advanced mode a name is the run of letters and digits after a '?',
                        ' and the '?' itself is left out. The three branches below differ only in
                        ' how the run ends: at a delimiter on the last index, at a letter or digit
                        ' on the last index (which is kept), or at a delimiter before the end.
                        ' Letters not preceded by '?' are ignored.
                        If c = "?" And Not bGetVariable Then
                            bGetVariable = True
                            iVarStart = pos
                        ElseIf Not Char.IsLetterOrDigit(c) And pos = formula.Length - 1 Then
                            If bGetVariable Then
                                iVarLength = pos - iVarStart
                                Dim strVar As String
                                ' Example: in "x*?ab)" the '?' is at 2 and the ')' at 5, so the
                                ' length is 3 and Substring(3, 2) gives "ab".
                                strVar = formula.Substring(iVarStart + 1, iVarLength - 1)
                                lstSequences.Add(strVar)
                                bGetVariable = False
                            End If
                        ElseIf Char.IsLetterOrDigit(c) And pos = formula.Length - 1 Then
                            If bGetVariable Then
                                iVarLength = pos - iVarStart - 1
                                Dim strVar As String
                                ' Example: in "?ab" the 'b' is at 2, so the length is 1 and
                                ' Substring(1, 2) gives "ab".
                                strVar = formula.Substring(iVarStart + 1, iVarLength + 1)
                                lstSequences.Add(strVar)
                                bGetVariable = False
                            End If
                        ElseIf Not Char.IsLetterOrDigit(c) And pos <> formula.Length - 1 Then
                            If bGetVariable Then
                                iVarLength = pos - iVarStart - 1
                                Dim strVar As String
                                ' Example: in "?ab+1" the '+' is at 3, so the length is 2 and
                                ' Substring(1, 2) gives "ab". A '?' followed at once by a
                                ' delimiter, as in "?+1", adds an empty string.
                                strVar = formula.Substring(iVarStart + 1, iVarLength)
                                lstSequences.Add(strVar)
                                bGetVariable = False
                            End If
                        End If
                    End If

                    pos = pos + 1
                Next
                Return lstSequences
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Performs a linear search for an exact match using the = operator and stops at the first
        ''' hit. An empty list gives False.
        ''' </summary>
        Public Shared Function ExistsVariable(ByVal variables As ArrayList, ByVal variable As String) As Boolean
            Try
                Dim bExists As Boolean = False
                For Each var As String In variables
                    If var = variable Then
                        bExists = True
                        Exit For
                    End If
                Next
                If variables.Count = 0 Then
                    bExists = False
                End If
                Return bExists
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function
        ''' <summary>
        ''' Applies two rules. First, the character must be a letter, a digit, a bracket, a
        ''' parenthesis, one of ^ + - * /, or any Unicode punctuation, so '.', '{' and '?' pass.
        ''' Second, index 0 may hold only a letter, digit, '[' or '(', and the last index only a
        ''' letter, digit, ']' or ')'. A space fails the first rule. The last-index test comes
        ''' first, so a one-character formula is judged by that rule alone. For example, "a+" fails
        ''' at index 1.
        ''' </summary>
        Private Shared Function CheckValidityOfChar(ByVal formula As String, ByVal c As Char, ByVal pos As Integer) As Boolean
            Try
                Dim isValid As Boolean = True
                If Char.IsLetter(c) Or Char.IsDigit(c) Or c = "[" Or c = "]" Or c = "(" Or c = ")" Or c = "^" Or c = "+" Or c = "-" Or c = "*" Or c = "/" Or Char.IsPunctuation(c) Then
                    isValid = True
                Else
                    isValid = False
                End If


                If pos = formula.Length - 1 And isValid Then
                    If Char.IsLetter(c) Or Char.IsDigit(c) Or c = "]" Or c = ")" Then
                        isValid = True
                    Else
                        isValid = False
                    End If
                ElseIf pos = 0 And isValid Then
                    If Char.IsLetter(c) Or Char.IsDigit(c) Or c = "[" Or c = "(" Then
                        isValid = True
                    Else
                        isValid = False
                    End If
                End If
                Return isValid
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Keeps only letters and digits, in their original order, so "[Sales Amt]" becomes
        ''' "SalesAmt". Text that contains none of them gives an empty string.
        ''' </summary>
        Public Shared Function GetValidVariable(ByVal variable As String) As String
            Dim c As CharEnumerator
            Dim sb As New System.Text.StringBuilder
            Try


                c = variable.GetEnumerator

                While c.MoveNext
                    If Char.IsLetterOrDigit(c.Current) Then
                        sb.Append(c.Current)
                    End If
                End While
                Return sb.ToString()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function


        ''' <summary>
        ''' Checks a formula by running it rather than by reading it. It builds a fresh OLAPData
        ''' with a Measures dimension on rows, points every variable at the default measure so the
        ''' formula needs no real bindings, adds the formula and asks MDXBuilder for a cellset. Only
        ''' an exception from that call gives False; errors during setup propagate through the outer
        ''' handler. No return type is declared, so the Boolean comes back as Object.
        ''' </summary>
        Public Shared Function IsFunctionValid(ByVal formula As Formula)

            Try
                Dim isValid As Boolean = True
                Dim cellset As ADOMD.Cellset
                Dim data As New OLAPData
                Dim dimension As DimensionContainer
                dimension = data.DimensionList.Add("Measures", "", DimensionContainer.DimensionType.Row)

                Dim variables As ArrayList
                variables = formula.GetVariables()

                Dim s As String = "[Measures].DefaultMember"
                For Each variable As FormulaVariable In variables
                    variable.UniqueName = s
                Next

                data.FormulaList.Add(formula)
                ' The returned cellset is not used. Success means only that the call returned
                ' without throwing.
                Try
                    cellset = MDXBuilder.GETOLAPData(data, False)
                Catch ex As Exception
                    isValid = False
                End Try

                Return isValid
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try


        End Function

        ''' <summary>
        ''' Tells whether the run of letters and digits that contains iPos starts with a letter. It
        ''' walks left to the nearest character that is not a letter or digit, or to index 0, and
        ''' then reads the first character of the run. Example: "x+12a" with iPos 3 stops at '+',
        ''' the run starts with '1', and the result is False. Example: "ab1c" with iPos 2 reaches
        ''' index 0, the run starts with 'a', and the result is True.
        ''' </summary>
        Private Shared Function IsVariableNameValid(ByVal formula As String, ByVal iPos As Integer) As Boolean
            Try
                Dim bIsValid As Boolean = True
                For i As Integer = iPos To 0 Step -1
                    Dim c, c1 As Char
                    c = formula.Substring(i, 1)
                    If Not Char.IsLetterOrDigit(c) Or i = 0 Then


                        If i = 0 And Char.IsLetterOrDigit(c) Then
                            ' Assigning a String to a Char keeps only its first character, so c1
                            ' ends up as the first character of the run.
                            c1 = formula.Substring(i)
                        Else
                            c1 = formula.Substring(i + 1)
                        End If

                        If Char.IsLetter(c1) Then
                            Exit For
                        Else
                            bIsValid = False
                            Exit For
                        End If
                    End If
                Next
                Return bIsValid
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Checks each pair of neighbouring characters, then checks that brackets and parentheses
        ''' balance. On return, pos is -1 when no error was placed, the first index of a failing
        ''' pair, or -2 when the counts do not balance, and errMessage holds the text to show. An
        ''' empty formula runs no checks and returns True. Example: "a+2" returns True. Example:
        ''' "(a+b" passes every pair but leaves '(' open, so it returns False with pos -2.
        ''' </summary>
        Public Shared Function Validate(ByVal formula As String, ByRef pos As Integer, ByRef errMessage As String) As Boolean
            Try
                Dim isValid As Boolean = True
                ' Holds the net count of '[' minus ']' seen so far. A value of exactly 1 means the
                ' scan is inside one bracketed name, which is the only place where spaces and a
                ' closing ']' after a letter are accepted.
                Dim iBracketCountVar As Integer = 0
                Dim iBracketCountLoop As Integer = 0
                Dim iParenthesesCount As Integer = 0
                ' True only for a pair whose first character is '['. Such a pair skips every check
                ' inside the loop.
                Dim bBraceOpened As Boolean = False
                Dim c1, c2 As Char

                pos = -1
                Dim temp As String
                temp = formula
                ' A one-character formula has no pairs for the loop, so it is checked alone here
                ' at index 0, because the loop counter is still 0.
                If temp.Length = 1 Then
                    c1 = temp.Substring(0, 1)
                    If isValid Then
                        isValid = CheckValidityOfChar(temp, c1, iBracketCountLoop)
                        errMessage = "Character " + c1 + " is not valid"
                    End If
                End If
                ' Each pass looks at c1 and the character after it, so the final character is only
                ' ever seen as c2. Its bracket and parenthesis counts are added after the loop.
                For iBracketCountLoop = 0 To temp.Length - 2
                    c1 = temp.Substring(iBracketCountLoop, 1)
                    c2 = temp.Substring(iBracketCountLoop + 1, 1)

                    If c1 = "[" Then
                        bBraceOpened = True
                    Else
                        bBraceOpened = False
                    End If
                    If c1 = "[" Then
                        iBracketCountVar = iBracketCountVar + 1
                    ElseIf c1 = "]" Then
                        iBracketCountVar = iBracketCountVar - 1
                    End If


                    If c1 = "(" Then
                        iParenthesesCount = iParenthesesCount + 1
                    ElseIf c1 = ")" Then
                        iParenthesesCount = iParenthesesCount - 1
                    End If


                    If Not bBraceOpened Then
                        ' Spaces are not passed to CheckValidityOfChar, which rejects them; where
                        ' a space may appear is decided by the ' ' branch below.
                        If isValid And c1 <> " " Then
                            isValid = CheckValidityOfChar(temp, c1, iBracketCountLoop)
                            If Not isValid Then
                                errMessage = "Character " + c1 + " is not valid."
                                pos = iBracketCountLoop
                            End If
                        End If


                        If isValid And c2 <> " " Then
                            isValid = CheckValidityOfChar(temp, c2, iBracketCountLoop + 1)
                            If Not isValid Then
                                errMessage = "Character " + c2 + " is not valid."
                                pos = iBracketCountLoop
                            End If
                        End If

                        ' A letter followed by anything outside this list clears isValid without a
                        ' message. The check at the end of the pass then supplies the index and a
                        ' generic message.
                        If Char.IsLetter(c1) And isValid Then
                            If Not ((Char.IsLetter(c2)) Or Char.IsDigit(c2) Or c2 = ")" Or c2 = "(" Or c2 = "+" Or c2 = "-" Or c2 = "*" Or c2 = " " Or c2 = "]" Or c2 = "^" Or c2 = "/") Then
                                isValid = False
                            End If
                            ' A letter may be followed by a space or ']' only inside exactly one
                            ' level of square brackets. "[Net Sales]" passes, but "Net Sales"
                            ' fails at the 't' before the space.
                            If Not iBracketCountVar = 1 And (c2 = " " Or c2 = "]") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If

                        ElseIf Char.IsDigit(c1) And isValid Then
                            If Not (
                                Char.IsLetterOrDigit(c2) _
                                Or c2 = "+" Or c2 = "-" Or c2 = "*" Or c2 = "/" _
                                Or c2 = " " Or c2 = "^" Or Char.IsPunctuation(c2) _
                                Or c2 = ")" Or c2 = "]") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                            If isValid Then
                                ' A digit followed by a letter is accepted only when their run
                                ' starts with a letter. "x2y" passes, while "2y" fails.
                                If Char.IsLetter(c2) Then
                                    If Not IsVariableNameValid(temp, iBracketCountLoop) Then
                                        isValid = False
                                        If Not isValid Then
                                            errMessage = "Variable name is not valid."
                                            pos = iBracketCountLoop
                                        End If

                                    End If
                                End If
                            End If

                            If Not iBracketCountVar = 1 And (c2 = " " Or c2 = "]") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = "{" Then
                            ' '{' must be followed directly by '['.
                            If Not c2 = "[" Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Next character should be [."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = "}" Then
                            ' No position is set here, so the check at the end of the pass
                            ' replaces this message with the generic pair message.
                            If Not (c2 = "+" Or c2 = "-" Or c2 = "*" Or c2 = "/" Or c2 = ")" Or c2 = ")") Then
                                isValid = False
                                errMessage = "Character " + c2 + " is not valid."
                            End If
                        ElseIf c1 = "[" Then
                            If Not Char.IsLetter(c2) Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = "]" Then
                            ' After ']' only ')', an operator or '.' may come; the '.' lets a
                            ' bracketed name take a dotted suffix.
                            If Not (c2 = ")" Or c2 = "+" Or c2 = "-" Or c2 = "." Or c2 = "*" Or c2 = "/" Or c2 = "^") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = "(" Then
                            If Not (Char.IsLetterOrDigit(c2) Or c2 = "[") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = ")" Then
                            If Not (c2 = ")" Or c2 = "+" Or c2 = "-" Or c2 = "*" Or c2 = "/" Or c2 = "^" Or c2 = "]") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                            If Not iBracketCountVar = 1 And c2 = "]" Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c2 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = "+" Or c1 = "-" Or c1 = "*" Or c1 = "/" Or c1 = "^" Then
                            ' An operator must be followed by the start of an operand: a letter, a
                            ' digit, '[' or '('. So "a+-b" and "a+)" both fail here.
                            If Not (Char.IsLetterOrDigit(c2) Or c2 = "[" Or c2 = "(") Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c1 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                        ElseIf c1 = " " Then
                            If Not Char.IsLetterOrDigit(c2) Then
                                isValid = False
                                If Not isValid Then
                                    errMessage = "Character " + c1 + " is not valid."
                                    pos = iBracketCountLoop
                                End If
                            End If
                            If Not iBracketCountVar = 1 Then
                                isValid = False
                            End If
                        End If

                        ' Branches that clear isValid without placing the error leave pos at -1.
                        ' This step fills in the index and a message naming both characters.
                        If Not isValid And pos = -1 Then
                            pos = iBracketCountLoop
                            errMessage = "Character " + c1 + " cannot be followed by character " + c2
                        End If
                    End If
                Next
                ' The loop counted only c1, so the final character, still held in c2, is counted
                ' here. For a one-character formula c2 is still the null Char and changes nothing.
                If c2 = "[" Then
                    iBracketCountVar = iBracketCountVar + 1
                ElseIf c2 = "]" Then
                    iBracketCountVar = iBracketCountVar - 1
                End If


                If c2 = "(" Then
                    iParenthesesCount = iParenthesesCount + 1
                ElseIf c2 = ")" Then
                    iParenthesesCount = iParenthesesCount - 1
                End If

                ' Unbalanced counts always make the result False and set pos to -2, even after a
                ' pair error. The count message replaces errMessage only when no pair error was
                ' placed, and the parentheses message wins when both counts are off.
                If Not iBracketCountVar = 0 Or Not iParenthesesCount = 0 Then
                    isValid = False
                    If Not iBracketCountVar = 0 And pos = -1 Then
                        errMessage = "The number of braces are not correct"
                    End If

                    If Not iParenthesesCount = 0 And pos = -1 Then
                        errMessage = "The number of parentheses are not correct"
                    End If

                    pos = -2
                End If
                Return isValid
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

    End Class

End Namespace
