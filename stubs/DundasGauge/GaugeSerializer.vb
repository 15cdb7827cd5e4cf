' Stand-in for the Dundas Gauge for WinForms library (Dundas.Gauges.WinControl), written from how this
' program calls it: saving and loading the container's gauges as XML under a "GaugeCore" root element.
' Every public property of the gauge objects becomes an attribute (simple values) or a child element
' (objects, and collections with one element per item); Load rebuilds the collections from the saved items.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text

Namespace Dundas.Gauges.WinControl

    Public Class GaugeSerializer
        Private ReadOnly _container As GaugeContainer

        Friend Sub New(container As GaugeContainer)
            _container = container
        End Sub

        ''' <summary>True: attributes and elements that name no property are skipped on Load instead of failing it.</summary>
        Public Property IgnoreUnknownXmlAttributes As Boolean

        Public Sub Save(stream As Stream)
            Dim doc As New XmlDocument
            WriteObject(_container, CType(doc.AppendChild(doc.CreateElement("GaugeCore")), XmlElement))
            Using w As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = True, .CloseOutput = False})
                doc.Save(w)
            End Using
        End Sub

        Public Sub Load(reader As TextReader)
            Dim doc As New XmlDocument
            doc.Load(reader)
            ReadObject(_container, doc.DocumentElement)
            _container.Invalidate()
        End Sub

        ''' <summary>Public readable properties declared by this library's classes, except hidden ones and indexers.</summary>
        Private Shared Function SerializedProps(t As Type) As IEnumerable(Of PropertyInfo)
            Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.DeclaringType.Assembly Is GetType(GaugeContainer).Assembly AndAlso
                p.CanRead AndAlso p.GetIndexParameters.Length = 0 AndAlso
                Not p.GetCustomAttributes(GetType(DesignerSerializationVisibilityAttribute), True).Cast(Of DesignerSerializationVisibilityAttribute).Any(Function(a) a.Visibility = DesignerSerializationVisibility.Hidden))
        End Function

        Private Shared Function IsSimple(t As Type) As Boolean
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Color) OrElse t Is GetType(Font)
        End Function

        Private Shared Function ItemType(list As IList) As Type
            Dim t As Type = list.GetType
            While Not (t.IsGenericType AndAlso t.GetGenericTypeDefinition Is GetType(Collections.ObjectModel.Collection(Of )))
                t = t.BaseType
            End While
            Return t.GetGenericArguments(0)
        End Function

        Private Shared Function ToText(v As Object) As String
            If TypeOf v Is Double Then Return DirectCast(v, Double).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Single Then Return DirectCast(v, Single).ToString("R", CultureInfo.InvariantCulture)
            Return TypeDescriptor.GetConverter(v.GetType).ConvertToInvariantString(v)
        End Function

        Private Sub WriteObject(o As Object, el As XmlElement)
            For Each p As PropertyInfo In SerializedProps(o.GetType)
                Dim v As Object = p.GetValue(o, Nothing)
                If v Is Nothing Then Continue For
                If IsSimple(p.PropertyType) Then
                    If p.CanWrite Then el.SetAttribute(p.Name, ToText(v))
                    Continue For
                End If
                Dim child As XmlElement = CType(el.AppendChild(el.OwnerDocument.CreateElement(p.Name)), XmlElement)
                If TypeOf v Is IList Then
                    For Each item As Object In DirectCast(v, IList)
                        WriteObject(item, CType(child.AppendChild(el.OwnerDocument.CreateElement(ItemType(DirectCast(v, IList)).Name)), XmlElement))
                    Next
                Else
                    WriteObject(v, child)
                End If
            Next
        End Sub

        Private Sub ReadObject(o As Object, el As XmlElement)
            Dim props As Dictionary(Of String, PropertyInfo) = SerializedProps(o.GetType).ToDictionary(Function(p) p.Name)
            For Each a As XmlAttribute In el.Attributes
                Dim p As PropertyInfo = Nothing
                If props.TryGetValue(a.Name, p) AndAlso p.CanWrite AndAlso IsSimple(p.PropertyType) Then
                    p.SetValue(o, TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(a.Value), Nothing)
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
                    Dim list As IList = DirectCast(v, IList)
                    list.Clear()
                    For Each itemEl As XmlElement In c.ChildNodes.OfType(Of XmlElement)()
                        Dim item As Object = Activator.CreateInstance(ItemType(list), True)
                        ReadObject(item, itemEl)
                        list.Add(item)
                    Next
                Else
                    ReadObject(v, c)
                End If
            Next
        End Sub

    End Class

End Namespace
