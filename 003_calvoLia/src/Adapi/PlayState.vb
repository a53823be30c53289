' Models playback status. PlayState holds a list of PlayInstance entries, each giving an id
' attribute, a PlayInstanceState and the URI currently played. In XML, an instanceInfo element
' wraps one instance element per entry.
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
Partial Public Class PlayInstance
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property state() As PlayInstanceState

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property currentURI() As String

    ''' <summary>
    ''' Being an attribute, id sits on the instance element itself rather than as a child.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property id() As String
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")> _
Partial Public Class PlayState

    ''' <summary>
    ''' IsNullable False makes a Nothing entry in the array be skipped rather than written as nil; a
    ''' Nothing array leaves out instanceInfo entirely.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("instance", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
     System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property instanceInfo() As PlayInstance()

End Class
End Namespace
