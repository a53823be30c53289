Imports System.Xml
Imports System.Security

Namespace xmlMovie
''' <summary>
''' class for creating ftp parameter files file
''' </summary>
Public Class FTPParameterFile
    ''' <summary>
    ''' looping of a movie
    ''' </summary>
    Private m_Loop As Boolean
    ''' <summary>
    ''' x position 
    ''' </summary>
    Private m_Position_X As Integer
    ''' <summary>
    ''' y position
    ''' </summary>
    Private m_Position_Y As Integer
    ''' <summary>
    ''' x resolution
    ''' </summary>
    Private m_Resolution_X As Integer
    ''' <summary>
    ''' y resolution
    ''' </summary>
    Private m_Resolution_Y As Integer
    ''' <summary>
    ''' roating angle
    ''' </summary>
    Private m_Rotate As Integer
    ''' <summary>
    ''' height 
    ''' </summary>
    Private m_Height As Integer
    ''' <summary>
    ''' width
    ''' </summary>
    Private m_Width As Integer
    ''' <summary>
    ''' buffer
    ''' </summary>
    Private m_Buffer As Integer
    ''' <summary>
    ''' sound on off
    ''' </summary>
    Private m_Sound As Boolean
    ''' <summary>
    ''' frame per secound
    ''' </summary>
    Private m_FPS As Integer
    ''' <summary>
    ''' location of the movie
    ''' </summary>
    Private m_Location As String

    ''' <summary>
    ''' creates a empty ftp parameter file
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' creates a ftp parameter file
    ''' </summary>
    ''' <param name="Looping">looping of a movie</param>
    ''' <param name="ResolutionX">x resolution</param>
    ''' <param name="ResolutionY">y resolution</param>
    ''' <param name="PositionX">x position</param>
    ''' <param name="PositionY">y position</param>
    ''' <param name="Rotate">rotating angle</param>
    ''' <param name="Width">with</param>
    ''' <param name="Height">height</param>
    ''' <param name="Buffer">buffer</param>
    ''' <param name="Sound">sound on off</param>
    ''' <param name="FPS">frame per second</param>
    ''' <param name="strLocation">location of a movie</param>
    Sub New(ByVal Looping As Boolean, ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, ByVal PositionX As Integer, ByVal PositionY As Integer, ByVal Rotate As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Buffer As Integer, ByVal Sound As Boolean, ByVal FPS As Integer, ByVal strLocation As String)
        m_Loop = Looping
        ' Values are stored as given, with no range checks, so zero or negative sizes, positions
        ' and rates reach the output unchanged.
        m_Position_X = PositionX
        m_Position_Y = PositionY
        m_Resolution_X = ResolutionX
        m_Resolution_Y = ResolutionY
        m_Rotate = Rotate
        m_Height = Height
        m_Width = Width
        m_Buffer = Buffer
        m_Sound = Sound
        m_FPS = FPS
        m_Location = strLocation
    End Sub

    ''' <summary>
    ''' looping of a movie
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property Looping() As Boolean
        Get
            Return m_Loop
        End Get
        Set(ByVal value As Boolean)
            m_Loop = value
        End Set
    End Property

    ''' <summary>
    ''' sound on off
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property Sound() As Boolean
        Get
            Return m_Sound
        End Get
        Set(ByVal value As Boolean)
            m_Sound = value
        End Set
    End Property

    ''' <summary>
    ''' frame per second
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property FPS() As Integer
        Get
            Return m_FPS
        End Get
        Set(ByVal value As Integer)
            m_FPS = value
        End Set
    End Property

    ''' <summary>
    ''' x position
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property PositionX() As Integer
        Get
            Return m_Position_X
        End Get
        Set(ByVal value As Integer)
            m_Position_X = value
        End Set
    End Property

    ''' <summary>
    ''' y position
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property PositionY() As Integer
        Get
            Return m_Position_Y
        End Get
        Set(ByVal value As Integer)
            m_Position_Y = value
        End Set
    End Property

    ''' <summary>
    ''' x resulution
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property ResolutionX() As Integer
        Get
            Return m_Resolution_X
        End Get
        Set(ByVal value As Integer)
            m_Resolution_X = value
        End Set
    End Property

    ''' <summary>
    ''' y resolution
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property ResolutionY() As Integer
        Get
            Return m_Resolution_Y
        End Get
        Set(ByVal value As Integer)
            m_Resolution_Y = value
        End Set
    End Property

    ''' <summary>
    ''' rotating angle 
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Rotate() As Integer
        Get
            Return m_Rotate
        End Get
        Set(ByVal value As Integer)
            m_Rotate = value
        End Set
    End Property

    ''' <summary>
    ''' height
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal value As Integer)
            m_Height = value
        End Set
    End Property

    ''' <summary>
    ''' width
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = value
        End Set
    End Property

    ''' <summary>
    ''' buffer
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Buffer() As Integer
        Get
            Return m_Buffer
        End Get
        Set(ByVal value As Integer)
            m_Buffer = value
        End Set
    End Property

    ''' <summary>
    ''' location of a movie
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal value As String)
            m_Location = value
        End Set
    End Property

    ''' <summary>
    ''' creates a xmlfile for a movie at FTP
    ''' </summary>
    ''' <returns>String</returns>
    Public Function Create() As String

        ' A fresh document is built on every call, so Create can be called again after changing
        ' properties and always reflects the current values.
        Dim xml As New XmlDocument
        Dim nodeItem As XmlElement
        Dim nodeChild As XmlElement

        Dim textData As XmlText

        ' The declaration only names ISO-8859-1. OuterXml returns a .NET string, so whatever later
        ' writes it to disk or FTP must use that same encoding for the declaration to hold.
        xml.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?><parameter/>")

        nodeItem = xml.CreateElement("source")
        ' Location must be set before Create: after the empty constructor it is Nothing, and
        ' calling ToString on it throws a NullReferenceException. Characters such as ampersand and
        ' less-than are escaped when the text node is serialized.
        textData = xml.CreateTextNode((m_Location).ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("loop")
        ' Convert.ToInt32 maps True to 1 and False to 0, so a looping movie is written as
        ' <loop>1</loop> rather than as the word True.
        textData = xml.CreateTextNode(Convert.ToInt32(m_Loop).ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("sound")
        ' Sound uses the same 1 or 0 form as loop.
        textData = xml.CreateTextNode(Convert.ToInt32(m_Sound).ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("fps")
        ' FPS, buffer and rotate are written as plain integers with no unit conversion or
        ' validation, so Rotate = 90 becomes <rotate>90</rotate>.
        textData = xml.CreateTextNode(m_FPS.ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("buffer")
        textData = xml.CreateTextNode(m_Buffer.ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        nodeItem = xml.CreateElement("rotate")
        textData = xml.CreateTextNode(m_Rotate.ToString)
        nodeItem.AppendChild(textData)
        xml.DocumentElement.AppendChild(nodeItem)

        ' The screen resolution is nested as two child elements under one screen element, not as
        ' attributes.
        nodeItem = xml.CreateElement("screen")
        nodeChild = xml.CreateElement("resolution_x")
        textData = xml.CreateTextNode(m_Resolution_X.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("resolution_y")
        textData = xml.CreateTextNode(m_Resolution_Y.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        xml.DocumentElement.AppendChild(nodeItem)

        ' Position and size follow the same nested pattern, with x/y and width/height as child
        ' elements in that order.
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

        nodeItem = xml.CreateElement("size")
        nodeChild = xml.CreateElement("width")
        textData = xml.CreateTextNode(m_Width.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        nodeChild = xml.CreateElement("height")
        textData = xml.CreateTextNode(m_Height.ToString)
        nodeChild.AppendChild(textData)
        nodeItem.AppendChild(nodeChild)
        xml.DocumentElement.AppendChild(nodeItem)

        ' OuterXml gives the whole document, declaration included, on one line without
        ' indentation. Children appear in the order they were appended above.
        Return xml.OuterXml
    End Function
End Class

''' <summary>
''' class for creating smil parameter files
''' </summary>
Public Class SMILParameterFile
    ''' <summary>
    ''' looping of a movie
    ''' </summary>
    Private m_Loop As Boolean
    ''' <summary>
    ''' x position 
    ''' </summary>
    Private m_Position_X As Integer
    ''' <summary>
    ''' y position 
    ''' </summary>
    Private m_Position_Y As Integer
    ''' <summary>
    ''' x resolution 
    ''' </summary>
    Private m_Resolution_X As Integer
    ''' <summary>
    ''' y resolution 
    ''' </summary>
    Private m_Resolution_Y As Integer
    ''' <summary>
    ''' height
    ''' </summary>
    Private m_Height As Integer
    ''' <summary>
    ''' width 
    ''' </summary>
    Private m_Width As Integer
    ''' <summary>
    ''' location of a movie
    ''' </summary>
    Private m_Location As String

    ''' <summary>
    ''' creates a empty smil parameter file
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' creates a smil parameter file
    ''' </summary>
    ''' <param name="Looping">looping of a movie</param>
    ''' <param name="ResolutionX">x resolution</param>
    ''' <param name="ResolutionY">y resolution</param>
    ''' <param name="PositionX">x position</param>
    ''' <param name="PositionY">y position</param>
    ''' <param name="Width">width</param>
    ''' <param name="Height">height</param>
    ''' <param name="strLocation">location of a movie</param>
    Sub New(ByVal Looping As Boolean, ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, ByVal PositionX As Integer, ByVal PositionY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal strLocation As String)
        m_Loop = Looping
        m_Resolution_X = ResolutionX
        m_Resolution_Y = ResolutionY
        m_Position_X = PositionX
        m_Position_Y = PositionY
        m_Width = Width
        m_Height = Height
        m_Location = strLocation
    End Sub

    ''' <summary>
    ''' looping of a movie
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property Looping() As Boolean
        Get
            Return m_Loop
        End Get
        Set(ByVal value As Boolean)
            m_Loop = value
        End Set
    End Property

    ''' <summary>
    ''' x position 
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property PositionX() As Integer
        Get
            Return m_Position_X
        End Get
        Set(ByVal value As Integer)
            m_Position_X = value
        End Set
    End Property

    ''' <summary>
    ''' y position
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property PositionY() As Integer
        Get
            Return m_Position_Y
        End Get
        Set(ByVal value As Integer)
            m_Position_Y = value
        End Set
    End Property

    ''' <summary>
    ''' x resolution
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property ResolutionX() As Integer
        Get
            Return m_Resolution_X
        End Get
        Set(ByVal value As Integer)
            m_Resolution_X = value
        End Set
    End Property

    ''' <summary>
    ''' y resolution
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property ResolutionY() As Integer
        Get
            Return m_Resolution_Y
        End Get
        Set(ByVal value As Integer)
            m_Resolution_Y = value
        End Set
    End Property

    ''' <summary>
    ''' height
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal value As Integer)
            m_Height = value
        End Set
    End Property

    ''' <summary>
    ''' width
    ''' </summary>
    ''' <value>Interger</value>
    ''' <returns>Interger</returns>
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = value
        End Set
    End Property

    ''' <summary>
    ''' location of a movie
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal value As String)
            m_Location = value
        End Set
    End Property

    ''' <summary>
    ''' creates a smil file for a movie at FTP
    ''' </summary>
    ''' <returns>String</returns>
    Public Function Create() As String

        ' The SMIL text is built by string concatenation rather than through XmlDocument. Each
        ' fragment ends with a space, so the result is a single line with tags separated by
        ' spaces.
        Dim SMILFileSTR As String = ""

        SMILFileSTR &= "<smil> "
        SMILFileSTR &= "<head> "
        SMILFileSTR &= "<layout> "
        ' The root layout takes the full screen resolution, so all regions are placed inside a
        ' canvas of ResolutionX by ResolutionY.
        SMILFileSTR &= "<root-layout width=""" & m_Resolution_X & """ height=""" & m_Resolution_Y & """ /> "
        ' The background region always starts at 0,0 and fills the whole root layout at z-index 1,
        ' underneath the video.
        SMILFileSTR &= "<region regionName=""background"" top=""0"" left=""0"" width=""" & m_Resolution_X & """ height=""" & m_Resolution_Y & """ z-index=""1"" /> "
        ' The overlay region has the higher z-index, so the video is drawn above the background.
        ' For example, position 100,50 with size 640x360 covers x 100 to 740 and y 50 to 410 of a
        ' 1920x1080 layout.
        SMILFileSTR &= "<region regionName=""overlay"" left=""" & m_Position_X & """ top=""" & m_Position_Y & """ width=""" & m_Width & """ height=""" & m_Height & """ z-index=""2"" /> "
        SMILFileSTR &= "</layout> "
        SMILFileSTR &= "</head> "
        SMILFileSTR &= "<body> "
        ' A par element plays its children at the same time. When Looping is set,
        ' repeatCount="indefinite" restarts the image and video pair without end.
        SMILFileSTR &= "<par" & If(m_Loop, " repeatCount=""indefinite""", "") & ">  "
        ' The background image name is fixed in this text; only the video source comes from
        ' Location.
        SMILFileSTR &= "<img src=""picture.jpg"" region=""background"" /> "
        SMILFileSTR &= "<video src=""" & SecurityElement.Escape(m_Location) & """ region=""overlay"" />  "
        SMILFileSTR &= "</par> "
        SMILFileSTR &= "</body> "
        SMILFileSTR &= "</smil>"

        ' Unlike the FTP parameter file, this string carries no XML declaration.
        Return SMILFileSTR
    End Function
End Class

End Namespace
