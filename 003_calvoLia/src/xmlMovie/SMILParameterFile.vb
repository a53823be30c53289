' Collects layout settings for a two-region SMIL presentation and turns them into markup. Values
' come from the full constructor or from properties that store them without checks. Create reads
' the fields at call time, so calling it again after any setter gives updated text.
Namespace xmlMovie
Public Class SMILParameterFile

    Private m_Loop As Boolean
    Private m_Position_X As Integer
    Private m_Position_Y As Integer
    Private m_Resolution_X As Integer
    Private m_Resolution_Y As Integer
    Private m_Height As Integer
    Private m_Width As Integer
    Private m_Location As String
    ''' <summary>
    ''' Leaves every field at its default of False, zero or Nothing, so Create then yields
    ''' zero-sized regions and an empty video src.
    ''' </summary>
    Sub New()

    End Sub
    Sub New(ByVal Looping As Boolean, ByVal ResolutionX As Integer, ByVal ResolutionY As Integer, ByVal PositionX As Integer, ByVal PositionY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal strLocation As String)
        ' Looping is stored as passed. The setter stores its value
        ' unchanged.
        m_Loop = Looping
        m_Resolution_X = ResolutionX
        m_Resolution_Y = ResolutionY
        m_Position_X = PositionX
        m_Position_Y = PositionY
        m_Width = Width
        m_Height = Height
        m_Location = strLocation
    End Sub
    Public Property Looping() As Boolean
        Get
            Return m_Loop
        End Get
        Set(ByVal Value As Boolean)
            m_Loop = Value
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
    Public Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal Value As String)
            m_Location = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends fragments in order, each ending in a space, so the result is a single line with no
    ''' XML declaration.
    ''' </summary>
    Public Function Create() As String
        Dim m_XML As String = ""
        m_XML += "<smil> "
        m_XML += "<head> "
        m_XML += "<layout> "
        ' The root layout and the background region both use the full resolution, e.g. 1920 by
        ' 1080, so the background starts at 0,0 and covers the whole screen.
        m_XML += "<root-layout width=""" & m_Resolution_X & """ height=""" & m_Resolution_Y & """ /> "
        m_XML += "<region regionName=""background"" top=""0"" left=""0"" width=""" & m_Resolution_X & """ height=""" & m_Resolution_Y & """ z-index=""1"" /> "
        ' The overlay takes PositionX/Y as left/top and Width/Height as its size, with z-index 2
        ' so it draws above the background; e.g. 100, 50, 640, 360 gives a 640x360 box whose right
        ' edge is at 740.
        m_XML += "<region regionName=""overlay"" left=""" & m_Position_X & """ top=""" & m_Position_Y & """ width=""" & m_Width & """ height=""" & m_Height & """ z-index=""2"" /> "
        m_XML += "</layout> "
        m_XML += "</head> "
        m_XML += "<body> "
        ' When looping, indefinite plays the image and video together and restarts them without end.
        If m_Loop Then
            m_XML += "<par repeatCount=""indefinite"">  "
        Else
            m_XML += "<par>  "
        End If
        ' The background image source is always picture.jpg; only the video source comes from this
        ' class.
        m_XML += "<img src=""picture.jpg"" region=""background"" /> "
        ' Escape turns &, <, >, quotes and apostrophes into entities, so a location like a&b.mp4
        ' keeps the attribute well formed.
        m_XML += "<video src=""" & System.Security.SecurityElement.Escape(m_Location) & """ region=""overlay"" />  "
        m_XML += "</par> "
        m_XML += "</body> "
        m_XML += "</smil>"

        Return m_XML
    End Function
End Class
End Namespace
