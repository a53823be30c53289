''' <summary>
''' Stores player settings, each in a private field behind a plain property, and turns them into one
''' XML configuration string. CrateConfigXML reads every value back through its property getter. It
''' builds a configuration root with a namespace, a security section with a fixed user and the
''' password, and a userPref section of prop elements keyed by dotted names. String values pass
''' through EscapeXml first, while the port number and the two Boolean flags are converted to text
''' directly. The result lands in the public strXMLconfig field and reflects the property values as
''' they were when the string was last built.
''' </summary>
Public Class SMILPlayerconfig

    ''' <summary>
    ''' Filled only by CrateConfigXML and holds Nothing until that method runs. It is a snapshot, so
    ''' setting a property afterwards leaves it unchanged until the XML is built again.
    ''' </summary>
    Public strXMLconfig As String

    ''' <summary>
    ''' Written as the text of the password element under security, next to the fixed user name.
    ''' </summary>
    Private mPassword As String

    Private mPlayerName As String
    Private mNetProxyType As String
    ''' <summary>
    ''' An Integer, so an unset port is 0 and is written as value="0"; neither this field nor its
    ''' property checks the range.
    ''' </summary>
    Private mNetProxyPort As Integer
    Private mNetProxyUser As String
    Private mNetProxyPassword As String

    Private mNetWifiSSID As String
    Private mNetWifiAuthentication As String
    Private mNetWifiEncryption As String
    Private mNetWifiPassword As String

    ''' <summary>
    ''' Unset Boolean flags default to False, and that is what the XML carries if the property is
    ''' never assigned.
    ''' </summary>
    Private mNetEthernetDhcpEnabled As Boolean
    Private mNetEthernetDhcpVendorClass As String
    Private mNetEthernetIP As String
    Private mNetEthernetNetmask As String
    Private mNetEthernetGateway As String
    Private mNetEthernetDomain As String
    ''' <summary>
    ''' DNS servers live in a single string, so more than one server has to be combined by the
    ''' caller; the class writes the string as one value.
    ''' </summary>
    Private mNetEthernetDnsServers As String

    Private mTimeTzDescription As String
    Private mTimeTzCode As String

    Private mTimeAutoUpdateProtocol As String
    Private mTimeAutoUpdateServer As String

    ''' <summary>
    ''' Display and audio settings are kept as strings, so any numeric meaning is left to the
    ''' caller; the class writes them verbatim after escaping.
    ''' </summary>
    Private mDisplayFormat As String
    Private mDisplayBrightness As String

    Private mAudioSoundLevel As String

    Private mContentbBootFromServer As Boolean
    ''' <summary>
    ''' Written escaped into content.serverUrl, with no URL check made here.
    ''' </summary>
    Private mContentServerUrl As String

    ''' <summary>
    ''' Both reboot fields are free text; no day list or time format is checked before they are
    ''' written.
    ''' </summary>
    Private mTaskScheduledRebootDays As String
    Private mTaskScheduledRebootTime As String


    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property

    Public Property PlayerName() As String
        Get
            Return mPlayerName
        End Get
        Set(ByVal Value As String)
            mPlayerName = Value
        End Set
    End Property

    Public Property NetProxyType() As String
        Get
            Return mNetProxyType
        End Get
        Set(ByVal Value As String)
            mNetProxyType = Value
        End Set
    End Property

    Public Property NetProxyPort() As Integer
        Get
            Return mNetProxyPort
        End Get
        Set(ByVal Value As Integer)
            mNetProxyPort = Value
        End Set
    End Property

    Public Property NetProxyUser() As String
        Get
            Return mNetProxyUser
        End Get
        Set(ByVal Value As String)
            mNetProxyUser = Value
        End Set
    End Property

    Public Property NetProxyPassword() As String
        Get
            Return mNetProxyPassword
        End Get
        Set(ByVal Value As String)
            mNetProxyPassword = Value
        End Set
    End Property
    Public Property NetWifiSSID() As String
        Get
            Return mNetWifiSSID
        End Get
        Set(ByVal Value As String)
            mNetWifiSSID = Value
        End Set
    End Property

    Public Property NetWifiAuthentication() As String
        Get
            Return mNetWifiAuthentication
        End Get
        Set(ByVal Value As String)
            mNetWifiAuthentication = Value
        End Set
    End Property

    Public Property NetWifiEncryption() As String
        Get
            Return mNetWifiEncryption
        End Get
        Set(ByVal Value As String)
            mNetWifiEncryption = Value
        End Set
    End Property

    Public Property NetWifiPassword() As String
        Get
            Return mNetWifiPassword
        End Get
        Set(ByVal Value As String)
            mNetWifiPassword = Value
        End Set
    End Property

    Public Property NetEthernetDhcpEnabled() As Boolean
        Get
            Return mNetEthernetDhcpEnabled
        End Get
        Set(ByVal Value As Boolean)
            mNetEthernetDhcpEnabled = Value
        End Set
    End Property

    Public Property NetEthernetDhcpVendorClass() As String
        Get
            Return mNetEthernetDhcpVendorClass
        End Get
        Set(ByVal Value As String)
            mNetEthernetDhcpVendorClass = Value
        End Set
    End Property

    Public Property NetEthernetIP() As String
        Get
            Return mNetEthernetIP
        End Get
        Set(ByVal Value As String)
            mNetEthernetIP = Value
        End Set
    End Property

    Public Property NetEthernetNetmask() As String
        Get
            Return mNetEthernetNetmask
        End Get
        Set(ByVal Value As String)
            mNetEthernetNetmask = Value
        End Set
    End Property

    Public Property NetEthernetGateway() As String
        Get
            Return mNetEthernetGateway
        End Get
        Set(ByVal Value As String)
            mNetEthernetGateway = Value
        End Set
    End Property

    Public Property NetEthernetDomain() As String
        Get
            Return mNetEthernetDomain
        End Get
        Set(ByVal Value As String)
            mNetEthernetDomain = Value
        End Set
    End Property

    Public Property NetEthernetDnsServers() As String
        Get
            Return mNetEthernetDnsServers
        End Get
        Set(ByVal Value As String)
            mNetEthernetDnsServers = Value
        End Set
    End Property

    Public Property TimeTzDescription() As String
        Get
            Return mTimeTzDescription
        End Get
        Set(ByVal Value As String)
            mTimeTzDescription = Value
        End Set
    End Property

    Public Property TimeTzCode() As String
        Get
            Return mTimeTzCode
        End Get
        Set(ByVal Value As String)
            mTimeTzCode = Value
        End Set
    End Property

    Public Property TimeAutoUpdateProtocol() As String
        Get
            Return mTimeAutoUpdateProtocol
        End Get
        Set(ByVal Value As String)
            mTimeAutoUpdateProtocol = Value
        End Set
    End Property

    Public Property TimeAutoUpdateServer() As String
        Get
            Return mTimeAutoUpdateServer
        End Get
        Set(ByVal Value As String)
            mTimeAutoUpdateServer = Value
        End Set
    End Property

    Public Property DisplayFormat() As String
        Get
            Return mDisplayFormat
        End Get
        Set(ByVal Value As String)
            mDisplayFormat = Value
        End Set
    End Property

    Public Property DisplayBrightness() As String
        Get
            Return mDisplayBrightness
        End Get
        Set(ByVal Value As String)
            mDisplayBrightness = Value
        End Set
    End Property

    Public Property AudioSoundLevel() As String
        Get
            Return mAudioSoundLevel
        End Get
        Set(ByVal Value As String)
            mAudioSoundLevel = Value
        End Set
    End Property

    Public Property ContentbBootFromServer() As Boolean
        Get
            Return mContentbBootFromServer
        End Get
        Set(ByVal Value As Boolean)
            mContentbBootFromServer = Value
        End Set
    End Property


    Public Property ContentServerUrl() As String
        Get
            Return mContentServerUrl
        End Get
        Set(ByVal Value As String)
            mContentServerUrl = Value
        End Set
    End Property

    Public Property TaskScheduledRebootDays() As String
        Get
            Return mTaskScheduledRebootDays
        End Get
        Set(ByVal Value As String)
            mTaskScheduledRebootDays = Value
        End Set
    End Property


    Public Property TaskScheduledRebootTime() As String
        Get
            Return mTaskScheduledRebootTime
        End Get
        Set(ByVal Value As String)
            mTaskScheduledRebootTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the whole document in one pass by appending fragments in a fixed order, so the order
    ''' of prop elements in the output follows these statements, not any sorting. Chr(34), the
    ''' double quote character, delimits every attribute value.
    ''' </summary>
    Private Sub CrateConfigXML()

        ' Plain assignment here, not &=, discards any earlier result so repeated builds do not
        ' pile up documents; no XML declaration is written before the root element.
        strXMLconfig = "<configuration xmlns=" & Chr(34) & "http://schemas.adfotain.org/config-1.0" & Chr(34) & ">"
        strXMLconfig &= "<security>"
        ' The user element is a fixed literal; only the password beneath it comes from the
        ' settings.
        strXMLconfig &= "<user>admin</user>"
        strXMLconfig &= "<password>" & EscapeXml(Password) & "</password>"
        strXMLconfig &= "</security>"

        strXMLconfig &= "<userPref>"
        ' Pattern for every prop element: a fixed key in name and the escaped setting in value.
        ' For example a player name of Hall "A" & B becomes value="Hall &quot;A&quot; &amp; B", so
        ' the inner quotes cannot end the attribute early.
        strXMLconfig &= "<prop name=" & Chr(34) & "info.playerName" & Chr(34) & " value=" & Chr(34) & EscapeXml(PlayerName) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.proxy.type" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetProxyType) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.proxy.host" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetProxyUser) & Chr(34) & "/>"
        ' The port goes in without EscapeXml because Integer text is only digits and possibly a
        ' minus sign, none of which need escaping.
        strXMLconfig &= "<prop name=" & Chr(34) & "net.proxy.port" & Chr(34) & " value=" & Chr(34) & NetProxyPort & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.proxy.user" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetProxyUser) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.proxy.password" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetProxyPassword) & Chr(34) & "/>"

        strXMLconfig &= "<prop name=" & Chr(34) & "net.wifi.ssid" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetWifiSSID) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.wifi.authentication" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetWifiAuthentication) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.wifi.encryption" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetWifiEncryption) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.wifi.password" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetWifiPassword) & Chr(34) & "/>"

        ' Boolean.ToString yields True or False with a capital first letter, and that exact text
        ' is what appears in the value attribute.
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.dhcp.enabled" & Chr(34) & " value=" & Chr(34) & NetEthernetDhcpEnabled.ToString & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.dhcp.vendorClass" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetDhcpVendorClass) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.ip" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetIP) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.netmask" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetNetmask) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.gateway" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetGateway) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.domain" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetDomain) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "net.ethernet.dnsServers" & Chr(34) & " value=" & Chr(34) & EscapeXml(NetEthernetDnsServers) & Chr(34) & "/>"

        strXMLconfig &= "<prop name=" & Chr(34) & "time.tzDescription" & Chr(34) & " value=" & Chr(34) & EscapeXml(TimeTzDescription) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "time.tzCode" & Chr(34) & " value=" & Chr(34) & EscapeXml(TimeTzCode) & Chr(34) & "/>"

        strXMLconfig &= "<prop name=" & Chr(34) & "time.autoUpdate.protocol" & Chr(34) & " value=" & Chr(34) & EscapeXml(TimeAutoUpdateProtocol) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "time.autoUpdate.server" & Chr(34) & " value=" & Chr(34) & EscapeXml(TimeAutoUpdateServer) & Chr(34) & "/>"

        strXMLconfig &= "<prop name=" & Chr(34) & "display.format" & Chr(34) & " value=" & Chr(34) & EscapeXml(DisplayFormat) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "display.brightness" & Chr(34) & " value=" & Chr(34) & EscapeXml(DisplayBrightness) & Chr(34) & "/>"

        strXMLconfig &= "<prop name=" & Chr(34) & "audio.soundLevel" & Chr(34) & " value=" & Chr(34) & EscapeXml(AudioSoundLevel) & Chr(34) & "/>"

        ' Same Boolean conversion as the DHCP flag, giving True or False.
        strXMLconfig &= "<prop name=" & Chr(34) & "content.bootFromServer" & Chr(34) & " value=" & Chr(34) & ContentbBootFromServer.ToString & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "content.serverUrl" & Chr(34) & " value=" & Chr(34) & EscapeXml(ContentServerUrl) & Chr(34) & "/>"

        ' Days and time are escaped like the other strings but otherwise passed through unchanged.
        strXMLconfig &= "<prop name=" & Chr(34) & "task.scheduledReboot.days" & Chr(34) & " value=" & Chr(34) & EscapeXml(TaskScheduledRebootDays) & Chr(34) & "/>"
        strXMLconfig &= "<prop name=" & Chr(34) & "task.scheduledReboot.time" & Chr(34) & " value=" & Chr(34) & EscapeXml(TaskScheduledRebootTime) & Chr(34) & "/>"

        ' Closing tags are appended in reverse order of opening so userPref nests inside
        ' configuration; no whitespace or line breaks are added anywhere in the string.
        strXMLconfig &= "</userPref>"
        strXMLconfig &= "</configuration>"

    End Sub

    ''' <summary>
    ''' SecurityElement.Escape replaces the five XML special characters &lt;, &gt;, &amp;, " and '
    ''' with entity references. One helper therefore serves both element text and double-quoted
    ''' attribute values.
    ''' </summary>
    Private Function EscapeXml(ByVal s As String) As String
        Return System.Security.SecurityElement.Escape(s)
    End Function

End Class
