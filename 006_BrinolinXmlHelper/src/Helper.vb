' Shared helpers that build and annotate a small XML document describing method calls and their
' parameters. DefaultDom supplies the starting text with an empty container under an XML root. The
' caller loads that text, then nests elements with AppendMethodNode or AppendObjectNode,
' AppendParamsNode, AppendParameterNode, AppendNode and AppendAttribute. Later,
' AppendLogicAttribute adds size and datatype to a named Parameter, GetDescription reads the
' Params description back, and AppendDataSetToXML grafts a separate result document two levels
' above a Params node. Every builder creates nodes through the parent's OwnerDocument, so new
' nodes can be appended without importing.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Net.Mail


''' <summary>
''' Every member is Shared and no fields exist, so calls share only the XmlDocument instances passed
''' in.
''' </summary>
Public Class Helper

#Region "Enumerations"

    Public Enum LogType
        Information = 0
        Warning = 1
        Exception = 2
    End Enum

    ''' <summary>
    ''' Selects which empty container element DefaultDom places inside the XML root; General gets
    ''' none.
    ''' </summary>
    Public Enum DomType
        OLAP = 0
        DataServer = 1
        General = 2
        View = 3
        Formula = 4
        ExpandedMember = 5
        Tuple = 6
        Notification = 7
    End Enum

#End Region

