Imports System.Xml
Namespace xmlMovie
''' <summary>
''' Builds a parameter XML document for one video: source, looping, sound, frame rate, buffer,
''' rotation, screen resolution, position and size.
''' </summary>
Public Class FTPParameterFile

    ''' <summary>
    ''' Each field is written only by a constructor or its property and read only by Create, so
    ''' changes take effect on the next Create call; nothing here checks ranges, and negative or
    ''' zero values are written as they are.
    ''' </summary>
    Private m_Loop As Boolean
    Private m_Position_X As Integer
    Private m_Position_Y As Integer
    Private m_Resolution_X As Integer
    Private m_Resolution_Y As Integer
    Private m_Rotate As Integer
    Private m_Height As Integer
    Private m_Width As Integer
    Private m_Buffer As Integer
    Private m_Sound As Boolean
    Private m_FPS As Integer
    ''' <summary>
    ''' Create reads this field even if Location is assigned Nothing after construction, so that
    ''' also fails there.
    ''' </summary>
    Private m_Location As String
    ''' <summary>
    ''' Location stays Nothing here. Set it before Create, which calls m_Location.ToString and would
    ''' throw NullReferenceException.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Nine of the parameters are Integer in a row (resolution, position, rotate, width, height,
    ''' buffer, fps), so swapping two positional arguments still compiles and silently writes values
    ''' into the wrong elements; note that Width comes before Height here while the fields list
    ''' Height first.
    ''' </summary>
    Sub New(ByVal Looping As Boolean, ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, ByVal PositionX As Integer, ByVal PositionY As Integer, ByVal Rotate As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Buffer As Integer, ByVal Sound As Boolean, ByVal FPS As Integer, ByVal strLocation As String)
        m_Loop = Looping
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
    ''' The properties are plain pass-throughs with no validation, so a value set here reaches the
    ''' XML unchanged.
    ''' </summary>
    Public Property Looping() As Boolean
        Get
            Return m_Loop
        End Get
        Set(ByVal Value As Boolean)
            m_Loop = Value
        End Set
    End Property
    Public Property Sound() As Boolean
        Get
            Return m_Sound
        End Get
        Set(ByVal Value As Boolean)
            m_Sound = Value
        End Set
    End Property
    Public Property FPS() As Integer
        Get
            Return m_FPS
        End Get
        Set(ByVal Value As Integer)
            m_FPS = Value
        End Set
    End Property
    Public Property PositionX() As Integer
        Get
            Return m_Position_X
        End Get
        Set(ByVal Value As Integer)
            m_Position_X = Value
        End Set
    End Property
    Public Property PositionY() As Integer
        Get
            Return m_Position_Y
        End Get
        Set(ByVal Value As Integer)
            m_Position_Y = Value
        End Set
    End Property
    Public Property ResolutionX() As Integer
        Get
            Return m_Resolution_X
        End Get
        Set(ByVal Value As Integer)
            m_Resolution_X = Value
        End Set
    End Property
    Public Property ResolutionY() As Integer
        Get
            Return m_Resolution_Y
        End Get
        Set(ByVal Value As Integer)
            m_Resolution_Y = Value
        End Set
    End Property
    Public Property Rotate() As Integer
        Get
            Return m_Rotate
        End Get
        Set(ByVal Value As Integer)
            m_Rotate = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal Value As Integer)
            m_Height = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal Value As Integer)
            m_Width = Value
        End Set
    End Property
    Public Property Buffer() As Integer
        Get
            Return m_Buffer
        End Get
        Set(ByVal Value As Integer)
            m_Buffer = Value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal Value As String)
            m_Location = Value
        End Set
    End Property

    ''' <summary>
    ''' Each call builds a new XmlDocument from the current field values and changes no state, so
    ''' calling it twice with no property changes in between returns the same string.
    ''' </summary>
    Public Function Create() As String
        Dim _XMLDoc As New XmlDocument
        ' The declaration text stays in OuterXml, but the actual bytes depend on how the caller
        ' writes the string. Writing with an encoding other than ISO-8859-1 makes the declaration
        ' disagree with the content.
        _XMLDoc.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1""?><parameter/>")
        ' These three variables are reused for every node, which is safe because each element is
        ' already attached to the tree before the variable is reassigned.
        Dim _XMLElement As XmlElement
        Dim _XMLElement2 As XmlElement
        Dim _XMLText As XmlText

        ' Text nodes are escaped on output, so characters such as & or < in Location still give
        ' well-formed XML.
        _XMLElement = _XMLDoc.CreateElement("source")
        _XMLText = _XMLDoc.CreateTextNode(m_Location.ToString)
        _XMLElement.AppendChild(_XMLText)
        ' DocumentElement is the parameter element parsed from the literal above, so every
        ' top-level child lands inside it.
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        _XMLElement = _XMLDoc.CreateElement("loop")
        ' Convert.ToInt32 turns True into 1 and False into 0.
        _XMLText = _XMLDoc.CreateTextNode(Convert.ToInt32(m_Loop).ToString)
        _XMLElement.AppendChild(_XMLText)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        _XMLElement = _XMLDoc.CreateElement("sound")
        ' Sound follows the same 1/0 encoding as loop, so Sound = False writes <sound>0</sound>.
        _XMLText = _XMLDoc.CreateTextNode(Convert.ToInt32(m_Sound).ToString)
        _XMLElement.AppendChild(_XMLText)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        _XMLElement = _XMLDoc.CreateElement("fps")
        ' Integer.ToString uses the current culture's number format, so FPS 25 gives "25", and a
        ' negative value takes that culture's negative sign.
        _XMLText = _XMLDoc.CreateTextNode(m_FPS.ToString)
        _XMLElement.AppendChild(_XMLText)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)
        ' Child order follows append order: source, loop, sound, fps, buffer, rotate, screen,
        ' position, size.
        _XMLElement = _XMLDoc.CreateElement("buffer")
        _XMLText = _XMLDoc.CreateTextNode(m_Buffer.ToString)
        _XMLElement.AppendChild(_XMLText)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)
        ' Rotate is written raw with no wrapping, so 450 stays "450" and -90 stays "-90".
        _XMLElement = _XMLDoc.CreateElement("rotate")
        _XMLText = _XMLDoc.CreateTextNode(m_Rotate.ToString)
        _XMLElement.AppendChild(_XMLText)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)
        ' Grouped values: ResolutionX 1920 and ResolutionY 1080 give
        ' <screen><resolution_x>1920</resolution_x><resolution_y>1080</resolution_y></screen>.
        _XMLElement = _XMLDoc.CreateElement("screen")
        ' _XMLElement2 holds each inner child in turn while _XMLElement holds the group, and the
        ' group is appended to the root only after both children are added.
        _XMLElement2 = _XMLDoc.CreateElement("resolution_x")
        _XMLText = _XMLDoc.CreateTextNode(m_Resolution_X.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        _XMLElement2 = _XMLDoc.CreateElement("resolution_y")
        _XMLText = _XMLDoc.CreateTextNode(m_Resolution_Y.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        ' Same two-level pattern: PositionX 10 and PositionY 20 give
        ' <position><x>10</x><y>20</y></position>.
        _XMLElement = _XMLDoc.CreateElement("position")
        _XMLElement2 = _XMLDoc.CreateElement("x")
        _XMLText = _XMLDoc.CreateTextNode(m_Position_X.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        _XMLElement2 = _XMLDoc.CreateElement("y")
        _XMLText = _XMLDoc.CreateTextNode(m_Position_Y.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        ' Width is always written before height inside size.
        _XMLElement = _XMLDoc.CreateElement("size")
        _XMLElement2 = _XMLDoc.CreateElement("width")
        _XMLText = _XMLDoc.CreateTextNode(m_Width.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        _XMLElement2 = _XMLDoc.CreateElement("height")
        _XMLText = _XMLDoc.CreateTextNode(m_Height.ToString)
        _XMLElement2.AppendChild(_XMLText)
        _XMLElement.AppendChild(_XMLElement2)
        ' Size is the last child, so any new element added after this line appears after size in
        ' the output.
        _XMLDoc.DocumentElement.AppendChild(_XMLElement)

        ' OuterXml returns the whole document on one line, without indentation.
        Return _XMLDoc.OuterXml

    End Function
End Class
End Namespace
