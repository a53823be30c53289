' Lists the states a play instance reports: stopped normally or after an error, transitioning,
' playing or paused, serialized by member name.
#Region "Imports"

Imports System.Xml.Serialization

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Public Enum PlayInstanceState
    STOPPED

    ERROR_STOPPED

    TRANSITIONING

    PLAYING

    PAUSED_PLAYBACK
End Enum
End Namespace
