Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace RendaVik.TalriRel.Utility

    ''' <summary>
    ''' A Dictionary that XmlSerializer (and so the SOAP web services) can write and read. Each entry
    ''' is written as
    ''' &lt;item&gt;&lt;key&gt;...&lt;/key&gt;&lt;value&gt;...&lt;/value&gt;&lt;/item&gt;, with the key and
    ''' the value serialized by XmlSerializer for their own types. The JSON services use it as the
    ''' plain dictionary it is.
    ''' </summary>
    Public Class SerializableDictionary(Of TKey, TValue)
        Inherits Dictionary(Of TKey, TValue)
        Implements IXmlSerializable

#Region "Member"
        Private Const ItemElement As String = "item"
        Private Const KeyElement As String = "key"
        Private Const ValueElement As String = "value"

        Private Shared ReadOnly KeySerializer As New XmlSerializer(GetType(TKey))
        Private Shared ReadOnly ValueSerializer As New XmlSerializer(GetType(TValue))
#End Region

#Region "IXmlSerializable"
        ''' <summary>
        ''' No schema of its own: the generated WSDL describes the content as any XML.
        ''' </summary>
        Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the entries written by WriteXml. An empty element gives an empty dictionary; a
        ''' repeated key throws, as Dictionary.Add does.
        ''' </summary>
        Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
            Dim isEmpty As Boolean = reader.IsEmptyElement
            reader.Read()
            If isEmpty Then Return

            reader.MoveToContent()
            While reader.NodeType = XmlNodeType.Element
                reader.ReadStartElement(ItemElement)
                reader.MoveToContent()
                reader.ReadStartElement(KeyElement)
                Dim key As TKey = CType(KeySerializer.Deserialize(reader), TKey)
                reader.ReadEndElement()
                reader.MoveToContent()
                reader.ReadStartElement(ValueElement)
                Dim value As TValue = CType(ValueSerializer.Deserialize(reader), TValue)
                reader.ReadEndElement()
                Me.Add(key, value)
                reader.MoveToContent()
                reader.ReadEndElement()
                reader.MoveToContent()
            End While
            reader.ReadEndElement()
        End Sub

        Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
            Dim noNamespaces As New XmlSerializerNamespaces()
            noNamespaces.Add(String.Empty, String.Empty)
            For Each entry As KeyValuePair(Of TKey, TValue) In Me
                writer.WriteStartElement(ItemElement)
                writer.WriteStartElement(KeyElement)
                KeySerializer.Serialize(writer, entry.Key, noNamespaces)
                writer.WriteEndElement()
                writer.WriteStartElement(ValueElement)
                ValueSerializer.Serialize(writer, entry.Value, noNamespaces)
                writer.WriteEndElement()
                writer.WriteEndElement()
            Next
        End Sub
#End Region

    End Class

End Namespace
