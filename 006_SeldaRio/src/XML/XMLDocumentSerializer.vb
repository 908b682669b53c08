Imports System.Runtime.Serialization
Imports System.Xml

Namespace XML
''' <summary>
''' Writes a serializable object graph, with its types, into an XML document under a root element
''' of the given name, and reads it back from such a document.
''' </summary>
Public Class XMLDocumentSerializer

    Public Function SerializeToXMLDocument(ByVal graph As Object, ByVal rootName As String) As XmlDocument
        Dim doc As New XmlDocument()
        Dim root As XmlNode = doc.AppendChild(doc.CreateElement(rootName))
        Using writer As XmlWriter = root.CreateNavigator().AppendChild()
            Dim serializer As New NetDataContractSerializer()
            serializer.WriteObject(writer, graph)
        End Using
        Return doc
    End Function

    Public Function Deserialize(ByVal doc As XmlDocument, ByVal rootName As String) As Object
        Dim root As XmlElement = doc.DocumentElement
        If root Is Nothing OrElse root.Name <> rootName OrElse root.FirstChild Is Nothing Then
            Throw New XmlException(String.Format("The document has no root element '{0}' holding an object.", rootName))
        End If
        Using reader As New XmlNodeReader(root.FirstChild)
            Dim serializer As New NetDataContractSerializer()
            Return serializer.ReadObject(reader)
        End Using
    End Function

End Class
End Namespace
