' Lists the states an object can report, TRANSFER, STREAMING, CHECKSUM, CHECKSUM_ERROR and
' COMPLETE, serialized by member name.
#Region "Imports"

Imports System.Xml.Serialization

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Public Enum ObjectState
    TRANSFER
    STREAMING
    CHECKSUM
    CHECKSUM_ERROR
    COMPLETE
End Enum
End Namespace
