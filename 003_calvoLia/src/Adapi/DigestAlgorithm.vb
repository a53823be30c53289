' Names the digest choices, none, MD5 or SHA1, which the XML serializer writes by member name.
#Region "Imports"

Imports System.Xml.Serialization

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Public Enum DigestAlgorithm
    NONE

    MD5

    SHA1
End Enum
End Namespace
