Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace HelpersObnorelPublic.XML
    ''' <summary>
    ''' XmlInitXmlDoc, XmlAppendNode and XmlResponseToPage work together: the first builds the
    ''' document, the second grows it node by node, and the third hands it to Converts.IndentXML and
    ''' then to HTTP.ResponseBYTE.
    ''' </summary>
    Public Class XmlBuilder

        ''' <summary>
        ''' Value stays an Object until XmlAppendNode converts it with the invariant culture, so 1.5
        ''' is written as "1.5" whatever the server's locale.
        ''' </summary>
        Public Class XmlNodeAttribute
            Public Property Name As String
            Public Property Value As Object

            Public Sub New(name As String, value As Object)
                Me.Name = name
                Me.Value = value
            End Sub
        End Class

        ''' <summary>A document holding the XML declaration (ChildNodes(0)) and the root element (ChildNodes(1)).</summary>
        Public Shared Function XmlInitXmlDoc(rootName As String) As XmlDocument
            Dim doc As New XmlDocument
            ' The declaration is appended before the root because an XML declaration must be the
            ' document's first node. Only one root element is allowed, so callers nest everything
            ' under ChildNodes(1).
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            doc.AppendChild(doc.CreateElement(rootName))
            Return doc
        End Function

        ''' <summary>
        ''' Both shorter overloads wrap their attribute in a list (or pass an empty list) and hand
        ''' over to the list overload, so every element is built by the same code.
        ''' </summary>
        Public Shared Function XmlAppendNode(doc As XmlDocument, parent As XmlNode, name As String, value As Object) As XmlNode
            Return XmlAppendNode(doc, parent, name, New List(Of XmlNodeAttribute), value)
        End Function

        Public Shared Function XmlAppendNode(doc As XmlDocument, parent As XmlNode, name As String, attribute As XmlNodeAttribute, value As Object) As XmlNode
            Return XmlAppendNode(doc, parent, name, New List(Of XmlNodeAttribute) From {attribute}, value)
        End Function

        ''' <summary>
        ''' Appends the element name to parent. value is taken as XML content (markup, CDATA) when it is
        ''' well-formed, else as text.
        ''' </summary>
        Public Shared Function XmlAppendNode(doc As XmlDocument, parent As XmlNode, name As String, attributes As List(Of XmlNodeAttribute), value As Object) As XmlNode
            Dim node As XmlElement = doc.CreateElement(name)
            For Each attribute In attributes
                ' SetAttribute replaces an existing attribute of the same name, so if the list
                ' names an attribute twice, the later value wins. A Nothing value becomes an empty
                ' attribute.
                node.SetAttribute(attribute.Name, Convert.ToString(attribute.Value, CultureInfo.InvariantCulture))
            Next
            ' Convert.ToString gives "" for Nothing, which leaves the element empty.
            Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            Try
                ' The value is parsed as markup first: "<b>x</b>" becomes a child element. "a < b"
                ' or "a & b" throws XmlException and falls back to plain text, which is escaped
                ' when saved.
                node.InnerXml = text
            Catch ex As XmlException
                node.InnerText = text
            End Try
            ' AppendChild returns the element it appended, so callers can pass the result as the
            ' parent of further nodes.
            Return parent.AppendChild(node)
        End Function

        ''' <summary>Sends the document as the response (text/xml, UTF-8).</summary>
        Public Shared Sub XmlResponseToPage(doc As XmlDocument, endResponse As Boolean)
            ' The Xml response type gets no Content-Disposition header, so the file name is not
            ' sent to the client. Encoding without a byte-order mark means the bytes start with
            ' the declaration itself.
            HTTP.ResponseBYTE(Converts.IndentXML(doc), "response.xml", HTTP.ResponseType.Xml, New UTF8Encoding(False), endResponse)
        End Sub

    End Class

    Public Class Converts

        ''' <summary>The document as indented UTF-8 text; "" for Nothing.</summary>
        Public Shared Function IndentXML(doc As XmlDocument) As String
            If doc Is Nothing Then Return ""
            Using ms As New MemoryStream
                ' With Indent set, each child element goes on its own line. The writer is disposed
                ' at the end of the inner Using before ms.ToArray is called, so its buffered
                ' output reaches the stream first.
                Using writer = XmlWriter.Create(ms, New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)})
                    doc.Save(writer)
                End Using
                ' Because no byte-order mark was written, the decoded text starts directly with
                ' the XML declaration.
                Return Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Function

    End Class
End Namespace
