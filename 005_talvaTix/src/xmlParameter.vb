' Holds screen position, blending and clock settings and turns them into a small XML parameter
' document. Callers fill the settings through the properties and then call Create, which reads the
' fields and returns the markup as a string. Nothing is cached, so each call builds a new document
' and stamps a fresh time. Numbers not set before Create are written as 0. Children of the
' parameter root appear in the order timestamp, position, blending, clock.
Imports System.Xml

''' <summary>
''' class for creating xml parameter file
''' </summary>
Public Class xmlParameter
    ''' <summary>
    ''' x position
    ''' </summary>
    Private m_Position_X As Integer
    ''' <summary>
    ''' y position
    ''' </summary>
    Private m_Position_Y As Integer
    ''' <summary>
    ''' blending-time of a movie
    ''' </summary>
    Private m_Blending_Time As Integer
    ''' <summary>
    ''' blending type
    ''' </summary>
    Private m_Blending_Type As Integer
    ''' <summary>
    ''' timestamp x position
    ''' </summary>
    Private m_Clock_X As Integer
    ''' <summary>
    ''' timestamp y position
    ''' </summary>
    Private m_Clock_Y As Integer
    ''' <summary>
    ''' timestamp size
    ''' </summary>
    Private m_Clock_Size As Integer
    ''' <summary>
    ''' timestamp broder
    ''' </summary>
    Private m_Clock_Border As Integer
    ''' <summary>
    ''' timestamp font
    ''' </summary>
    Private m_Clock_Font As String
    ''' <summary>
    ''' timestamp color
    ''' </summary>
    Private m_Clock_Color As String
    ''' <summary>
    ''' timestamp background
    ''' </summary>
    Private m_Clock_Background As String

    ''' <summary>
    ''' creates a empty xmlParameter
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' x position
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Position_X() As Integer
        Get
            Return m_Position_X
        End Get
        Set(ByVal value As Integer)
            ' The value is read only when Create runs, so a later change affects the next Create
            ' call, not output already returned.
            m_Position_X = value
        End Set
    End Property

    ''' <summary>
    ''' y position
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Position_Y() As Integer
        Get
            Return m_Position_Y
        End Get
        Set(ByVal value As Integer)
            m_Position_Y = value
        End Set
    End Property

    ''' <summary>
    ''' blending-time
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Blending_Time() As Integer
        Get
            Return m_Blending_Time
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted, zero and negative included; Create writes it with ToString,
            ' so -5 becomes the text -5 inside blending/time.
            m_Blending_Time = value
        End Set
    End Property

    ''' <summary>
    ''' blending-type
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Blending_Type() As Integer
        Get
            Return m_Blending_Type
        End Get
        Set(ByVal value As Integer)
            ' There is no check against a set of known types; the number passes straight into the
            ' blending/type element.
            m_Blending_Type = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp x
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Clock_X() As Integer
        Get
            Return m_Clock_X
        End Get
        Set(ByVal value As Integer)
            m_Clock_X = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp y
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Clock_Y() As Integer
        Get
            Return m_Clock_Y
        End Get
        Set(ByVal value As Integer)
            m_Clock_Y = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp size
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Clock_Size() As Integer
        Get
            Return m_Clock_Size
        End Get
        Set(ByVal value As Integer)
            ' Like the other clock numbers, it is stored unchecked and written in plain decimal by
            ' Create.
            m_Clock_Size = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp border
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Clock_Border() As Integer
        Get
            Return m_Clock_Border
        End Get
        Set(ByVal value As Integer)
            m_Clock_Border = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp font
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Clock_Font() As String
        Get
            Return m_Clock_Font
        End Get
        Set(ByVal value As String)
            ' Stored as given, like Clock_Color and Clock_Background; when the text node is
            ' serialized, characters such as & or < are escaped by the XML writer, so values need
            ' no escaping beforehand.
            m_Clock_Font = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp color
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Clock_Color() As String
        Get
            Return m_Clock_Color
        End Get
        Set(ByVal value As String)
            m_Clock_Color = value
        End Set
    End Property

    ''' <summary>
    ''' timestamp background
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Clock_Background() As String
        Get
            Return m_Clock_Background
        End Get
        Set(ByVal value As String)
            m_Clock_Background = value
        End Set
    End Property

    ''' <summary>
    ''' creates a xmlfile
    ''' </summary>
    ''' <returns>String</returns>
    Public Function Create() As String

        ' A fresh XmlDocument is made on each call, so repeated calls never share nodes.
        Dim xml As New XmlDocument
        Dim nodeItem As XmlElement
        Dim nodeChild As XmlElement

        ' Reusing textData is fine because each CreateTextNode call makes a new node, which is
        ' appended once.
        Dim textData As XmlText

        ' LoadXml sets up the declaration and the empty parameter root in one step; every later
        ' AppendChild hangs under DocumentElement, that root. The encoding named in the
        ' declaration stays as text in the returned string.
        xml.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?><parameter/>")

        nodeItem = xml.CreateElement("timestamp")
        ' Seconds from midnight on 1 Jan 1970 to the current time, with both ends in local time;
        ' at 00:01:00 on that day the value would be 60. Day and month are both 1 in the literal,
        ' so either order gives the same start date.
        textData = xml.CreateTextNode(DateDiff(DateInterval.Second, CDate("1/1/1970"), Now).ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("position")
        nodeChild = xml.CreateElement("x")
        textData = xml.CreateTextNode(m_Position_X.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("y")
        textData = xml.CreateTextNode(m_Position_Y.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("blending")
        nodeChild = xml.CreateElement("time")
        textData = xml.CreateTextNode(m_Blending_Time.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("type")
        textData = xml.CreateTextNode(m_Blending_Type.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("clock")

        ' Clock coordinates use uppercase X and Y while position uses lowercase x and y; XML names
        ' are case-sensitive, so a reader must match each spelling exactly.
        nodeChild = xml.CreateElement("X")
        textData = xml.CreateTextNode(m_Clock_X.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("Y")
        textData = xml.CreateTextNode(m_Clock_Y.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("size")
        textData = xml.CreateTextNode(m_Clock_Size.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("border")
        textData = xml.CreateTextNode(m_Clock_Border.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("font")
        textData = xml.CreateTextNode(m_Clock_Font)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("color")
        textData = xml.CreateTextNode(m_Clock_Color)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("background")
        textData = xml.CreateTextNode(m_Clock_Background)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)

        ' The clock element is attached only after all seven children are built, making it the
        ' last child of parameter.
        xml.DocumentElement.AppendChild(nodeItem)

        ' OuterXml returns the whole document, declaration included, as one string; nothing is
        ' written to disk here.
        Return xml.OuterXml
    End Function
End Class
