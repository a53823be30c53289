' Pairs one FindFilterType with a string value, both serialized as attributes, so a filter is one
' element with type and value on it.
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
Partial Public Class ObjectFilter

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property type() As FindFilterType

    ''' <summary>
    ''' value is a string whatever the type, and a Nothing value leaves the attribute out.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property value() As String
End Class
End Namespace
