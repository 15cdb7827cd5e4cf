' Reads and writes the application's settings in an XML document obtained through
' IsolatedStorageHelper, with every element kept under XML/appSettings. Simple settings are single
' elements whose text the typed shared properties parse into Boolean, Double, Integer or String
' through GetValue and SetValue. Project and server lists are child elements of Projects and
' Servers, and a Server element may also hold one Connection element with saved connection fields.
' Each public member gets the document from GetXMLDocument, changes it and writes it back with
' SaveXMLDocument, so every change is stored by the call that makes it.
Imports System.Collections
Imports System.Xml

Imports Brinolin.OLAP.Constants
Imports Brinolin.OLAP.Data
''' <summary>
''' Class to fetch application values
''' </summary>
''' <remarks>
''' It should be usefull to get and save application setting
''' to and from the xml-settings file
''' </remarks>
Public Class AppSettings

#Region " Properties"
    ''' <summary>
    ''' Show or hide helper dialog
    ''' It holds the information whether to show the helper or not
    ''' </summary>
    Public Shared Property ShowHelper() As Boolean
        Get
            ' Boolean.Parse accepts only True or False, in any case and with surrounding spaces;
            ' any other text raises a FormatException that this getter does not catch. The setter
            ' writes Value.ToString(), which gives exactly those words, so a value set here reads
            ' back.
            Return Boolean.Parse(GetValue("ShowHelper"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("ShowHelper", Value.ToString())
        End Set
    End Property


    Public Shared Property LayoutManagerHeight() As Double
        Get
            ' The stored text goes through ClientHelper.ParseDouble with NumberStyles.Float, while
            ' the setter writes Double.ToString() in the current culture, so the element holds
            ' that culture's decimal separator.
            Dim n As Double = Brinolin.GUI.Controls.ClientHelper.ParseDouble(GetValue("LayoutManagerHeight"), System.Globalization.NumberStyles.Float)
            Return n

        End Get
        Set(ByVal Value As Double)
            SetValue("LayoutManagerHeight", Value.ToString())
        End Set
    End Property

    Public Shared Property ReportAreaBackgroundImage() As String
        Get
            ' The text is returned unchanged, so an empty element gives an empty string; only a
            ' missing element makes GetValue throw.
            Dim s As String = GetValue("ReportAreaBackgroundImage")
            Return s

        End Get
        Set(ByVal Value As String)
            SetValue("ReportAreaBackgroundImage", Value)
        End Set
    End Property

    Public Shared Property DimensionManagerHeight() As Double
        Get
            Dim n As Double = Brinolin.GUI.Controls.ClientHelper.ParseDouble(GetValue("DimensionManagerHeight"), System.Globalization.NumberStyles.Float)
            Return n
        End Get
        Set(ByVal Value As Double)
            SetValue("DimensionManagerHeight", Value.ToString())
        End Set
    End Property

    Public Shared Property Autosave() As Boolean
        Get
            Return Boolean.Parse(GetValue("Autosave"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("Autosave", Value.ToString())
        End Set
    End Property

    Public Shared Property AutosaveMin() As Integer
        Get
            ' Integer.Parse throws on empty or non-numeric text; the setter stores
            ' Integer.ToString(), which parses back.
            Return Integer.Parse(GetValue("AutosaveMin"))
        End Get
        Set(ByVal Value As Integer)
            SetValue("AutosaveMin", Value.ToString())
        End Set
    End Property

    Public Shared Property AutoExecute() As Boolean
        Get
            Return Boolean.Parse(GetValue("AutoExecute"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("AutoExecute", Value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Show or hide the status bar
    ''' </summary>
    Public Shared Property ShowStatusBar() As Boolean
        Get
            ' The element is named Statusbar, not ShowStatusBar, so the XML must hold Statusbar
            ' for this getter to succeed.
            Return Boolean.Parse(GetValue("Statusbar"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("Statusbar", Value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Show or hide the toolbar
    ''' </summary>
    Public Shared Property ShowToolbar() As Boolean
        Get
            ' Reads the Toolbar element, not one named ShowToolbar.
            Return Boolean.Parse(GetValue("Toolbar"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("Toolbar", Value.ToString())
        End Set
    End Property

    Public Shared Property HasBeenStarted() As Boolean
        Get
            Return Boolean.Parse(GetValue("HasBeenStarted"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("HasBeenStarted", Value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Stores conn under the Server element whose Name attribute equals server. If there is no such
    ''' element, nothing is written and no error is raised, so AddOlapServer must have added that
    ''' name first. The function never assigns a result, so callers receive Nothing.
    ''' </summary>
    Public Shared Function SetConnectionObject(ByVal server As String, ByVal conn As Connection) As Object
        Try
            Dim existingNode As XmlNode
            Dim doc As XmlDocument = GetXMLDocument()
            ' Here the name sits in a single-quoted XPath literal, unlike the double-quoted
            ' literals used by AddOlapServer and RemoveOlapServer.
            Dim node As XmlNode = doc.SelectSingleNode("XML/appSettings/Servers/Server[@Name='" + server + "']")
            If Not node Is Nothing Then
                existingNode = node.SelectSingleNode("./Connection")
                If Not existingNode Is Nothing Then
                    ' The old Connection is dropped before a new one is built, so the stored
                    ' connection is fully replaced instead of merged and the server never holds
                    ' two Connection children.
                    node.RemoveChild(existingNode)
                End If

                existingNode = doc.CreateElement("Connection")
                node.AppendChild(existingNode)

                Dim newNode As XmlNode = doc.CreateElement("ConnType")
                ' Nine child elements are written in a fixed order; GetConnectionObject looks each
                ' one up by name, so it does not depend on that order.
                newNode.InnerText = conn.ConnType.ToString
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("Server")
                newNode.InnerText = conn.Server
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("LocalCube")
                newNode.InnerText = conn.LocalCube
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("IntegratedSecurity")
                newNode.InnerText = conn.IntegratedSecurity.ToString
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("URL")
                newNode.InnerText = conn.Url
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("UserName")
                newNode.InnerText = conn.UserName
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("Password")
                newNode.InnerText = conn.Password
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("Provider")
                newNode.InnerText = conn.Provider
                existingNode.AppendChild(newNode)

                newNode = doc.CreateElement("ConnectionString")
                newNode.InnerText = conn.ConnectionString
                existingNode.AppendChild(newNode)

                ' The save sits inside the If, so an unknown server leaves storage untouched.
                SaveXMLDocument(doc)

            End If

        Catch ex As Exception
            ' Any failure is rethrown with the same message and the original exception as its
            ' inner exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a Connection from the stored child elements. Returns Nothing when the server or its
    ''' Connection element is absent. A child missing from the XML leaves the matching property at
    ''' whatever the Connection constructor set.
    ''' </summary>
    Public Shared Function GetConnectionObject(ByVal server As String) As Connection
        Try
            Dim conn As Connection
            Dim doc As XmlDocument = GetXMLDocument()
            Dim node As XmlNode = doc.SelectSingleNode("XML/appSettings/Servers/Server[@Name='" + server + "']")
            If Not node Is Nothing Then
                Dim existingNode As XmlNode = node.SelectSingleNode("./Connection")
                If Not existingNode Is Nothing Then
                    conn = New Connection()
                    Dim key As XmlNode = existingNode.SelectSingleNode("./ConnType")
                    If Not key Is Nothing Then
                        ' Enum.Parse throws if the ConnType text names no ConnectionType member;
                        ' that failure surfaces as the Exception rethrown below.
                        conn.ConnType = CType(System.Enum.Parse(GetType(Brinolin.OLAP.Data.Connection.ConnectionType), key.InnerText), Brinolin.OLAP.Data.Connection.ConnectionType)
                    End If

                    key = existingNode.SelectSingleNode("./Server")
                    If Not key Is Nothing Then
                        conn.Server = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./LocalCube")
                    If Not key Is Nothing Then
                        conn.LocalCube = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./IntegratedSecurity")
                    If Not key Is Nothing Then
                        conn.IntegratedSecurity = Boolean.Parse(key.InnerText)
                    End If

                    key = existingNode.SelectSingleNode("./URL")
                    If Not key Is Nothing Then
                        conn.Url = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./UserName")
                    If Not key Is Nothing Then
                        conn.UserName = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./Password")
                    If Not key Is Nothing Then
                        conn.Password = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./Provider")
                    If Not key Is Nothing Then
                        conn.Provider = key.InnerText
                    End If

                    key = existingNode.SelectSingleNode("./ConnectionString")
                    If Not key Is Nothing Then
                        conn.ConnectionString = key.InnerText
                    End If
                End If
            End If
            Return conn
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Show or hide the OLAP browser
    ''' </summary>
    Public Shared Property OLAPBrowser() As Boolean
        Get
            Return Boolean.Parse(GetValue("OLAPBrowser"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("OLAPBrowser", Value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Show or hide the tools
    ''' </summary>
    Public Shared Property Tools() As Boolean
        Get
            Return Boolean.Parse(GetValue("Tools"))
        End Get
        Set(ByVal Value As Boolean)
            SetValue("Tools", Value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' Gets the names of the stored OLAP servers
    ''' </summary>
    Public Shared ReadOnly Property GetOlapServers() As ArrayList
        Get
            Dim arr As New ArrayList()
            ' Returns the Name attribute of every Server element in document order; with no Server
            ' elements the list is empty.
            Dim servers As XmlNodeList = GetXMLDocument.SelectNodes("XML/appSettings/Servers/Server")
            For Each server As XmlNode In servers
                Dim attr As XmlAttribute = server.Attributes.GetNamedItem("Name")
                arr.Add(attr.InnerText)
            Next
            Return arr
        End Get
    End Property
#End Region

#Region " Public Xml-Methods"

    Public Shared ReadOnly Property GetProjectList() As ArrayList
        Get
            ' Names come back in document order, and AddProject appends at the end, so index 0 is
            ' the entry added longest ago.
            Return GetValueList("Projects", "Project")
        End Get
    End Property

    ''' <summary>
    ''' Removing a name that is not in the list changes nothing, because RemoveListValue checks for
    ''' it first.
    ''' </summary>
    Public Shared Sub RemoveProject(ByVal project As String)
        Try
            RemoveListValue("Projects", "Project", project)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps a list of at most five recent projects, with the newest last.
    ''' </summary>
    Public Shared Sub AddProject(ByVal project As String)
        Try
            Dim list As ArrayList = GetProjectList
            ' With five names already present, the first is dropped before anything else. Example:
            ' with A,B,C,D,E, adding C removes A, then removes C, then appends C, giving B,D,E,C;
            ' adding F to the same starting list gives B,C,D,E,F.
            If list.Count >= 5 Then
                Dim p As String = CType(list(0), String)
                RemoveProject(p)
            End If
            ' AddListValue skips values already present, so removing the name first is what moves
            ' an existing entry to the end.
            RemoveProject(project)
            AddListValue("Projects", "Project", project)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a Server element with this Name under Servers when none exists. If one exists, its
    ''' Name is set to the same text, so nothing changes, but the document is still saved. If the
    ''' Servers element is missing, AppendChild fails and the caller gets an ApplicationException.
    ''' </summary>
    Public Shared Sub AddOlapServer(ByVal server As String)
        Try
            Dim value As XmlAttribute
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim serverNode As XmlNode

            Dim serversRootNode As XmlNode = oDoc.SelectSingleNode("XML/appSettings/Servers")
            serverNode = oDoc.SelectSingleNode("XML/appSettings/Servers/Server[@Name=""" + server + """]")

            If serverNode Is Nothing Then
                serverNode = oDoc.CreateElement("Server")
                value = oDoc.CreateAttribute("Name")
                serversRootNode.AppendChild(serverNode)
                serverNode.Attributes.Append(value)
            Else
                value = CType(serverNode.Attributes.GetNamedItem("Name"), XmlAttribute)
            End If
            value.InnerText = server
            SaveXMLDocument(oDoc)
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removing the Server element also removes any Connection that SetConnectionObject stored
    ''' under it; nothing is saved when the name is not found.
    ''' </summary>
    Public Shared Sub RemoveOlapServer(ByVal server As String)
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim node As XmlNode = oDoc.SelectSingleNode("XML/appSettings/Servers/Server[@Name=""" + server + """]")
            If Not node Is Nothing Then
                node.ParentNode.RemoveChild(node)
                SaveXMLDocument(oDoc)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ExistsListKey and GetKey find the value separately: the first compares text in a loop, the
    ''' second uses XPath. Only the first matching element is removed, so a repeated value would
    ''' keep its other copies.
    ''' </summary>
    Private Shared Sub RemoveListValue(ByVal listKey As String, ByVal key As String, ByVal value As String)
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim exists As Boolean = ExistsListKey(listKey, key, value)
            If exists Then
                Dim rootNode As XmlNode = oDoc.SelectSingleNode("XML/appSettings/" + listKey)
                Dim node As XmlNode = GetKey(oDoc, listKey, key, value)
                If Not node Is Nothing Then
                    rootNode.RemoveChild(node)
                End If

                SaveXMLDocument(oDoc)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Appends a key element with value as its text under the listKey element and returns the new
    ''' element, or Nothing when ExistsKey finds the value already present.
    ''' </summary>
    Private Shared Function AddListValue(ByVal listKey As String, ByVal key As String, ByVal value As String) As XmlNode
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            ' A value already present is not added again, so the list holds no duplicates. The
            ' value is placed in a double-quoted XPath literal.
            Dim exists As Boolean = ExistsKey(listKey, key, value)
            If Not exists Then
                Dim makeNode As XmlNode
                Dim nodeKey As XmlNode
                nodeKey = oDoc.CreateNode(XmlNodeType.Element, key, Nothing)
                nodeKey.InnerText = value
                ' If the listKey element is absent, SelectSingleNode gives Nothing and AppendChild
                ' then fails.
                makeNode = oDoc.SelectSingleNode("XML/appSettings/" + listKey)
                makeNode.AppendChild(nodeKey)
                SaveXMLDocument(oDoc)
                Return nodeKey
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Changes made to the returned document reach storage only when it is passed to
    ''' SaveXMLDocument.
    ''' </summary>
    Private Shared Function GetXMLDocument() As XmlDocument
        Try
            Dim oDoc As XmlDocument = IsolatedStorageHelper.GetFile(IsolatedStorageHelper.FileType.appSettings)
            Return oDoc
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Sub SaveXMLDocument(ByVal doc As XmlDocument)
        Try
            IsolatedStorageHelper.SaveFile(IsolatedStorageHelper.FileType.appSettings, doc)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first key element under listKey whose text equals value, or Nothing if there is
    ''' none.
    ''' </summary>
    Private Shared Function GetKey(ByVal doc As XmlDocument, ByVal listKey As String, ByVal key As String, ByVal value As String) As XmlNode
        Dim values As New ArrayList
        Dim containsKey As Boolean = False
        Try

            ' The value is placed in a double-quoted XPath literal, as in ExistsKey.
            Dim oKey As XmlNode = doc.SelectSingleNode("XML/appSettings/" + listKey + "/" + key + "[.=""" + value + """]")
            If Not oKey Is Nothing Then
                Return oKey
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Function ExistsKey(ByVal listKey As String, ByVal key As String, ByVal value As String) As Boolean
        Dim values As New ArrayList
        Dim containsKey As Boolean = False
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            ' This XPath selects the listKey element itself when at least one of its key children
            ' has that text, so a single match is enough for True.
            Dim oKey As XmlNode = oDoc.SelectSingleNode("XML/appSettings/" + listKey + "[" + key + "=""" + value + """]")
            If Not oKey Is Nothing Then
                containsKey = True
            End If
            Return containsKey
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Function ExistsListKey(ByVal listKey As String, ByVal key As String, ByVal value As String) As Boolean
        Dim values As New ArrayList
        Dim containsKey As Boolean = False
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim oKeyList As XmlNodeList = oDoc.SelectNodes("XML/appSettings/" + listKey + "/" + key)
            For Each oKey As XmlNode In oKeyList
                ' Uses VB string equality with no trimming; the loop continues after a match, but
                ' the result stays True.
                If oKey.InnerText = value Then
                    containsKey = True
                End If
            Next

            Return containsKey
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Private Shared Function GetValueList(ByVal listKey As String, ByVal key As String) As ArrayList
        Dim values As New ArrayList
        Try
            Dim oKey As XmlNode
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim oKeyList As XmlNodeList
            oKeyList = oDoc.SelectNodes("XML/appSettings/" + listKey + "/" + key)
            For Each oKey In oKeyList
                values.Add(oKey.InnerText)
            Next
            Return values
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of the element named key directly under XML/appSettings. A missing element
    ''' gives Nothing from SelectSingleNode, so reading InnerText fails and the caller gets an
    ''' ApplicationException; every getter above therefore needs its element to exist.
    ''' </summary>
    Private Shared Function GetValue(ByVal key) As String

        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim oKey As XmlNode = oDoc.SelectSingleNode("XML/appSettings/" & key)
            Return oKey.InnerText
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the text of an existing element and saves. A missing element is skipped without
    ''' saving or any error, so a setter cannot create a new setting. No result is ever assigned, so
    ''' callers get Nothing.
    ''' </summary>
    Private Shared Function SetValue(ByVal key As String, ByVal value As String) As XmlAttribute
        Try
            Dim oDoc As XmlDocument = GetXMLDocument()
            Dim oSetting As XmlNode = oDoc.SelectSingleNode("XML/appSettings/" + key)
            If Not oSetting Is Nothing Then
                oSetting.InnerText = value
                SaveXMLDocument(oDoc)
            End If
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function
#End Region

End Class