#Region "XML Helpers"

    ''' <summary>
    ''' Reads the Description attribute written by AppendParamsNode; a missing node or attribute
    ''' raises ArgumentNullException, which the handler below rethrows as a plain Exception carrying
    ''' only its message.
    ''' </summary>
    Public Shared Function GetDescription(ByRef oParamsNode As XmlNode) As String
        Try
            Dim oAttr As XmlAttribute

            If oParamsNode Is Nothing Then
                Throw New ArgumentNullException("oParamsNode")
            End If

            ' GetNamedItem returns Nothing rather than throwing when the attribute is absent,
            ' which is why the next test is needed.
            oAttr = oParamsNode.Attributes.GetNamedItem("Description")

            If oAttr IsNot Nothing Then
                Return oAttr.InnerText
            Else

                Throw New ArgumentNullException("oAttr")
            End If

        Catch ex As Exception
            ' Rewrapping discards the original exception type, so callers can only catch
            ' Exception.
            Throw New Exception(ex.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try


    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Appends the result document to the method node above the given Params node
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub AppendDataSetToXML(ByRef oResultDoc As XmlDocument, ByRef oParamsNode As XmlNode, ByVal sDesc As String)
        Try
            Dim oResultHolderDoc As XmlDocument
            Dim oMethodNode As XmlNode
            If oResultDoc Is Nothing Then
                Throw New ArgumentNullException("oResultDoc")
            End If

            If oParamsNode Is Nothing Then
                Throw New ArgumentNullException("oParamsNode")
            End If

            If oParamsNode.ParentNode Is Nothing Then
                Throw New ArgumentOutOfRangeException("oparamsNode.ParentNode")
            End If

            ' The method node is taken as the grandparent of Params, so the caller must have
            ' nested Params one element below the Method or Object node, e.g. Method > Params is
            ' not enough and yields a node one level too high.
            oMethodNode = oParamsNode.ParentNode.ParentNode

            If oMethodNode Is Nothing Then
                Throw New ArgumentOutOfRangeException("oMethodNode")
            End If

            oResultHolderDoc = oParamsNode.OwnerDocument
            sDesc = "@" + sDesc

            Dim oParentNode As XmlNode

            ' The result root belongs to a different XmlDocument, and appending it directly would
            ' throw. ImportNode with deep=True copies the whole subtree into the holder document
            ' first. The copy is then appended as the last child of the method node, leaving the
            ' original result document unchanged.
            oParentNode = oResultHolderDoc.ImportNode(oResultDoc.DocumentElement, True)
            oMethodNode.AppendChild(oParentNode)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Given the params node appends the size and datatype attributes to the named parameter.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub AppendLogicAttribute(ByRef oParamsNode As XmlNode, ByVal sParamName As String, _
                                            ByVal sSize As String, ByVal SQLDataType As SqlDbType)
        Try
            Dim oParamNode As XmlNode
            Dim oAttr As XmlAttribute
            Dim oAttr1 As XmlAttribute
            Dim oXMLDoc As XmlDocument

            ' Both attributes are created before the lookup; if no Parameter matches, they are
            ' simply discarded and the node is left untouched.
            oXMLDoc = oParamsNode.OwnerDocument
            oAttr = oXMLDoc.CreateAttribute("size")
            oAttr1 = oXMLDoc.CreateAttribute("datatype")

            ' Matches only direct Parameter children whose name attribute equals sParamName, i.e.
            ' nodes made by AppendParameterNode. The name is spliced between double quotes, so it
            ' must not itself contain one or the XPath will not parse.
            oParamNode = oParamsNode.SelectSingleNode("./Parameter[@name=""" + sParamName + """]")

            If Not oParamNode Is Nothing Then
                ' assign text to the attribute
                oAttr.Value = sSize
                ' Appending an attribute whose name already exists replaces the old one, so
                ' calling this twice for a parameter updates size and datatype rather than
                ' duplicating them.
                oParamNode.Attributes.Append(oAttr)
                ' Stores the enum member name, e.g. SqlDbType.VarChar becomes "VarChar", not its
                ' numeric value.
                oAttr1.Value = SQLDataType.ToString()
                oParamNode.Attributes.Append(oAttr1)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Default XML document for the given type
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Function DefaultDom(ByVal enmDomType As DomType) As String
        ' Returns XML text rather than a document, so the caller must load it, e.g. via
        ' XmlDocument.LoadXml. Each of the eight DomType values produces a root named XML. For
        ' example, DomType.Tuple gives an XML root containing an empty Tuples element, and General
        ' gives an empty XML root.
        Try
            Dim sDataString As String
            If enmDomType = DomType.DataServer Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Methods></Methods>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.OLAP Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Objects></Objects>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.General Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "</XML>"
            ElseIf enmDomType = DomType.View Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Views></Views>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.Formula Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Formulas></Formulas>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.ExpandedMember Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<ExpandedMembers></ExpandedMembers>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.Tuple Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Tuples></Tuples>" + _
                                "</XML>"
            ElseIf enmDomType = DomType.Notification Then
                sDataString = "<?xml version=""1.0"" encoding=""utf-8"" ?>" + _
                                "<XML>" + _
                                    "<Notifications></Notifications>" + _
                                "</XML>"
            End If
            Return sDataString
        Catch ex As Exception
            ' A failure here surfaces as an Exception with no message or inner exception.
            Throw New Exception
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Append Method Node
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Function AppendMethodNode(ByRef oParentNode As XmlNode, ByVal sUniqueName As String) As XmlNode
        Try
            Dim oXmlDoc As XmlDocument
            Dim oMethodNode As XmlNode
            Dim oAttr As XmlAttribute

            ' The new element is created from the parent's own document so it can be appended
            ' without an import step.
            oXmlDoc = oParentNode.OwnerDocument
            oMethodNode = oXmlDoc.CreateElement("Method")
            oParentNode.AppendChild(oMethodNode)
            oAttr = oXmlDoc.CreateAttribute("UniqueName")
            oAttr.Value = sUniqueName
            oMethodNode.Attributes.Append(oAttr)
            ' Assigning to the function name sets the return value, so the caller receives the new
            ' Method element to pass on as the parent of AppendParamsNode.
            AppendMethodNode = oMethodNode
        Catch ex As Exception
            Throw New Exception()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as AppendMethodNode but creates an Object element tagged with a Type attribute
    ''' instead of UniqueName.
    ''' </summary>
    Public Shared Function AppendObjectNode(ByRef oParentNode As XmlNode, ByVal sType As String) As XmlNode
        Try
            Dim oXmlDoc As XmlDocument
            Dim oObjectNode As XmlNode
            Dim oAttr As XmlAttribute

            oXmlDoc = oParentNode.OwnerDocument
            oObjectNode = oXmlDoc.CreateElement("Object")
            oParentNode.AppendChild(oObjectNode)
            oAttr = oXmlDoc.CreateAttribute("Type")
            oAttr.Value = sType
            oObjectNode.Attributes.Append(oAttr)
            AppendObjectNode = oObjectNode
        Catch ex As Exception
            Throw New Exception()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Append Params Node
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Function AppendParamsNode(ByVal oParentNode As XmlNode, ByVal sDesc As String, ByVal sTag As String) As XmlNode
        Try
            Dim oXmlDoc As XmlDocument
            Dim oParamNode As XmlNode
            Dim oAttr As XmlAttribute

            ' Params is appended before its attributes are set; order does not matter here because
            ' XmlNode attributes can be added after insertion.
            oXmlDoc = oParentNode.OwnerDocument
            oParamNode = oXmlDoc.CreateElement("Params")
            oParentNode.AppendChild(oParamNode)
            oAttr = oXmlDoc.CreateAttribute("Description")
            oAttr.Value = sDesc
            oParamNode.Attributes.Append(oAttr)
            ' The variable is reused for a second, separate attribute, so Description and Tag are
            ' distinct attributes on the same Params element.
            oAttr = oXmlDoc.CreateAttribute("Tag")
            oAttr.Value = sTag
            oParamNode.Attributes.Append(oAttr)
            AppendParamsNode = oParamNode
        Catch ex As Exception
            Throw New Exception()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Append Parameter Node
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Function AppendParameterNode(ByRef oParentNode As XmlNode, _
                    ByVal sName As String, ByVal sValue As String) As XmlNode
        Try
            Dim oXmlDoc As XmlDocument
            Dim oParamNode As XmlNode
            Dim oAttr As XmlAttribute

            oXmlDoc = oParentNode.OwnerDocument
            oParamNode = oXmlDoc.CreateElement("Parameter")
            ' The value becomes the element's text content, so characters such as < are escaped on
            ' output rather than parsed as markup.
            oParamNode.InnerText = sValue
            oParentNode.AppendChild(oParamNode)
            ' The name attribute is the key AppendLogicAttribute searches by; two parameters with
            ' the same name means only the first is annotated there.
            oAttr = oXmlDoc.CreateAttribute("name")
            oAttr.Value = sName
            oParamNode.Attributes.Append(oAttr)
            AppendParameterNode = oParamNode
        Catch ex As Exception
            Throw New Exception()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Append Attributes to the XML Node.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub AppendAttribute(ByRef oNode As XmlNode, ByRef oList As SortedList)
        Try
            Dim oXmlDoc As XmlDocument
            Dim oAttr As XmlAttribute
            Dim sKey As String
            Dim sValue As String
            Dim index As Integer

            ' SortedList enumerates by key order, so attributes are added alphabetically. For
            ' example, {"b":2, "a":1} yields a="1" then b="2". Keys must be valid XML names or
            ' CreateAttribute throws partway through, leaving earlier attributes already added and
            ' the list not cleared.
            oXmlDoc = oNode.OwnerDocument

            For index = 0 To oList.Count - 1
                sKey = Convert.ToString(oList.GetKey(index))
                sValue = Convert.ToString(oList.GetByIndex(index))
                oAttr = oXmlDoc.CreateAttribute(sKey)
                oAttr.InnerText = sValue
                oNode.Attributes.Append(oAttr)
            Next
            ' The caller's list is emptied after a successful pass, so it can be refilled for the
            ' next node but must not be reused expecting its old entries.
            oList.Clear()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Sub

    Public Shared Function AppendNode(ByRef oParentNode As XmlNode, ByVal sName As String, _
                                        Optional ByVal oValue As Object = Nothing) As XmlNode
        Dim oNewNode As XmlNode
        Dim oNodeDoc As XmlDocument
        Try

            oNodeDoc = oParentNode.OwnerDocument
            oNewNode = oNodeDoc.CreateElement(sName)

            ' When no value is passed the element stays empty; otherwise Convert.ToString supplies
            ' the text, e.g. the integer 5 becomes "5".
            If oValue IsNot Nothing Then
                oNewNode.InnerText = Convert.ToString(oValue)
            End If
            ' The element is added as the last child of the parent, so repeated calls keep call
            ' order, and the returned node lets callers nest further children.
            oParentNode.AppendChild(oNewNode)
            Return oNewNode
        Catch ex As Exception
            Throw New Exception()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
        End Try
    End Function

#End Region


End Class
