' Lists the criteria a find filter can use: ID, URI, protocol, host, type, state, AFTER, BEFORE
' and metadata, plus NOT, AND, OR and CONTINUE; bracketed names escape VB keywords.
#Region "Imports"

Imports System.Xml.Serialization

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Public Enum FindFilterType
    ID

    URI

    PROTOCOL

    HOST

    TYPE

    STATE

    [IS]

    AFTER

    BEFORE

    METADATA

    [NOT]

    [AND]

    [OR]

    [CONTINUE]
End Enum
End Namespace
