' Carries a single chunk checksum as an element of the adapi XML schema.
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
Partial Public Class ChunkInfo

    ''' <summary>
    ''' hexBinary makes the serializer write each byte as two hexadecimal digits, so a 16-byte array
    ''' becomes 32 characters.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="hexBinary")> _
    Public Property checksum() As Byte()
End Class
End Namespace
