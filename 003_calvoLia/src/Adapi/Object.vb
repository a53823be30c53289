' Describes one stored resource as the adapi schema serializes it. Its URI, state, content type,
' lengths and timestamps are child elements, while id and persistent are attributes of the element
' itself.
#Region "Imports"

Imports System.Xml.Serialization
Imports System.ComponentModel

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Partial Public Class [Object]

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property resourceURI() As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property state() As ObjectState

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property contentType() As String

    ''' <summary>
    ''' ULong maps to an unsigned long, so a length cannot be negative; contentLength and
    ''' transferLength are kept as separate values.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property contentLength() As ULong

    ''' <summary>
    ''' lastModified and expires are plain strings, so the serializer neither parses nor formats
    ''' them as dates.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property lastModified() As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property expires() As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property transferLength() As ULong

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property id() As String

    ''' <summary>
    ''' A Boolean attribute with no default value or Specified member is written as true or false
    ''' every time.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property persistent() As Boolean
End Class
End Namespace
