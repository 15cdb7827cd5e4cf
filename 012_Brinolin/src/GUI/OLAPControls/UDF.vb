' Manages user-defined functions kept in one XmlDocument fetched from isolated storage at
' construction, laid out as a root element XML holding Category elements (Name attribute) that
' hold UDF elements with Name, Formula and Advanced attributes. Lookups go through XPath queries
' built by ExistsCategory and ExistsUDF, and UDF names are searched across all categories, so
' AddUDF keeps them unique by deleting any same-named UDF first. Each edit changes the document in
' memory and raises DocumentChanged with the document as sender and an empty path; nothing in the
' class writes the document back itself. GetVariables parses a stored formula into the identifiers
' and bracketed names it uses.
Imports System.Xml

Namespace GUI.OLAPControls
Public Class UDF
    ''' <summary>
    ''' Raised once per change made through this class, so composite operations such as MoveFunction
    ''' raise it several times.
    ''' </summary>
    Public Event DocumentChanged(ByVal sender As Object, ByVal e As UDFEventArgs)

    ''' <summary>
    ''' The document that every method reads and edits in place; its root must be named XML for the
    ''' XPath queries to match anything.
    ''' </summary>
    Private _docUDFs As XmlDocument
    Private Const csDocumentName As String = "UDF.xml"

    Public Sub New()
        Try
            _docUDFs = IsolatedStorageHelper.GetFile(IsolatedStorageHelper.FileType.UDF)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens the UDF names of all categories into one sorted list; a category without UDF
    ''' children adds nothing.
    ''' </summary>
    Public Function GetFunctions() As ArrayList
        Try
            Dim alResult As New ArrayList
            Dim oNodes As XmlNodeList = _docUDFs.SelectNodes("XML/Category")
            For Each oNode As XmlNode In oNodes
                Dim oFunctions As XmlNodeList = oNode.SelectNodes("UDF")
                For Each oFunction As XmlNode In oFunctions
                    alResult.Add(oFunction.Attributes.GetNamedItem("Name").InnerText)
                Next
            Next
            alResult.Sort()
            Return alResult
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Moves a UDF by reading its values, deleting it and re-adding it under the target, which must
    ''' already exist; an unknown target or unknown UDF leaves the document untouched.
    ''' </summary>
    Public Function MoveFunction(ByVal formula As String, ByVal categoryTo As String)
        Try
            Dim oCategoryTo As XmlNode = ExistsCategory(categoryTo)
            If Not oCategoryTo Is Nothing Then
                'UDF exists?
                Dim oUDF As XmlNode = ExistsUDF(formula)
                If Not oUDF Is Nothing Then
                    ' Formula and Advanced are read before DeleteUDF removes the node they come
                    ' from.
                    Dim sFormula As String = oUDF.Attributes.GetNamedItem("Formula").InnerText
                    ' Advanced is written with Boolean.ToString, so "True" or "False" converts
                    ' back through CBool.
                    Dim bAdvanced As Boolean = CBool(oUDF.Attributes.GetNamedItem("Advanced").InnerText)
                    DeleteUDF(formula)
                    ' The description is empty here, and AddUDF does not store descriptions
                    ' anyway.
                    AddUDF(categoryTo, formula, sFormula, String.Empty, bAdvanced)

                    ' Together with the events from DeleteUDF and AddUDF, one move raises
                    ' DocumentChanged three times.
                    RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Lists one category's UDF names, sorted; for a category that does not exist oCategory is
    ''' Nothing and the call throws.
    ''' </summary>
    Public Function GetFunctions(ByVal category As String) As ArrayList
        Try
            Dim alResult As New ArrayList
            ' The name is placed between double quotes in the XPath, so it must not itself contain
            ' a double quote; the same holds for the other lookups.
            Dim oCategory As XmlNode = _docUDFs.SelectSingleNode("XML/Category[@Name=""" & category & """]")
            Dim oFunctions As XmlNodeList = oCategory.SelectNodes("UDF")
            For Each oFunction As XmlNode In oFunctions
                alResult.Add(oFunction.Attributes.GetNamedItem("Name").InnerText)
            Next
            alResult.Sort()
            Return alResult
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Lists distinct category names, sorted; duplicates can arise through EditCategory, and the
    ''' inner loop skips names already collected, so categories A, B, A give A, B.
    ''' </summary>
    Public Function GetCategories() As ArrayList
        Try
            Dim alResult As New ArrayList
            Dim oCategories As XmlNodeList = _docUDFs.SelectNodes("XML/Category")
            Dim bNewName As Boolean = False
            For Each oCategory As XmlNode In oCategories
                Dim sName As String = oCategory.Attributes.GetNamedItem("Name").InnerText
                For Each sNewName As String In alResult
                    If sName = sNewName Then
                        bNewName = True
                        Exit For
                    End If
                Next
                If Not bNewName Then
                    alResult.Add(sName)
                End If
                ' Reset for the next category; without it every name after the first duplicate
                ' would be dropped too.
                bNewName = False
            Next
            alResult.Sort()
            Return alResult
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first Category whose Name matches exactly, or Nothing; callers use it both as an
    ''' existence test and to get the node.
    ''' </summary>
    Public Function ExistsCategory(ByVal category As String) As XmlNode
        Try
            Dim strSQL As String = "XML/Category[@Name=""" & category & """]"
            Dim item As XmlNode = _docUDFs.SelectSingleNode(strSQL)
            Return item
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Searches the UDFs of every category and returns the first match in document order, or
    ''' Nothing.
    ''' </summary>
    Public Function ExistsUDF(ByVal name As String) As XmlNode
        Try
            Dim strSQL As String = "XML/Category/UDF[@Name=""" & name & """]"
            Dim item As XmlNode = _docUDFs.SelectSingleNode(strSQL)
            Return item
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Counts by building the sorted name list of that category through GetFunctions.
    ''' </summary>
    Public Function UDFCount(ByVal category As String) As Integer
        Try
            Dim alFunctions As ArrayList = GetFunctions(category)
            Return alFunctions.Count
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' An existing category is returned unchanged with no event; otherwise a Category with a Name
    ''' attribute is appended under the root and the event fires.
    ''' </summary>
    Public Function AddCategory(ByVal category As String) As XmlNode
        Try
            Dim attributes As New SortedList
            Dim exists As XmlNode = ExistsCategory(category)
            If exists Is Nothing Then
                Dim oNode As XmlNode = _docUDFs.SelectSingleNode("XML")
                exists = Xml.Helper.Helper.AppendNode(oNode, "Category", Nothing)
                attributes.Add("Name", category)
                Xml.Helper.Helper.AppendAttribute(exists, attributes)
                RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))
            End If
            Return exists
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Sub EditCategory(ByVal currentName As String, ByVal changeTo As String)
        Try
            Dim note As XmlNode = ExistsCategory(currentName)
            If Not note Is Nothing Then
                Dim oNode As XmlAttribute = CType(note.Attributes.GetNamedItem("Name"), XmlAttribute)
                ' Renaming to an existing name leaves two categories that GetCategories lists once.
                oNode.InnerText = changeTo
                RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub DeleteCategory(ByVal category As String)
        Try
            Dim exists As XmlNode = ExistsCategory(category)
            If Not exists Is Nothing Then
                ' Removing the category node also removes every UDF inside it.
                Dim parent As XmlNode = _docUDFs.SelectSingleNode("XML")
                parent.RemoveChild(exists)
                RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the UDF by oldName in any category and rewrites Name, Formula and Advanced in place;
    ''' description is not stored. A missing category gets created, but the node stays under its
    ''' current parent, and an unknown oldName returns Nothing.
    ''' </summary>
    Public Function EditUDF(ByVal category As String, ByVal oldName As String, ByVal newName As String, ByVal formula As String, ByVal description As String, ByVal advanced As Boolean) As XmlNode
        Try
            Dim oNode As XmlAttribute
            Dim udf As XmlNode = ExistsUDF(oldName)
            If Not udf Is Nothing Then
                Dim exists As XmlNode = ExistsCategory(category)
                If exists Is Nothing Then
                    exists = AddCategory(category)
                End If

                oNode = CType(udf.Attributes.GetNamedItem("Name"), XmlAttribute)
                oNode.InnerText = newName
                oNode = CType(udf.Attributes.GetNamedItem("Formula"), XmlAttribute)
                oNode.InnerText = formula
                oNode = CType(udf.Attributes.GetNamedItem("Advanced"), XmlAttribute)
                oNode.InnerText = advanced.ToString
                RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))

                ' Looked up again by the new name; if another UDF already had newName, the first
                ' one in document order is returned, which need not be the edited node.
                udf = ExistsUDF(newName)
                Return udf
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces any UDF of the same name in any category, so adding an existing name under another
    ''' category moves it there; creates the category when missing and appends a UDF with Name,
    ''' Formula and Advanced.
    ''' </summary>
    Public Function AddUDF(ByVal category As String, ByVal name As String, ByVal formula As String, ByVal description As String, ByVal advanced As Boolean) As XmlNode
        Try
            Dim attributes As New SortedList
            Dim udf As XmlNode = ExistsUDF(name)

            'delete if exists
            If Not udf Is Nothing Then
                DeleteUDF(name)
            End If

            'add category if not exists
            Dim cat As XmlNode = ExistsCategory(category)
            If cat Is Nothing Then
                cat = AddCategory(category)
            End If

            Dim exists As XmlNode
            exists = Xml.Helper.Helper.AppendNode(cat, "UDF", Nothing)
            attributes.Add("Name", name)
            attributes.Add("Formula", formula)
            attributes.Add("Advanced", advanced.ToString)
            Xml.Helper.Helper.AppendAttribute(exists, attributes)

            RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))

            ' The old node was deleted above, so this lookup finds the node just appended.
            udf = ExistsUDF(name)
            Return udf

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes the node from whichever category holds it; the category remains even when it becomes
    ''' empty.
    ''' </summary>
    Public Sub DeleteUDF(ByVal name As String)
        Try
            Dim udf As XmlNode = ExistsUDF(name)
            If Not udf Is Nothing Then
                Dim cat As XmlNode = udf.ParentNode
                cat.RemoveChild(udf)
                RaiseEvent DocumentChanged(_docUDFs, New UDFEventArgs(String.Empty))
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search with VB string equality, used to keep the GetVariables result free of
    ''' duplicates.
    ''' </summary>
    Private Function ExistsInList(ByVal item As String, ByVal list As ArrayList) As Boolean
        Try
            Dim found As Boolean = False
            For Each sVariable As String In list
                If sVariable = item Then
                    Found = True
                    Exit For
                End If
            Next
            Return found
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Collects identifiers from the formula: a plain token starts at a letter and runs over
    ''' letters and digits, a bracketed token runs from "[" to the next "]". The result is
    ''' deduplicated and sorted, and an unknown UDF gives an empty list;
    ''' "[Measures].[Sales]*net_rate" yields "[Sales]", "net" and "rate", and function names such as
    ''' f in "f(x)" count as well.
    ''' </summary>
    Public Function GetVariables(ByVal udf As String) As ArrayList
        Try
            GetVariables = New ArrayList
            ' True while any token is being read, whether bracketed or plain.
            Dim InBracket As Boolean = False
            Dim sVariable As String
            Dim i As Integer
            Dim iStart As Integer
            ' Remembers how the current token began, which decides which of the two closing rules
            ' applies.
            Dim chFirstChar As Char

            Dim oNode As XmlNode = ExistsUDF(udf)
            If Not oNode Is Nothing Then
                Dim sFormula As String = oNode.Attributes.GetNamedItem("Formula").InnerText
                For i = 0 To sFormula.Length - 1
                    Dim chChar As Char = CChar(sFormula.Substring(i, 1))
                    If CStr(chFirstChar) = "[" And chChar = "]" And InBracket Then
                        ' A "]" followed by "." closes a qualifier such as "[Measures]" without
                        ' keeping it, so a dotted name contributes only its last bracketed part.
                        If Not i = sFormula.Length - 1 Then
                            If Not sFormula.Substring(i + 1, 1) = "." Then
                                sVariable = sFormula.Substring(iStart, i - iStart + 1)
                                If Not ExistsInList(sVariable, GetVariables) Then GetVariables.Add(sVariable)
                                InBracket = False
                            Else
                                InBracket = False
                            End If
                        Else
                            sVariable = sFormula.Substring(iStart, i - iStart + 1)
                            If Not ExistsInList(sVariable, GetVariables) Then GetVariables.Add(sVariable)
                            InBracket = False
                        End If
                    ElseIf (Not Char.IsLetterOrDigit(chChar) Or i = sFormula.Length - 1) And Not CStr(chFirstChar) = "[" And InBracket Then
                        ' At a last character that is a letter or digit the length gets one more, so
                        ' that character is part of the token.
                        sVariable = sFormula.Substring(iStart, i - iStart + IIf(i = sFormula.Length - 1 And Char.IsLetterOrDigit(chChar), 1, 0))
                        ' In "a+b1" the "+" ends "a" with length 1 - 0 = 1, while "b1" reaches the
                        ' last character and gets 3 - 2 + 1 = 2 characters.
                        If Not ExistsInList(sVariable, GetVariables) Then GetVariables.Add(sVariable)
                        InBracket = False
                    End If
                    ' Runs after the closing checks so the character that ends one token, such as
                    ' the "[" in "a[x]", can start the next; digits never start a token, so "2x"
                    ' yields only "x".
                    If (Char.IsLetter(chChar) Or CStr(chChar) = "[") And Not InBracket Then
                        InBracket = True
                        iStart = i
                        chFirstChar = chChar
                        ' A single letter at the very end has no later pass to close it, so it is
                        ' added here; "a+b" gets its "b" this way.
                        If i = sFormula.Length - 1 And Char.IsLetter(chChar) Then
                            sVariable = CStr(chChar)
                            If Not ExistsInList(sVariable, GetVariables) Then GetVariables.Add(sVariable)
                        End If
                    End If
                Next
            End If

            GetVariables.Sort()
            Return GetVariables

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
