' Stand-in for the Dundas Chart for WinForms library (Dundas.Charting.WinControl), written from how this
' program calls it: saving and loading a chart's settings as XML. The root element is named after the
' chart's class; every public property of the chart's objects becomes an attribute (simple values) or a
' child element (objects, and collections with one element per item). Objects that a derived chart class
' adds and that are marked <Serializable> are written too (with XmlSerializer), but not loaded back.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization

Namespace Dundas.Charting.WinControl

    Public Class ChartSerializer
        Private ReadOnly _chart As Chart

        Friend Sub New(chart As Chart)
            _chart = chart
        End Sub

        ''' <summary>True: attributes and elements that name no property are skipped on Load instead of failing it.</summary>
        Public Property IgnoreUnknownXmlAttributes As Boolean
        ''' <summary>True: data points are neither saved nor loaded, and Load applies the saved collections onto the
        ''' existing items by position without removing any or adding series.</summary>
        Public Property TemplateMode As Boolean
        Public Property SerializableContent As SerializationContent = SerializationContent.All

        Public Sub Save(fileName As String)
            Using fs As New FileStream(fileName, FileMode.Create)
                Save(fs)
            End Using
        End Sub

        Public Sub Save(stream As Stream)
            Using w As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = True, .CloseOutput = False})
                ToXml().Save(w)
            End Using
        End Sub

        Public Sub Save(writer As TextWriter)
            ToXml().Save(writer)
        End Sub

        Public Sub Load(reader As TextReader)
            Dim doc As New XmlDocument
            doc.Load(reader)
            ReadObject(_chart, doc.DocumentElement)
            _chart.Invalidate()
        End Sub

        Private Function ToXml() As XmlDocument
            Dim doc As New XmlDocument
            Dim root As XmlElement = doc.CreateElement(_chart.GetType.Name)
            doc.AppendChild(root)
            WriteObject(_chart, root)
            For Each p As PropertyInfo In _chart.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not (p.DeclaringType.IsSubclassOf(GetType(Chart)) AndAlso p.CanWrite AndAlso p.GetIndexParameters.Length = 0 AndAlso
                        p.PropertyType.IsClass AndAlso p.PropertyType.IsSerializable AndAlso p.PropertyType IsNot GetType(String)) Then Continue For
                Dim v As Object = p.GetValue(_chart, Nothing)
                If v Is Nothing Then Continue For
                Dim sb As New StringBuilder
                Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                    Call New XmlSerializer(p.PropertyType, New XmlRootAttribute(p.Name)).Serialize(w, v)
                End Using
                Dim part As New XmlDocument
                part.LoadXml(sb.ToString)
                root.AppendChild(doc.ImportNode(part.DocumentElement, True))
            Next
            Return doc
        End Function

        ''' <summary>Public readable properties declared by this library's classes, except hidden ones and indexers.</summary>
        Private Shared Function SerializedProps(t As Type) As IEnumerable(Of PropertyInfo)
            Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.DeclaringType.Assembly Is GetType(Chart).Assembly AndAlso
                p.CanRead AndAlso p.GetIndexParameters.Length = 0 AndAlso
                Not p.GetCustomAttributes(GetType(DesignerSerializationVisibilityAttribute), True).Cast(Of DesignerSerializationVisibilityAttribute).Any(Function(a) a.Visibility = DesignerSerializationVisibility.Hidden))
        End Function

        Private Shared Function IsSimple(t As Type) As Boolean
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Color) OrElse t Is GetType(Font) OrElse t Is GetType(Double())
        End Function

        Private Shared Function ItemType(list As IList) As Type
            Dim t As Type = list.GetType
            While Not (t.IsGenericType AndAlso t.GetGenericTypeDefinition Is GetType(Collections.ObjectModel.Collection(Of )))
                t = t.BaseType
            End While
            Return t.GetGenericArguments(0)
        End Function

        Private Shared Function ToText(v As Object) As String
            If TypeOf v Is Double() Then Return String.Join(",", DirectCast(v, Double()).Select(Function(d) d.ToString("R", CultureInfo.InvariantCulture)))
            If TypeOf v Is Double Then Return DirectCast(v, Double).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Single Then Return DirectCast(v, Single).ToString("R", CultureInfo.InvariantCulture)
            Return TypeDescriptor.GetConverter(v.GetType).ConvertToInvariantString(v)
        End Function

        Private Shared Function FromText(s As String, t As Type) As Object
            If t Is GetType(Double()) Then Return s.Split(","c).Select(Function(x) Double.Parse(x, CultureInfo.InvariantCulture)).ToArray
            Return TypeDescriptor.GetConverter(t).ConvertFromInvariantString(s)
        End Function

        Private Sub WriteObject(o As Object, el As XmlElement)
            Dim attrs As DataPointAttributes = TryCast(o, DataPointAttributes)
            For Each p As PropertyInfo In SerializedProps(o.GetType)
                Dim v As Object = p.GetValue(o, Nothing)
                If v Is Nothing Then Continue For
                If IsSimple(p.PropertyType) Then
                    ' A data point writes only the attributes set on it; the rest come from its series.
                    If p.CanWrite AndAlso (attrs Is Nothing OrElse p.DeclaringType IsNot GetType(DataPointAttributes) OrElse attrs.IsSet(p.Name)) Then el.SetAttribute(p.Name, ToText(v))
                ElseIf TypeOf v Is IList Then
                    If TemplateMode AndAlso TypeOf v Is DataPointCollection Then Continue For
                    Dim listEl As XmlElement = CType(el.AppendChild(el.OwnerDocument.CreateElement(p.Name)), XmlElement)
                    For Each item As Object In DirectCast(v, IList)
                        WriteObject(item, CType(listEl.AppendChild(el.OwnerDocument.CreateElement(ItemType(DirectCast(v, IList)).Name)), XmlElement))
                    Next
                Else
                    WriteObject(v, CType(el.AppendChild(el.OwnerDocument.CreateElement(p.Name)), XmlElement))
                End If
            Next
        End Sub

        Private Sub ReadObject(o As Object, el As XmlElement)
            Dim props As Dictionary(Of String, PropertyInfo) = SerializedProps(o.GetType).ToDictionary(Function(p) p.Name)
            For Each a As XmlAttribute In el.Attributes
                Dim p As PropertyInfo = Nothing
                If props.TryGetValue(a.Name, p) AndAlso p.CanWrite AndAlso IsSimple(p.PropertyType) Then
                    p.SetValue(o, FromText(a.Value, p.PropertyType), Nothing)
                ElseIf Not IgnoreUnknownXmlAttributes Then
                    Throw New XmlException("Unknown attribute '" & a.Name & "' of element '" & el.Name & "'.")
                End If
            Next
            For Each c As XmlElement In el.ChildNodes.OfType(Of XmlElement)()
                Dim p As PropertyInfo = Nothing
                If Not props.TryGetValue(c.Name, p) OrElse IsSimple(p.PropertyType) Then
                    If IgnoreUnknownXmlAttributes Then Continue For
                    Throw New XmlException("Unknown element '" & c.Name & "' in element '" & el.Name & "'.")
                End If
                Dim v As Object = p.GetValue(o, Nothing)
                If TypeOf v Is IList Then
                    ReadList(DirectCast(v, IList), c)
                Else
                    If v Is Nothing Then
                        v = Activator.CreateInstance(p.PropertyType, True)
                        p.SetValue(o, v, Nothing)
                    End If
                    ReadObject(v, c)
                End If
            Next
        End Sub

        Private Sub ReadList(list As IList, el As XmlElement)
            If TemplateMode AndAlso TypeOf list Is DataPointCollection Then Return
            If Not TemplateMode Then list.Clear()
            Dim items As List(Of XmlElement) = el.ChildNodes.OfType(Of XmlElement)().ToList
            For i As Integer = 0 To items.Count - 1
                If i < list.Count Then
                    ReadObject(list(i), items(i))
                ElseIf Not (TemplateMode AndAlso TypeOf list Is SeriesCollection) Then
                    Dim item As Object = Activator.CreateInstance(ItemType(list), True)
                    ReadObject(item, items(i))
                    list.Add(item)
                End If
            Next
        End Sub

    End Class

End Namespace
