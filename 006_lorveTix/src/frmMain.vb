' Runs as a tray window that polls one configured booking source at a fixed interval and syncs its
' events into the NV tables of a SQL Server database. On load, timRetryDBConnect retries
' LoadConfiguration until the database answers. DBConnected then checks the license and starts
' timPolling. Each poll reloads the configuration, flags every room when the day has changed, and
' dispatches on intIFCTypeID to one Run method: text files (local or via FTP), a spreadsheet, an
' OLE DB view, an HTTP XML service, XML files, Exchange calendars, or the room Changed flags
' alone. Run methods fill the shared viewMAXInterfaceItems list through a Transfer method per
' record; an AutoCollection or AutoXML method then compares each item with NVInterface by hash or
' timestamp and calls Validate, Insert or Update and Transfer on the matching *2viewMAX class.
' When bolChanged is set the poll ends with viewMAXUpdate.CreateDisplays, and all status text
' flows through LogMessage into strMessage.
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Security
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.Mail
Imports System.Xml
Imports System.Threading
Imports talvaTix.viewMAXLog
Imports lorveTix.XMLItems
Imports lorveTix.FidelioV8
Imports lorveTix.FidelioOpera
Imports lorveTix.MicrosoftExcel
Imports lorveTix.CynoRia
Imports lorveTix.CSVImport
Imports lorveTix.Protel
Imports lorveTix.BankettProfi
Imports lorveTix.ExchangeWS
Imports lorveTix.viewMAXInterface
Imports lorveTix.viewMAXInfoboard

Imports System.Xml.Serialization

Imports Microsoft.Exchange.WebServices.Data
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
''' <summary>
''' Settings loaded by LoadConfiguration live partly in Shared fields, so the Shared helpers
''' GetRoomDetails, GetRoomID and LogMessage can reach strDBConnection, bolWriteLog and strMessage
''' without an instance. The IFC fields are per instance and are read only by the Run and Transfer
''' methods of this form.
''' </summary>
Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Items hold PublishingType as an Integer, so the order of these members must stay as it
    ''' is. vmNo marks an item that is skipped when the NVInterface table is checked.
    ''' </summary>
    Public Enum PublishingType
        vmNo
        vmAll
        vmRoomOnly
        vmPublicOnly
    End Enum

    ''' <summary>
    ''' timPolling_Tick compares intIFCTypeID, which is NVInterfaceTypes.ID, directly with these
    ''' members. Member N therefore must match the type row whose ID is N: ID 0 is vmNoInterface,
    ''' and ID 5 selects vmCSVText and thus RunCSVInterface. Reordering or inserting members
    ''' reroutes every installation to a different source.
    ''' </summary>
    Public Enum InterfaceType
        vmNoInterface
        vmMFSuite8
        vmMFOpera
        vmMSExcel
        vmCynoRia
        vmCSVText
        vmProtelXML
        vmWeb
        vmBankettProfi
        vmMSExchange
    End Enum

    Public Enum TerminalType
        vmRoomDisplay
        vmPublicDisplay
        vmExternDisplay
        vmClusterDisplay
        vmGroupDisplay
    End Enum

    Public Enum PlayerType
        vmNoPlayer
        vmMPlayer
        vmFlashPlayer
    End Enum

    Public Enum ImageType
        vmDefaultScreen
        vmScreen
        vmPublicScreen
        vmImage
        vmAnimation
        vmPublicMultiScreen
        vmMultiScreen
        vmPublicDefaultScreen
        vmRemoteControlCommand
        vmMovie
        vmMovieSys
    End Enum

    ''' <summary>
    ''' Handed together with the stored license key to DecodeLicense in LicenseCheck.
    ''' </summary>
    Public Const netMAXkey As String = "LICENSE_KEY_PLACEHOLDER"
    ''' <summary>
    ''' Set on each configuration load from IFCLogging, where only 1 turns it on. LogMessage uses it
    ''' to decide whether every message goes to WriteToLog or only messages containing ERROR.
    ''' </summary>
    Public Shared bolWriteLog As Boolean                '# Configuration: Write to Logfile
    ''' <summary>
    ''' Only LicenseCheck sets this flag. It is reset to False before each check and becomes True
    ''' only when the checksum, the name sum, the expiry date and the program-code bit all pass.
    ''' </summary>
    Public Shared bolLicenseValid As Boolean = False    '# Validate License Number for number of rooms...
    Public Shared bolAutoPS As Boolean = False          '# Configuration: automatic Powerschedule to display
    ''' <summary>
    ''' LoadConfiguration stores the inverse of BigDispAllRoom: a value of 0 or null makes this
    ''' True, and any other number makes it False.
    ''' </summary>
    Public Shared bolIncludeAllRoom As Boolean = False  '# Configuration: Interface Auto Active Rooms
    Public Shared intQuality As Integer = 95            '# Use Quality factor for images
    Public Shared intBrightness As Integer = 3
    Public Shared intDayAdvance As Integer = 0
    ''' <summary>
    ''' Loaded from PreStartTime, PostEndTime, PublicPreStartTime and PublicPostEndTime; each null
    ''' column resets its value to 0.
    ''' </summary>
    Public Shared intPreStart As Integer = 0
    Public Shared intPostEnd As Integer = 0
    Public Shared intPublicPreStart As Integer = 0
    Public Shared intPublicPostEnd As Integer = 0
    ''' <summary>
    ''' Raised by RunWebInterface and by the day change in timPolling_Tick. timPolling_Tick clears
    ''' it right after calling viewMAXUpdate.CreateDisplays, so one raised flag triggers exactly one
    ''' rebuild of the screens.
    ''' </summary>
    Public Shared bolChanged As Boolean = False         '### is set if a commit is done, so the screens are getting updated
    ''' <summary>
    ''' Each import sets this before running: RunV8Interface sets it True, and the Opera, Excel,
    ''' CSV, Protel and BankettProfi imports set it False. The CynoRia, Exchange and Web paths leave
    ''' whatever value the previous poll left.
    ''' </summary>
    Public Shared bolAllowOverlapping As Boolean        '### is defined for each interface -> DB or Text... Needs to be in configuration 
    Public Shared bolShowNextEvent As Boolean           '# Configuration Allow displaying next Event
    Public Shared bolNextDayEventsEnabled As Boolean    '# Configuration Show next days events at specific time
    ''' <summary>
    ''' LoadConfiguration falls back to the same 22:00:00 text when EventNextDayPublishTime is null.
    ''' The text is converted implicitly to a Date holding only that time.
    ''' </summary>
    Public Shared datNextDayEventsStartTime As Date = "22:00:00"    '# Configuration Show next days events at specific time
    ''' <summary>
    ''' Stored as hours in whole or half steps, as returned by ConvertTimeToDouble. CynoRia rows
    ''' with a null start time and Exchange all-day events add these hours to midnight.
    ''' </summary>
    Public Shared dblDefaultStartTime As Double = 7     '# Configuration Default Start Time for Booking System
    Public Shared dblDefaultEndTime As Double = 19      '# Configuration Default End Time for Booking System
    ''' <summary>
    ''' An upper bound of 2 gives three slots. LoadConfiguration fills them from DefaultText1 to
    ''' DefaultText3 and uses empty strings for null columns.
    ''' </summary>
    Public Shared strDefaultText(2) As String           '# Configuration Default Text according the Booking Status
    ''' <summary>
    ''' Holds the text shown in txtStatus. LogMessage prepends each line so the newest comes first
    ''' and cuts the whole text to 20000 characters. DBConnected (without logging) and the
    ''' no-interface branch of timPolling_Tick overwrite it completely.
    ''' </summary>
    Public Shared strMessage As String                  '#
    Public Shared strLogFile As String                  '#
    ''' <summary>
    ''' Passed as the last argument to every *2viewMAX.Transfer call. It defaults to ./. when the
    ''' configuration column is null.
    ''' </summary>
    Public Shared strDoNotShow As String                '# Configuration: do not show String
    Public Shared strQRBookingURL As String             '# Configuration: QR Code Online Booking Website URL
    Public Shared strPrivateMessage As String           '# Configuration: Private Event Message
    ''' <summary>
    ''' Read from My.Settings in frmMain_Load. Every database helper opens its own connection with
    ''' this string.
    ''' </summary>
    Public Shared strDBConnection As String             '# Configuration: SQL Connection String
    ''' <summary>
    ''' Used as the tray icon text and as the module name passed to WriteToLog.
    ''' </summary>
    Public Shared viewMAXModule As String = "viewMAX Interface"
    Private objThread As System.Threading.Thread
    '### Interface Objects and Variables
    Private FidelioV8Items As New FidelioV8ItemCollection
    ''' <summary>
    ''' Shared working list for all imports. Each Run method, or the Transfer method it calls,
    ''' clears it, and Transfer methods append one item per accepted record. The AutoCollection or
    ''' AutoXML method that follows checks the items against NVInterface and hands the list to the
    ''' matching Transfer.
    ''' </summary>
    Private viewMAXInterfaceItems As New viewMAXInterfaceCollection
    ''' <summary>
    ''' Holds NVInterfaceTypes.ID of the configured source. timPolling_Tick matches it against
    ''' InterfaceType, and 0 means no interface.
    ''' </summary>
    Private intIFCTypeID As Integer = 0                         '### ID of selected Interfacetype
    ''' <summary>
    ''' Holds three column positions into a tab-split line and is used only by
    ''' TransferOpera2viewMAX. Position 0 supplies CustomerName, Notes1 and DisplayText; positions 1
    ''' and 2 supply Notes2 and Notes3. Null configuration columns give 5, 2 and 2.
    ''' </summary>
    Private intIFCField(2) As Integer                           '# Configuration Assign field to Database specific 
    Private intIFCExchangeVersion As Integer                    '# Configuration Exchange Version: 2007 = 0, 2010 = 1, 2013 = 2.
    Private intIFCExchangeAutodiscover As Integer               '# Configuration Exchange Autodiscover: 0 = NO, 1 = YES.
    Private intIFCSeparationChar As Integer = 9    '# Tab = '\t'    '### Separation Character
    ''' <summary>
    ''' Code page number given to Encoding.GetEncoding for every file and stream read; 65001 is
    ''' UTF-8. LoadConfiguration sets it to 0 when the column is null, and GetEncoding(0) returns
    ''' the system default code page.
    ''' </summary>
    Private intIFCEncoding As Integer = 65001       '# Configuration UTF-8 = 1252
    ''' <summary>
    ''' LoadConfiguration fills this from the same IFCSeparationChar column as intIFCSeparationChar,
    ''' converted with ChrW, so 59 gives ';'. Only TransferCSV2viewMAX splits on it;
    ''' RunOperaInterface always splits on a tab.
    ''' </summary>
    Private chrIFCSeparation As Char = ChrW(9)             '### Separation Character
    ''' <summary>
    ''' Holds comma-separated index:Field pairs such as 0:InterfaceID,1:RoomName,2:Notes1. The
    ''' Excel, CynoRia and CSV transfers use it to map column positions to item fields. An empty
    ''' schema makes the index conversion fail inside each row's Try, so no row is added.
    ''' </summary>
    Private strIFCDataSchema As String                          '### All Interface Fields
    ''' <summary>
    ''' Sheet name that RunExcelInterface places into its query as [name$].
    ''' </summary>
    Private strIFCImportTable As String                         '# Configuration Excel Import Table
    ''' <summary>
    ''' Used as the FTP login by FTPDownloadFile and as the database login by RunCynoRiaInterface,
    ''' together with strIFCPassword.
    ''' </summary>
    Private strIFCUser As String                                '# Configuration Interface User
    Private strIFCPassword As String                            '# Configuration Interface Password
    ''' <summary>
    ''' Together with strIFCExchangePassword and strIFCExchangeDomain, this forms the
    ''' NetworkCredential of the Exchange service. Autodiscover also starts from this account
    ''' address.
    ''' </summary>
    Private strIFCExchangeAccount As String                     '# Configuration Exchange Mailbox
    Private strIFCExchangeDomain As String                      '# Configuration Exchange User Domain
    Private strIFCExchangePassword As String                    '# Configuration Exchange Password
    Private encIFCEncoding As Encoding                          '# Configuration UTF-8 = 1252
    Private bolDBConnected As Boolean = False
    ''' <summary>
    ''' Stays True until the first poll, so that poll only records today's date in labDate without
    ''' flagging every room as changed.
    ''' </summary>
    Private bolStartUp As Boolean = True                        '### Initialize after program start
    Private bolParseType As Boolean = True                      '# Configuration Parse text with type definition
    ''' <summary>
    ''' Not reassigned in this form, so FTP downloads run in active mode.
    ''' </summary>
    Private bolFTPPassive As Boolean = False                    '# Configuration FTP Passive or Active
    '### System Tray
    Private ntiInterface As New NotifyIcon

    ''' <summary>
    ''' Load is wired with AddHandler after InitializeComponent because frmMain_Load has no Handles
    ''' clause. All controls it touches therefore already exist when it runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf frmMain_Load
    End Sub

    ''' <summary>
    ''' Takes the connection string from My.Settings, puts the window into the system tray, shows
    ''' today's date for the day-change check in timPolling_Tick, restores the saved window bounds
    ''' and starts timRetryDBConnect, which loads the configuration and starts polling.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            strDBConnection = My.Settings.ConnectionString

            ntiInterface.Icon = Me.Icon
            ntiInterface.Text = viewMAXModule
            ' The form hides itself on every Deactivate, so this tray icon and its Click handler
            ' are the way back to the window.
            ntiInterface.Visible = True

            AddHandler ntiInterface.Click, AddressOf ntiInterface_Click

            labDate.Text = Today.ToShortDateString

            With Me
                ' WindowState and bounds come from the user settings written in
                ' frmMain_FormClosing. Bounds are saved there only while the window is not
                ' maximized.
                .WindowState = My.Settings.WindowState
                .Top = My.Settings.top
                .Left = My.Settings.left
                .Width = My.Settings.width
                .Height = My.Settings.height
            End With

            ' Even when the database is unreachable, the form still opens, and
            ' timRetryDBConnect_Tick keeps trying.
            timRetryDBConnect.Enabled = True

        Catch ex As Exception
            ' An exception before this point, such as an invalid saved setting, is only written to
            ' the console and leaves the retry timer off, so nothing loads.
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Hiding on each loss of focus keeps the program in the tray. ntiInterface_Click shows the
        ' window again.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs once the configuration has loaded. It shows the license result, unlocks the panel and
    ''' starts both timers using the polling interval in seconds from labInterval.
    ''' </summary>
    Private Sub DBConnected()
        labLicense.Text = LicenseCheck()
        panMain.Enabled = True

        ' timProgress fires ten times per polling period. With 120 seconds, timPolling waits
        ' 120000 ms and timProgress 12000 ms, and each progress tick takes 10 off the bar that
        ' starts at 100.
        timPolling.Interval = CInt(labInterval.Text) * 1000
        timProgress.Interval = CInt(labInterval.Text) * 100
        timPolling.Enabled = True

        labInterval.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
        txtControl.BackColor = Color.PaleGreen
        timProgress.Enabled = True

        ' With logging on, the banner goes through LogMessage, which prepends each line, so the
        ' banner appears bottom-up in txtStatus and is also written to the log. Without logging,
        ' the banner replaces strMessage directly in top-down order.
        If bolWriteLog Then
            tmiShowLog.Enabled = True
            LogMessage("============================")
            LogMessage(" Interface Type: " & labHeader.Text)
            LogMessage(" Program Version: " & Application.ProductVersion)
            LogMessage(" Codepage: " & intIFCEncoding.ToString())
            LogMessage(" Write To Log: " & bolWriteLog)
            LogMessage("============================")
            LogMessage(" Starting Interface ...")
        Else
            tmiShowLog.Enabled = False
            strMessage = ""
            strMessage = strMessage & "[" & Now.ToString("HH:mm") & "]  Starting Interface ..." & vbNewLine
            strMessage = strMessage & "============================" & vbNewLine
            strMessage = strMessage & " Write To Log: " & bolWriteLog & vbNewLine
            strMessage = strMessage & " Program Version: " & Application.ProductVersion & vbNewLine
            strMessage = strMessage & " Interface Type: " & labHeader.Text & vbNewLine
            strMessage = strMessage & " Codepage: " & intIFCEncoding.ToString() & vbNewLine
            strMessage = strMessage & "============================" & vbNewLine
        End If
        txtStatus.Text = strMessage
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Placing the caret at the very start keeps the newest lines, which LogMessage puts at the
        ' top, in view and leaves no text selected.
        txtStatus.Select(0, 0)
    End Sub

    ''' <summary>
    ''' Returns the hotel name when the license is valid and "Demo Version" when it is not or on any
    ''' error. It returns Nothing when DecodeLicense reports an invalid key, which leaves labLicense
    ''' empty.
    ''' </summary>
    Private Function LicenseCheck() As String
        Dim intVal1 As Integer          '##### Variables are declared outside of the loop
        Dim intVal2 As Integer
        Dim strLicenseKey As String
        Dim strSQLQuery As String = ""

        Dim strHotel As String = ""
        Dim strCheckSum As String = ""

        strLicenseKey = ""
        intVal1 = 0
        intVal2 = 0


        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                ' Only the first NVConfig row is read. Dashes are stripped from the key before
                ' decoding, and null columns leave empty strings.
                strSQLQuery = "select Hotelname, LicenseKey from NVConfig"
                Using SqlCommand As New SqlCommand(strSQLQuery, SqlConnection)
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader
                        If SqlDataReader.Read Then
                            If Not (IsDBNull(SqlDataReader.Item("HotelName"))) Then strHotel = SqlDataReader.Item("HotelName").ToString
                            If Not (IsDBNull(SqlDataReader.Item("Licensekey"))) Then strLicenseKey = Replace(SqlDataReader.Item("Licensekey").ToString, "-", "")
                        End If
                        SqlDataReader.Close()
                    End Using
                End Using
            End Using

            ' Reset before decoding, so every early Return below leaves the license invalid.
            bolLicenseValid = False

            Dim decLicense As New DecodeLicense(strLicenseKey, netMAXkey)
            decLicense.GetLicense()

            If Not decLicense.ValidKey Then Return Nothing

            strCheckSum = decLicense.CheckSum

            ' The checksum's last two hex digits give a 1-based position in the hotel name, and
            ' the character at that position must equal the checksum's first two hex digits. For a
            ' name starting with A, a checksum ending in 01 needs 41 at the front, because A is
            ' 65. A position past the end of the name makes Asc fail and ends in the Catch.
            If Asc(Mid(strHotel, CInt("&h" & Strings.Right(strCheckSum, 2)))) = CInt("&h" & Strings.Left(strCheckSum, 2)) Then
                intVal2 = 0
                ' Sums the character codes of the whole name; for the name AB this gives 65 + 66 =
                ' 131.
                For intVal1 = 1 To Len(strHotel)
                    intVal2 += Asc(Mid(strHotel, intVal1, 1))
                Next intVal1

                ' The sum in hex, padded to four digits, must equal checksum characters 3 to 6. A
                ' sum of 131 is 83 in hex, so 0083 is expected. An expiry date equal to today
                ' still counts as valid.
                If Strings.Right("0000" & Hex(intVal2).ToString, 4) = Mid(strCheckSum, 3, 4) Then
                    If decLicense.ExpirationDate.Date >= Now.Date Then bolLicenseValid = True
                End If
            End If

            '# Needs to be on	
            If ((CInt("&h" & decLicense.ProgramCode(0)) And &H1) <> &H1) Then bolLicenseValid = False
            ' Before this point, the lowest bit of the first program-code character, read as hex,
            ' must have been set. A value of 1 or 3 keeps a valid license; 2 turns it back into
            ' the demo result even after all other checks passed.
            If bolLicenseValid Then Return strHotel Else Return "Demo Version"

        Catch ex As Exception
            LogMessage("ERROR > " & ex.ToString)
            Return "Demo Version"

        End Try

    End Function

    ''' <summary>
    ''' Reads one NVConfig row joined to its NVInterfaceTypes row into the shared and instance
    ''' settings, with a fixed default for every null column. It runs on every poll, so database
    ''' edits take effect on the next poll. It returns False only when an exception occurs, which
    ''' makes timRetryDBConnect retry.
    ''' </summary>
    Private Function LoadConfiguration() As Boolean
        Dim strSQLQuery As String = ""

        LoadConfiguration = True
        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                strSQLQuery = "select "
                strSQLQuery = strSQLQuery & "AutoUpdateBigDisp, BigDisplayUpdated, BigDispAllRoom, ShowNextEvent, "
                strSQLQuery = strSQLQuery & "IFCType, IFCAddress, IFCPollingInterval, IFCLogging, IFCDoNotShow, "
                strSQLQuery = strSQLQuery & "IFCDataSchema, IFCImportTable, IFCSeparationChar, IFCEncoding, "
                strSQLQuery = strSQLQuery & "IFCField_1, IFCField_2, IFCField_3, IFCUser, IFCPassword, "
                strSQLQuery = strSQLQuery & "IFCExchangeAccount, IFCExchangeDomain, IFCExchangePassword, IFCExchangeVersion, IFCExchangeAutodiscover, "
                strSQLQuery = strSQLQuery & "PublicPreStartTime, PublicPostEndTime, PreStartTime, PostEndTime, "
                strSQLQuery = strSQLQuery & "EventNextDayPublishEnabled, EventNextDayPublishTime, EventDefaultStartTime, EventDefaultEndTime, "
                strSQLQuery = strSQLQuery & "NVInterfaceTypes.ID InterfaceID, NVInterfaceTypes.Name InterfaceName, "
                strSQLQuery = strSQLQuery & "DefaultText1, DefaultText2, DefaultText3, DefaultPrivateMessage, "
                strSQLQuery = strSQLQuery & "DefaultQRCodeBookingURL "
                strSQLQuery = strSQLQuery & "from NVConfig, NVInterfaceTypes "
                ' This is an inner join, so an IFCType with no matching type row returns no row at
                ' all, and the previous settings stay unchanged.
                strSQLQuery = strSQLQuery & "where NVConfig.IFCType = NVInterfaceTypes.ID"

                Using SqlCommand As New SqlCommand(strSQLQuery, SqlConnection)
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader

                        If SqlDataReader.Read Then

                            ' Any nonzero number turns automatic updates on; a value of 0 or null
                            ' turns them off.
                            If Not (IsDBNull(SqlDataReader.Item("AutoUpdateBigDisp"))) Then
                                If CInt(SqlDataReader.Item("AutoUpdateBigDisp")) = 0 Then
                                    bolAutoPS = False
                                Else
                                    bolAutoPS = True
                                End If
                            Else
                                bolAutoPS = False
                            End If

                            ' The flag is inverted: a BigDispAllRoom of 0 or null sets
                            ' bolIncludeAllRoom to True, and any other value sets it to False.
                            If Not (IsDBNull(SqlDataReader.Item("BigDispAllRoom"))) Then
                                If CInt(SqlDataReader.Item("BigDispAllRoom")) = 0 Then
                                    bolIncludeAllRoom = True
                                Else
                                    bolIncludeAllRoom = False
                                End If
                            Else
                                bolIncludeAllRoom = True
                            End If


                            '# Configuration Pre-Start, Post-End Time Public Screen
                            If Not (IsDBNull(SqlDataReader.Item("PublicPreStartTime"))) Then
                                ' The column value is assigned without explicit conversion. A
                                ' value that cannot convert to Integer raises an exception, and
                                ' the whole load then returns False.
                                intPublicPreStart = SqlDataReader.Item("PublicPreStartTime")
                            Else
                                intPublicPreStart = 0
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("PublicPostEndTime"))) Then
                                intPublicPostEnd = SqlDataReader.Item("PublicPostEndTime")
                            Else
                                intPublicPostEnd = 0
                            End If

                            '# Configuration Pre-Start, Post-End Time Room Display
                            If Not (IsDBNull(SqlDataReader.Item("PreStartTime"))) Then
                                intPreStart = SqlDataReader.Item("PreStartTime")
                            Else
                                intPreStart = 0
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("PostEndTime"))) Then
                                intPostEnd = SqlDataReader.Item("PostEndTime")
                            Else
                                intPostEnd = 0
                            End If


                            If Not (IsDBNull(SqlDataReader.Item("EventNextDayPublishEnabled"))) Then
                                If CInt(SqlDataReader.Item("EventNextDayPublishEnabled")) = 0 Then
                                    bolNextDayEventsEnabled = False
                                Else
                                    bolNextDayEventsEnabled = True
                                End If
                            Else
                                bolNextDayEventsEnabled = False
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("EventNextDayPublishTime"))) Then
                                ' The value is converted implicitly to Date. The fallback text is
                                ' converted the same way as the field's initializer.
                                datNextDayEventsStartTime = SqlDataReader.Item("EventNextDayPublishTime")
                            Else
                                datNextDayEventsStartTime = "22:00:00"
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("EventDefaultStartTime"))) Then
                                ' ConvertTimeToDouble works on the value's text, so 07:45:00
                                ' becomes 7.5.
                                dblDefaultStartTime = ConvertTimeToDouble(SqlDataReader.Item("EventDefaultStartTime").ToString)
                            Else
                                dblDefaultStartTime = 7
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("EventDefaultEndTime"))) Then
                                dblDefaultEndTime = ConvertTimeToDouble(SqlDataReader.Item("EventDefaultEndTime").ToString)
                            Else
                                dblDefaultEndTime = 19
                            End If


                            If Not (IsDBNull(SqlDataReader.Item("ShowNextEvent"))) Then
                                ' A bit column arrives as a Boolean. A numeric value converts
                                ' implicitly, and any nonzero value becomes True.
                                bolShowNextEvent = SqlDataReader.Item("ShowNextEvent")
                            Else
                                bolShowNextEvent = False
                            End If

                            ' A missing type ID becomes 0, which timPolling_Tick handles as "No
                            ' Interface".
                            If Not (IsDBNull(SqlDataReader.Item("InterfaceID"))) Then
                                intIFCTypeID = SqlDataReader.Item("InterfaceID")
                            Else
                                intIFCTypeID = 0
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCDataSchema"))) Then
                                strIFCDataSchema = SqlDataReader.Item("IFCDataSchema").ToString
                            Else
                                strIFCDataSchema = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCAddress"))) Then
                                labIFCAddress.Text = SqlDataReader.Item("IFCAddress").ToString
                            Else
                                labIFCAddress.Text = "Missing URL or Path"
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCSeparationChar"))) Then
                                intIFCSeparationChar = SqlDataReader.Item("IFCSeparationChar")
                            Else
                                intIFCSeparationChar = 9
                            End If

                            ' A null column gives 0, so Encoding.GetEncoding later returns the
                            ' system default code page rather than the 65001 from the initializer.
                            If Not (IsDBNull(SqlDataReader.Item("IFCEncoding"))) Then
                                intIFCEncoding = SqlDataReader.Item("IFCEncoding")
                            Else
                                intIFCEncoding = 0
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCImportTable"))) Then
                                strIFCImportTable = SqlDataReader.Item("IFCImportTable").ToString
                            Else
                                strIFCImportTable = ""
                            End If


                            ' Reads the same column as intIFCSeparationChar and keeps it as a
                            ' character for Split, so the code 9 gives a tab.
                            If Not (IsDBNull(SqlDataReader.Item("IFCSeparationChar"))) Then
                                chrIFCSeparation = ChrW(SqlDataReader.Item("IFCSeparationChar"))
                            Else
                                chrIFCSeparation = ChrW(9)
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("InterfaceName"))) Then
                                labHeader.Text = SqlDataReader.Item("InterfaceName").ToString
                            Else
                                labHeader.Text = "No Interface"
                            End If

                            ' The interval is in seconds and stored as text in labInterval.
                            ' DBConnected and timPolling_Tick convert it with CInt and multiply it
                            ' into milliseconds.
                            If Not (IsDBNull(SqlDataReader.Item("IFCPollingInterval"))) Then
                                labInterval.Text = SqlDataReader.Item("IFCPollingInterval").ToString
                            Else
                                labInterval.Text = "120"
                            End If

                            ' Only the value 1 enables logging; any other number or null disables
                            ' it.
                            If Not (IsDBNull(SqlDataReader.Item("IFCLogging"))) Then
                                If CInt(SqlDataReader.Item("IFCLogging")) = 1 Then
                                    bolWriteLog = True
                                Else
                                    bolWriteLog = False
                                End If
                            Else
                                bolWriteLog = False
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCDoNotShow"))) Then
                                strDoNotShow = SqlDataReader.Item("IFCDoNotShow").ToString
                            Else
                                strDoNotShow = "./."
                            End If

                            ' Null columns give 5, 2 and 2. These are tab-column positions that
                            ' TransferOpera2viewMAX reads for the customer and notes fields.
                            If (IsDBNull(SqlDataReader.Item("IFCField_1"))) Then
                                intIFCField(0) = 5
                            Else
                                intIFCField(0) = SqlDataReader.Item("IFCField_1")
                            End If

                            If (IsDBNull(SqlDataReader.Item("IFCField_2"))) Then
                                intIFCField(1) = 2
                            Else
                                intIFCField(1) = SqlDataReader.Item("IFCField_2")
                            End If

                            If (IsDBNull(SqlDataReader.Item("IFCField_3"))) Then
                                intIFCField(2) = 2
                            Else
                                intIFCField(2) = SqlDataReader.Item("IFCField_3")
                            End If


                            If Not (IsDBNull(SqlDataReader.Item("IFCUser"))) Then
                                strIFCUser = SqlDataReader.Item("IFCUser").ToString
                            Else
                                strIFCUser = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCPassword"))) Then
                                strIFCPassword = SqlDataReader.Item("IFCPassword").ToString
                            Else
                                strIFCPassword = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("DefaultText1"))) Then
                                strDefaultText(0) = SqlDataReader.Item("DefaultText1").ToString
                            Else
                                strDefaultText(0) = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("DefaultText2"))) Then
                                strDefaultText(1) = SqlDataReader.Item("DefaultText2").ToString
                            Else
                                strDefaultText(1) = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("DefaultText3"))) Then
                                strDefaultText(2) = SqlDataReader.Item("DefaultText3").ToString
                            Else
                                strDefaultText(2) = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("DefaultPrivateMessage"))) Then
                                strPrivateMessage = SqlDataReader.Item("DefaultPrivateMessage").ToString
                            Else
                                strPrivateMessage = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("DefaultQRCodeBookingURL"))) Then
                                strQRBookingURL = SqlDataReader.Item("DefaultQRCodeBookingURL").ToString
                            Else
                                strQRBookingURL = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCExchangeAccount"))) Then
                                strIFCExchangeAccount = SqlDataReader.Item("IFCExchangeAccount").ToString
                            Else
                                strIFCExchangeAccount = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCExchangeDomain"))) Then
                                strIFCExchangeDomain = SqlDataReader.Item("IFCExchangeDomain").ToString
                            Else
                                strIFCExchangeDomain = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCExchangePassword"))) Then
                                strIFCExchangePassword = SqlDataReader.Item("IFCExchangePassword").ToString
                            Else
                                strIFCExchangePassword = ""
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCExchangeVersion"))) Then
                                intIFCExchangeVersion = SqlDataReader.Item("IFCExchangeVersion")
                            Else
                                intIFCExchangeVersion = 0
                            End If

                            If Not (IsDBNull(SqlDataReader.Item("IFCExchangeAutodiscover"))) Then
                                intIFCExchangeAutodiscover = SqlDataReader.Item("IFCExchangeAutodiscover")
                            Else
                                intIFCExchangeAutodiscover = 0
                            End If

                        End If

                        SqlDataReader.Close()
                    End Using
                End Using
            End Using
            ' Also reached when no row was read; the previous settings then remain and the caller
            ' still sees success.
            Return True
        Catch ex As Exception
            ' Errors go only to the console. Returning False keeps timRetryDBConnect trying on
            ' start-up.
            Console.WriteLine(ex.ToString)
            LoadConfiguration = False
        End Try
    End Function

    Private Function ConvertTimeToDouble(ByVal strTime As String) As Double
        ' Takes the first two characters as the hour and adds 0.5 when the minutes at positions 4
        ' and 5 are 30 or more, so 07:45 gives 7.5 and 18:15 gives 18. Minutes are rounded down to
        ' the half hour. A text whose first two characters are not a number throws out of this
        ' function, because only the minutes check is inside Try.
        Dim dblValue As Double = Strings.Left(strTime, 2)

        Try
            If Mid(strTime, 4, 2) >= 30 Then dblValue += 0.5

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

        Return dblValue
    End Function

    ''' <summary>
    ''' XmlTextReader's string constructor takes a file path or URL, so the xmlMarkup argument is
    ''' loaded from that location rather than parsed as text. Every matching element overwrites the
    ''' result, so the last element with that name and attribute value wins. Nothing is returned
    ''' when no element matches, and DTDs are ignored instead of processed.
    ''' </summary>
    Public Shared Function GetValue(ByVal xmlMarkup As String, ByVal elementName As String, ByVal attributeName As String, ByVal attributeValue As String) As String
        Dim xmlDocument As New XmlTextReader(xmlMarkup)
        xmlDocument.DtdProcessing = DtdProcessing.Ignore

        GetValue = Nothing
        Do While (xmlDocument.Read())
            If xmlDocument.NodeType = XmlNodeType.Element AndAlso xmlDocument.Name = elementName AndAlso xmlDocument.GetAttribute(attributeName) = attributeValue Then
                GetValue = xmlDocument.ReadElementString()
            End If
        Loop
        xmlDocument.Close()
    End Function

    Private Sub RunOperaInterface()
        Dim strLine As String = ""
        Dim strParts() As String = Nothing
        Dim datFromDate, datToDate As Date

        bolAllowOverlapping = False

        Try
            Dim Reader As StreamReader
            Dim strImportFile As String

            If Strings.Left(LCase(labIFCAddress.Text), 6) = "ftp://" Then
                If FTPDownloadFile() <> 1 Then
                    LogMessage("FTP download fails")
                    Exit Sub
                End If

                strImportFile = Application.LocalUserAppDataPath & "\import.txt"
            Else
                strImportFile = Trim(labIFCAddress.Text)
            End If

            ' The False argument turns off byte-order-mark detection, so the configured code page
            ' decides how the bytes are read.
            Reader = New StreamReader(strImportFile, Encoding.GetEncoding(intIFCEncoding), False)

            viewMAXInterfaceItems.Clear()

            strLine = Reader.ReadLine()
            While Not (strLine Is Nothing)
                ' Always splits on a tab, regardless of the configured separation character.
                strParts = Split(strLine, vbTab)

                '# Create Opera Object
                TransferOpera2viewMAX(strParts)

                '# Read next Opera Object
                strLine = Reader.ReadLine()

            End While
            Reader.Close()

            ' Also runs when every line was rejected, so Transfer is still called with an empty
            ' list.
            AutoCollection2OperaItems()

            LogMessage("Total Rows received = " & viewMAXInterfaceItems.Count)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Any error in this method, such as a missing file, is reported as the source being
            ' down.
            LogMessage("Importing data failed - Opera S&C may be down")

        End Try
    End Sub

    ''' <summary>
    ''' Posts the request.xml template, with login and today's date filled in, to the address in
    ''' labIFCAddress. It parses the XML answer into FidelioV8Items and passes the result through
    ''' TransferFidelioV82viewMAX and then AutoXML2FidelioV8Items.
    ''' </summary>
    Private Sub RunV8Interface()
        Dim ObjRequest As System.Net.WebRequest = Nothing
        Dim objReponse As System.Net.WebResponse = Nothing
        Dim strXML As String

        ' request.xml is opened relative to the current working directory, with the configured
        ' code page.
        Using objFile As New StreamReader("request.xml", Encoding.GetEncoding(intIFCEncoding))
            strXML = objFile.ReadToEnd()
            objFile.Close()
        End Using

        strXML = strXML.Replace("[@UserName]", "CCM_USER")
        strXML = strXML.Replace("[@Password]", "CCM_PASSWORD")
        ' The from and to dates are both today in dd.MM.yyyy format, so the request covers a
        ' single day.
        strXML = strXML.Replace("[@FromDate]", Format(Today, "dd.MM.yyyy"))
        strXML = strXML.Replace("[@ToDate]", Format(Today, "dd.MM.yyyy"))

        bolAllowOverlapping = True

        Try
            '# Remotely validate certificate
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CheckCertificateResult
            ObjRequest = System.Net.WebRequest.Create(Trim(labIFCAddress.Text))
            ObjRequest.Method = "POST"
            Dim objstream As New StreamWriter(ObjRequest.GetRequestStream())
            objstream.WriteLine(strXML)
            objstream.Close()
            objReponse = ObjRequest.GetResponse()

            Try

                Using objfile2 As New StreamReader(objReponse.GetResponseStream(), Encoding.GetEncoding(intIFCEncoding))
                    Dim strResponse As String = objfile2.ReadToEnd()

                    '# Parse XML to Collection
                    FidelioV8Items = ViewMAXXML.FidelioV8XMLReader.GetCCMValueFromStringReader(strResponse, "field", "name", FidelioV8Items)

                    LogMessage("Total Rows received = " & FidelioV8Items.Count)
                    ' With logging on, an empty result also logs the raw response text, so an
                    ' empty parse can be inspected.
                    If bolWriteLog And FidelioV8Items.Count = 0 Then LogMessage(strResponse)

                    '# Create Fidelio Object
                    TransferFidelioV82viewMAX(FidelioV8Items)

                    AutoXML2FidelioV8Items()

                    objfile2.Close()
                End Using

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                LogMessage("Import Failed")
                If bolWriteLog Then LogMessage(ex.ToString)
            End Try

        Catch ex2 As Exception
            ' Failures while sending or receiving, including HTTP error status codes raised by
            ' GetResponse, end here. Failures while parsing or transferring are caught by the
            ' inner handler.
            LogMessage("Failed Response - CCM Interface down... " & ex2.Message)
            Exit Sub

        Finally
            Try
                ' Closing the streams is best-effort; any exception is swallowed by the empty
                ' Catch.
                If Not ObjRequest Is Nothing Then ObjRequest.GetRequestStream().Close()
                If Not objReponse Is Nothing Then objReponse.GetResponseStream().Close()

            Catch

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Reads every row of the configured sheet through the Jet OLE DB provider and turns each cell
    ''' into text in column order. Each row goes to TransferExcel2viewMAX, and
    ''' AutoCollection2ExcelItems syncs the result.
    ''' </summary>
    Private Sub RunExcelInterface()
        Dim strLine As String = ""
        Dim strParts() As String = Nothing
        Dim datFromDate, datToDate As Date
        Dim strFile As String

        strFile = Trim(labIFCAddress.Text)

        Try
            bolAllowOverlapping = False
            Dim objArray As ArrayList
            ' HDR=No treats the first row as data, not headers, so schema indexes count from the
            ' first column of the first row. IMEX=1 reads mixed-type columns as text.
            Dim strConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0; " & "data source='" & strFile & "'; Extended Properties='Excel 8.0; HDR=No; IMEX=1'; "
            Dim sqlConn As New OleDb.OleDbConnection(strConnString)
            Dim sql As String = "select * from [" & strIFCImportTable & "$]"
            Dim da As New OleDb.OleDbDataAdapter(sql, sqlConn)
            Dim objTable As DataTable
            Dim objColumn As DataColumn
            Dim objRow As DataRow
            Dim objDataSet As New DataSet

            viewMAXInterfaceItems.Clear()

            '# Fill the dataset.
            da.Fill(objDataSet)
            objArray = New ArrayList

            '# For Each statements to loop through the information in Excel 
            For Each objTable In objDataSet.Tables
                For Each objRow In objTable.Rows
                    objArray.Clear()

                    For Each objColumn In objTable.Columns
                        objArray.Add(objRow(objColumn).ToString)
                    Next

                    '# Create Excel Object
                    TransferExcel2viewMAX(objArray)
                Next
            Next

            AutoCollection2ExcelItems()

            LogMessage("Total Rows received = " & viewMAXInterfaceItems.Count)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("Importing data failed - Couldn't open the import file")
        End Try
    End Sub

    ''' <summary>
    ''' Queries the booking view over OLE DB with the configured data source and login. It passes
    ''' the first 13 columns of each row to TransferCynoRia2viewMAX and syncs with
    ''' AutoCollection2CynoRiaItems. The Finally block closes reader, command and connection whether
    ''' or not the import failed.
    ''' </summary>
    Private Sub RunCynoRiaInterface()
        Dim intCount As Integer = 0
        Dim strLine As String = ""
        Dim strParts() As String = Nothing
        Dim strDatabase As String = Trim(labIFCAddress.Text)
        Dim strConnectionString As String = ""
        Dim strSQLQuery As String = ""
        Dim oleConnection As OleDb.OleDbConnection = Nothing
        Dim oleCommand As OleDb.OleDbCommand = Nothing
        Dim oleReader As OleDb.OleDbDataReader = Nothing

        ' The builder quotes each value as needed, so a password containing a semicolon does not
        ' split the connection string.
        Dim objConnectionBuilder As New Common.DbConnectionStringBuilder()
        objConnectionBuilder("Provider") = "OraOLEDB.Oracle"
        objConnectionBuilder("data source") = strDatabase
        objConnectionBuilder("User ID") = strIFCUser
        objConnectionBuilder("password") = strIFCPassword
        objConnectionBuilder("OLEDB.NET") = "True"
        strConnectionString = objConnectionBuilder.ConnectionString

        strSQLQuery = "select "
        strSQLQuery = strSQLQuery & "M_OID, RZ_OID, ET_OID, M_MERKERTYP, M_BEMERKUNG, "
        strSQLQuery = strSQLQuery & "RZ_DATUMVON, RZ_DATUMBIS, RZ_UHRZEITVON, RZ_UHRZEITBIS, "
        strSQLQuery = strSQLQuery & "V_UHRZEITANFANGERSTERTAG, V_UHRZEITENDELETZTERTAG, "
        strSQLQuery = strSQLQuery & "R_RAUMNR, RZ_ZST "
        strSQLQuery = strSQLQuery & "from V_AUSSCHILDERUNG "
        ' Dates are compared as yyyyMMdd text on both sides. Only bookings that start no later
        ' than tomorrow and end no earlier than today are returned.
        strSQLQuery = strSQLQuery & "where TO_CHAR(RZ_DATUMVON, 'yyyyMMdd') <= " & Format(Now.AddDays(1), "yyyyMMdd") & " "
        strSQLQuery = strSQLQuery & "and " & Format(Now, "yyyyMMdd") & " <= TO_CHAR(RZ_DATUMBIS, 'yyyyMMdd') "
        strSQLQuery = strSQLQuery & "and (M_BEMERKUNG <> '' or M_BEMERKUNG is NOT NULL) "
        strSQLQuery = strSQLQuery & "order by M_OID "


        Try

            oleConnection = New OleDb.OleDbConnection(strConnectionString)
            oleConnection.Open()

            oleCommand = New OleDb.OleDbCommand(strSQLQuery, oleConnection)
            oleReader = oleCommand.ExecuteReader
            While oleReader.Read
                Dim al As New ArrayList
                ' Positions 0 to 12 are the 13 selected columns in query order, and the schema
                ' indexes refer to these positions.
                For intCount = 0 To 12
                    al.Add(oleReader(intCount))
                Next

                '# Create CynoRia Object
                TransferCynoRia2viewMAX(al)
            End While
            oleReader.Close()

            AutoCollection2CynoRiaItems()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("Importing data failed ... ERROR:" & ex.ToString)
        Finally

            If Not (oleReader Is Nothing) Then
                If oleReader.IsClosed = False Then
                    oleReader.Close()
                End If
            End If

            If Not (oleCommand Is Nothing) Then
                oleCommand.Dispose()
            End If

            If Not (oleConnection Is Nothing) Then
                If oleConnection.State = ConnectionState.Open Then
                    oleConnection.Close()
                End If

                oleConnection.Dispose()
            End If
        End Try
    End Sub

    Private Sub RunCSVInterface()
        Dim strLine As String = ""
        Dim datFromDate, datToDate As Date
        Dim Reader As StreamReader
        Dim strImportFile As String

        bolAllowOverlapping = False

        Try
            If Strings.Left(LCase(labIFCAddress.Text), 6) = "ftp://" Then
                If FTPDownloadFile() <> 1 Then
                    LogMessage("FTP download fails")
                    Exit Sub
                End If

                strImportFile = Application.LocalUserAppDataPath & "\import.txt"
            Else
                strImportFile = Trim(labIFCAddress.Text)
            End If


            Reader = New StreamReader(strImportFile, Encoding.GetEncoding(intIFCEncoding), False)
            viewMAXInterfaceItems.Clear()

            strLine = Reader.ReadLine()
            ' For strings, <> Nothing is also False for an empty string, so reading stops at the
            ' first blank line as well as at the end of the file.
            While strLine <> Nothing
                '# Create CSV Object
                TransferCSV2viewMAX(strLine)

                '# Read next CSV Object
                strLine = Reader.ReadLine()
                ' DoEvents keeps the window responsive during long files. timPolling_Tick has
                ' already disabled both timers and tmiGetDataNow, so no second poll starts from
                ' them meanwhile.
                Application.DoEvents()
            End While
            Reader.Close()

            ' A False result means at least one item failed its NVInterface check, or the final
            ' Transfer raised an error.
            If AutoCollection2CSVItems() Then
                LogMessage("Total Rows received = " & viewMAXInterfaceItems.Count)
            Else
                LogMessage("ERROR > CSV interface data invalid")
            End If

            ' The list is emptied here because AutoCollection2CSVItems leaves it filled.
            viewMAXInterfaceItems.RemoveAll()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("Importing data failed - CSV File could not be found")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the whole XML file into a string, parses it with the Protel reader into a
    ''' GeneralXMLItemCollection, and lets AutoXML2ProtelItems build and sync the items. A missing
    ''' file is caught by the inner handler and logged as Import Failed.
    ''' </summary>
    Private Sub RunProtelInterface()
        Dim strLine As String = ""
        Dim datFromDate, datToDate As Date
        Dim xmlProtelItems As New GeneralXMLItemCollection

        bolAllowOverlapping = False

        Try
            Dim strImportFile As String

            If Strings.Left(LCase(labIFCAddress.Text), 6) = "ftp://" Then
                If FTPDownloadFile() <> 1 Then
                    LogMessage("FTP download fails")
                    Exit Sub
                End If

                strImportFile = Application.LocalUserAppDataPath & "\import.txt"
            Else
                strImportFile = Trim(labIFCAddress.Text)
            End If


            Try
                Dim protelreader As New StreamReader(strImportFile, Encoding.GetEncoding(intIFCEncoding), False)
                xmlProtelItems = ViewMAXXML.ProtelXMLReader.GetXMLValueFromStringReader(protelreader.ReadToEnd(), xmlProtelItems)

                LogMessage("Total Rows received = " & xmlProtelItems.Count)
                protelreader.Close()

                '# Create Protel Object
                AutoXML2ProtelItems(xmlProtelItems)

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                LogMessage("Import Failed")
                If bolWriteLog Then LogMessage(ex.ToString)
            End Try

        Catch ex2 As Exception
            Console.WriteLine(ex2.ToString)
            LogMessage("Importing data failed - Protel XML File could not be found")

        End Try

    End Sub

    ''' <summary>
    ''' Imports nothing. It only checks whether any NVRoom row has Changed = 1 and, if so, sets
    ''' bolChanged so this poll rebuilds the screens. It does not reset the room flags itself.
    ''' </summary>
    Private Sub RunWebInterface()
        Dim strSQLQuery As String = ""

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                strSQLQuery = "select "
                strSQLQuery = strSQLQuery & "ID "
                strSQLQuery = strSQLQuery & "from NVRoom "
                strSQLQuery = strSQLQuery & "where Changed = 1 "

                Using SqlCommand As New SqlCommand(strSQLQuery, SqlConnection)
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader
                        If SqlDataReader.Read Then bolChanged = True
                        SqlDataReader.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            LogMessage("ERROR webInterface -> " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same flow as RunProtelInterface, using the BankettProfi XML reader and
    ''' AutoXML2BankettProfiItems.
    ''' </summary>
    Private Sub RunBankettProfiInterface()
        Dim strLine As String = ""
        Dim datFromDate, datToDate As Date
        Dim xmlBankettProfiItems As New GeneralXMLItemCollection

        bolAllowOverlapping = False

        Try
            Dim strImportFile As String

            If Strings.Left(LCase(labIFCAddress.Text), 6) = "ftp://" Then
                If FTPDownloadFile() <> 1 Then
                    LogMessage("FTP download fails")
                    Exit Sub
                End If

                strImportFile = Application.LocalUserAppDataPath & "\import.txt"
            Else
                strImportFile = Trim(labIFCAddress.Text)
            End If


            Try
                Dim Reader As New StreamReader(strImportFile, Encoding.GetEncoding(intIFCEncoding), False)
                xmlBankettProfiItems = ViewMAXXML.BankettProfiXMLReader.GetXMLValueFromStringReader(Reader.ReadToEnd(), xmlBankettProfiItems)

                LogMessage("Total Rows received = " & xmlBankettProfiItems.Count)
                Reader.Close()

                AutoXML2BankettProfiItems(xmlBankettProfiItems)

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                LogMessage("Import Failed")
                If bolWriteLog Then LogMessage(ex.ToString)
            End Try

        Catch ex2 As Exception
            Console.WriteLine(ex2.ToString)
            LogMessage("Importing data failed - Protel XML File could not be found")

        End Try
    End Sub

    '*****************************************************************************
    '*****************************************************************************
    ' Purpose: This routine instantiates the EWS object and
    '          populates it with appointment data found in a particular
    '          date range.
    '*****************************************************************************    
    Private Function URLValidationCallback(ByVal URL As String) As Boolean
        ' Passed to AutodiscoverUrl to approve redirections. Only URLs starting with https:, in
        ' any letter case, are followed.
        If (URL.ToLower().StartsWith("https:")) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For each NVRoom whose InterfaceID contains @, reads today's appointments from that mailbox's
    ''' calendar with one ExchangeService and the configured credentials. Non-cancelled appointments
    ''' become items, which AutoCollection2ExchangeItems then syncs.
    ''' </summary>
    Private Sub RunExchangeInterface()
        Try
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CheckCertificateResult

            Dim strFolder As String = ""
            Dim strURL As String = ""

            Dim objCalView As CalendarView
            Dim datFromDate, datToDate As Date

            ' First, create a service object and immediately set credentials.
            ' Note that if your credential 
            ' information is not valid, this first request will fail.
            Dim service As New ExchangeService

            service.UseDefaultCredentials = False

            service.Credentials = New NetworkCredential(strIFCExchangeAccount, strIFCExchangePassword, strIFCExchangeDomain)

            ' Empty IFCAddress text means autodiscover from the account address; any other text is
            ' used as the service URL.
            If (labIFCAddress.Text = "") Then
                service.AutodiscoverUrl(strIFCExchangeAccount, AddressOf URLValidationCallback)
                strURL = service.Url.ToString
                LogMessage("Autodiscover URL: " & strURL)
            Else
                service.Url = New Uri(labIFCAddress.Text)
                LogMessage("Server URL: " & service.Url.ToString)
            End If

            ' Set ensures that our AutodiscoverUrl call (which makes a request of its own) 
            ' doesn't cloud the service.TraceXml data we want to look at below.
            service.TraceEnabled = False

            ' The window runs from today's midnight to tomorrow's midnight. A CalendarView returns
            ' the single occurrences of recurring meetings that fall inside it.
            datFromDate = DateValue(Now.ToString) & " 00:00:00"
            datToDate = DateAdd(DateInterval.Day, 1, datFromDate)

            objCalView = New CalendarView(datFromDate, datToDate)
            ' Only the listed properties are loaded. TransferExchange2viewMAX can therefore read
            ' start, end, UID, stamp, subject, sensitivity and last modifier without binding each
            ' appointment again.
            objCalView.PropertySet = New PropertySet()
            objCalView.PropertySet.Add(ItemSchema.Id)
            objCalView.PropertySet.Add(AppointmentSchema.ICalUid)
            objCalView.PropertySet.Add(AppointmentSchema.ICalDateTimeStamp)
            objCalView.PropertySet.Add(AppointmentSchema.Start)
            objCalView.PropertySet.Add(AppointmentSchema.End)
            objCalView.PropertySet.Add(AppointmentSchema.Organizer)
            objCalView.PropertySet.Add(ItemSchema.Subject)
            objCalView.PropertySet.Add(AppointmentSchema.Duration)
            objCalView.PropertySet.Add(AppointmentSchema.IsRecurring)
            objCalView.PropertySet.Add(AppointmentSchema.IsCancelled)
            objCalView.PropertySet.Add(AppointmentSchema.IsAllDayEvent)
            objCalView.PropertySet.Add(ItemSchema.LastModifiedName)
            objCalView.PropertySet.Add(AppointmentSchema.Organizer)
            objCalView.PropertySet.Add(AppointmentSchema.AppointmentState)
            objCalView.PropertySet.Add(ItemSchema.Sensitivity)

            Dim strSQLQuery As String = ""

            strSQLQuery = "select "
            strSQLQuery = strSQLQuery & "ID RoomID, Name RoomName, InterfaceID "
            strSQLQuery = strSQLQuery & "from NVRoom "
            ' Room interface IDs containing @ are treated as mailbox addresses; rooms without @
            ' are not read from Exchange.
            strSQLQuery = strSQLQuery & "where InterfaceID like '%@%' "

            Try

                Using SqlConnection As New SqlConnection(strDBConnection)
                    SqlConnection.Open()

                    Using sqlcmd As New SqlCommand(strSQLQuery, SqlConnection)
                        Using sqlReader As SqlDataReader = sqlcmd.ExecuteReader

                            viewMAXInterfaceItems.Clear()

                            ' The Try inside the loop keeps one failing mailbox from stopping the
                            ' others; its error is logged with the mailbox name.
                            While sqlReader.Read
                                Try
                                    strFolder = sqlReader.Item("InterfaceID").ToString

                                    Dim mb As New Mailbox(strFolder)
                                    Dim fid As New FolderId(WellKnownFolderName.Calendar, mb)
                                    Dim calendarItems As FindItemsResults(Of Appointment) = service.FindAppointments(fid, objCalView)

                                    For Each objApp As Appointment In calendarItems

                                        LogMessage("Found Event from " & objApp.Start & " to " & objApp.End & "h : " & objApp.Subject)
                                        Console.WriteLine("# " & objApp.Start & " - " & objApp.End & "h : " & objApp.Subject)

                                        ' Cancelled appointments are logged but not turned into
                                        ' items.
                                        If Not (objApp.IsCancelled) Then
                                            '# Create Exchange Booking Object
                                            TransferExchange2viewMAX(objApp, sqlReader.Item("RoomID"), sqlReader.Item("RoomName").ToString)
                                        End If

                                        Application.DoEvents()

                                    Next objApp

                                    fid = Nothing
                                    mb = Nothing

                                Catch ex As Exception
                                    Console.WriteLine(strFolder & ": " & ex.ToString)
                                    LogMessage("ERROR for " & strFolder & " > " & ex.ToString)
                                End Try
                            End While

                            ' Runs after all mailboxes have been read, while the room reader is
                            ' still open.
                            If AutoCollection2ExchangeItems() Then
                                LogMessage("Total Rows received = " & viewMAXInterfaceItems.Count)
                            Else
                                LogMessage("ERROR > Exchange interface data invalid")
                            End If
                        End Using
                    End Using
                End Using

                ' The list is emptied here because AutoCollection2ExchangeItems leaves it filled.
                viewMAXInterfaceItems.RemoveAll()

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                LogMessage("ERROR > " & ex.ToString)
            End Try

        Catch ex2 As Exception
            LogMessage("ERROR > " & ex2.ToString)
            Console.WriteLine(ex2.ToString)
        End Try
    End Sub

    Private Sub RunHTTPReader()
        Dim ObjRequest As System.Net.WebRequest = Nothing
        Dim objReponse As System.Net.WebResponse = Nothing
        Dim objFile As StreamReader
        Dim strXML As String

        Dim objInFile As System.IO.FileStream = Nothing
        Dim strCurDir As String = "request.xml"

        objFile = New StreamReader(strCurDir, Encoding.GetEncoding(intIFCEncoding))

        Try
            ObjRequest = System.Net.WebRequest.Create("http://weather.yahooapis.com/forecastrss?w=23701991&u=c")
            ObjRequest.Method = "POST"
            Dim objstream As New StreamWriter(ObjRequest.GetRequestStream())
            strXML = objFile.ReadToEnd()
            objstream.WriteLine(strXML)
            objstream.Close()
            objFile.Close()
            objReponse = ObjRequest.GetResponse()

            Try
                Dim objfile2 As New StreamReader(objReponse.GetResponseStream(), Encoding.GetEncoding(intIFCEncoding))
                Console.WriteLine(objfile2.ReadToEnd())
                objfile2.Close()
            Catch ex As Exception
                Console.WriteLine(ex.ToString)

                LogMessage("HTTP Import Failed")
                If bolWriteLog Then LogMessage(ex.ToString)
            End Try

        Catch ex2 As Exception
            LogMessage("Failed Response - CCM Interface down... " & ex2.Message)
            Console.WriteLine(ex2.ToString)
            Exit Sub

        Finally
            Try
                If Not ObjRequest Is Nothing Then ObjRequest.GetRequestStream().Close()
                If Not objReponse Is Nothing Then objReponse.GetResponseStream().Close()
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Accepts a server certificate only when the SSL policy check found no errors; otherwise the
    ''' HTTPS request fails.
    ''' </summary>
    Private Function CheckCertificateResult(ByVal sender As Object, ByVal cert As X509Certificate, ByVal chain As X509Chain, ByVal errors As SslPolicyErrors) As Boolean
        Return errors = SslPolicyErrors.None
    End Function

#Region "AutoCollection"
    '##############################################################################################################
    '######                                 AutoCollection                                               ##########
    '##############################################################################################################


    Private Function AutoXML2FidelioV8Items() As Boolean
        ' Checks each item in turn: one connection looks up NVInterface by InterfaceID. A
        ' different stored MD5Hash means Validate then Update, an equal hash only logs, and no row
        ' means Validate then Insert. A failing item sets the result to False while the loop goes
        ' on. Afterwards the whole list goes to V8CCM2viewMAX.Transfer.
        Dim intCount As Integer = 0

        AutoXML2FidelioV8Items = True

        '############################
        '### Check Interface Update
        '###########################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        '############################################
        '## Store Events to Database
        '############################################

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            Try
                ' A new connection is opened for each item, and the Finally block disposes reader,
                ' command and connection.
                SqlConnection = New SqlConnection(strDBConnection)
                SqlConnection.Open()

                sqlStmt = "select "
                sqlStmt = sqlStmt & "MD5Hash "
                sqlStmt = sqlStmt & "from NVInterface "
                sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                SqlCommand.Parameters.AddWithValue("@InterfaceID", viewMAXInterfaceItems(intCount).InterfaceID)
                SqlDataReader = SqlCommand.ExecuteReader()

                If SqlDataReader.Read Then
                    '###################################
                    '## Existing Interface -> UPDATE/CHECK
                    '###################################
                    If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                        '# UPDATE
                        If V8CCM2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then V8CCM2viewMAX.Update(viewMAXInterfaceItems(intCount))
                    Else
                        '# No Changes
                        LogMessage("CCMID: " & viewMAXInterfaceItems(intCount).CCMID & " ... No Changes")
                    End If
                Else
                    '############################
                    '## New Interface -> INSERT
                    '############################
                    If V8CCM2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then V8CCM2viewMAX.Insert(viewMAXInterfaceItems(intCount))
                End If

                SqlDataReader.Close()
            Catch ex As Exception
                LogMessage("CCMID: " & viewMAXInterfaceItems(intCount).CCMID & " ERROR > " & ex.ToString)
                AutoXML2FidelioV8Items = False
            Finally
                If Not (SqlDataReader Is Nothing) Then
                    SqlDataReader.Dispose()
                End If

                If Not (SqlCommand Is Nothing) Then
                    SqlCommand.Dispose()
                End If

                If Not (SqlConnection Is Nothing) Then
                    SqlConnection.Dispose()
                End If
            End Try
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        V8CCM2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        ' Empties the parsed source collection, not viewMAXInterfaceItems, which
        ' TransferFidelioV82viewMAX clears on the next run.
        FidelioV8Items.RemoveAll()
    End Function

    Private Function AutoCollection2OperaItems() As Boolean
        ' Applies the same hash-based insert-or-update as AutoXML2FidelioV8Items through
        ' Opera2viewMAX, then empties viewMAXInterfaceItems with RemoveAll.
        Dim intCount As Integer = 0
        Dim intLoop As Integer = 0

        AutoCollection2OperaItems = True

        '############################
        '### Check Interface Update
        '############################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            Try
                SqlConnection = New SqlConnection(strDBConnection)
                SqlConnection.Open()

                sqlStmt = "select "
                sqlStmt = sqlStmt & "MD5Hash "
                sqlStmt = sqlStmt & "from NVInterface "
                sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                ' The lookup key is the trimmed ninth tab column, set in TransferOpera2viewMAX.
                SqlCommand.Parameters.AddWithValue("@InterfaceID", viewMAXInterfaceItems(intCount).InterfaceID)
                SqlDataReader = SqlCommand.ExecuteReader()

                If SqlDataReader.Read Then
                    '###################################
                    '## Existing Interface -> UPDATE/CHECK
                    '###################################
                    If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                        '# UPDATE
                        If Opera2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Opera2viewMAX.Update(viewMAXInterfaceItems(intCount))
                    Else
                        '# No Changes
                        LogMessage("IFC-ID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                    End If
                Else
                    '############################
                    '## New Interface -> INSERT
                    '############################
                    If Opera2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Opera2viewMAX.Insert(viewMAXInterfaceItems(intCount))
                End If

                SqlDataReader.Close()
            Catch ex As Exception
                LogMessage("IFC-ID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ERROR > " & ex.ToString)
                AutoCollection2OperaItems = False
            Finally
                If Not (SqlDataReader Is Nothing) Then
                    SqlDataReader.Dispose()
                End If

                If Not (SqlCommand Is Nothing) Then
                    SqlCommand.Dispose()
                End If

                If Not (SqlConnection Is Nothing) Then
                    SqlConnection.Dispose()
                End If
            End Try
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        Opera2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        viewMAXInterfaceItems.RemoveAll()
    End Function

    Private Function AutoCollection2ExcelItems() As Boolean
        ' Applies the same hash-based insert-or-update through Excel2viewMAX and ends with
        ' RemoveAll on the working list.
        Dim intCount As Integer = 0

        AutoCollection2ExcelItems = True

        '############################
        '### Check Interface Update
        '############################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            Try
                SqlConnection = New SqlConnection(strDBConnection)
                SqlConnection.Open()

                sqlStmt = "select "
                sqlStmt = sqlStmt & "MD5Hash "
                sqlStmt = sqlStmt & "from NVInterface "
                sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                ' If(..., "") sends an empty string instead of a null parameter value when an item
                ' has no InterfaceID.
                SqlCommand.Parameters.AddWithValue("@InterfaceID", If(viewMAXInterfaceItems(intCount).InterfaceID, ""))
                SqlDataReader = SqlCommand.ExecuteReader()

                If SqlDataReader.Read Then
                    '###################################
                    '## Existing Interface -> UPDATE/CHECK
                    '###################################
                    If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                        '# UPDATE
                        If Excel2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Excel2viewMAX.Update(viewMAXInterfaceItems(intCount))
                    Else
                        '# No Changes
                        LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                    End If
                Else
                    '############################
                    '## New Interface -> INSERT
                    '############################
                    If Excel2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Excel2viewMAX.Insert(viewMAXInterfaceItems(intCount))

                End If

                SqlDataReader.Close()
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ERROR > " & ex.ToString)
                AutoCollection2ExcelItems = False
            Finally
                If Not (SqlDataReader Is Nothing) Then
                    SqlDataReader.Dispose()
                End If

                If Not (SqlCommand Is Nothing) Then
                    SqlCommand.Dispose()
                End If

                If Not (SqlConnection Is Nothing) Then
                    SqlConnection.Dispose()
                End If
            End Try
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        Excel2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        viewMAXInterfaceItems.RemoveAll()
    End Function

    Private Function AutoCollection2CynoRiaItems() As Boolean
        AutoCollection2CynoRiaItems = True

        ' Merges rows that share an InterfaceID before syncing. The first row keeps the earliest
        ' start and the latest end, and later rows are marked vmNo and skipped in the NVInterface
        ' check. For rows A 09:00-12:00 and B 13:00-17:00 with the same ID, A becomes 09:00-17:00
        ' and B becomes vmNo.
        Dim intCount As Integer = 0
        Dim intLoop As Integer = 0

        '# Check Overlapping Events
        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            For intLoop = intCount + 1 To viewMAXInterfaceItems.Count - 1
                If viewMAXInterfaceItems(intCount).InterfaceID = viewMAXInterfaceItems(intLoop).InterfaceID Then

                    If viewMAXInterfaceItems(intCount).DateTimeFrom > viewMAXInterfaceItems(intLoop).DateTimeFrom Then
                        viewMAXInterfaceItems(intCount).DateTimeFrom = viewMAXInterfaceItems(intLoop).DateTimeFrom
                    End If

                    If viewMAXInterfaceItems(intCount).DateTimeTo < viewMAXInterfaceItems(intLoop).DateTimeTo Then
                        viewMAXInterfaceItems(intCount).DateTimeTo = viewMAXInterfaceItems(intLoop).DateTimeTo
                    End If

                    viewMAXInterfaceItems(intLoop).PublishingType = PublishingType.vmNo
                End If
            Next
        Next

        '############################
        '### Check Interface Update
        '############################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            ' Items marked vmNo skip the database check but remain in the list passed to
            ' CynoRia2viewMAX.Transfer.
            If viewMAXInterfaceItems(intCount).PublishingType <> PublishingType.vmNo Then
                Try
                    SqlConnection = New SqlConnection(strDBConnection)
                    SqlConnection.Open()

                    sqlStmt = "select "
                    sqlStmt = sqlStmt & "MD5Hash "
                    sqlStmt = sqlStmt & "from NVInterface "
                    sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                    SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                    SqlCommand.Parameters.AddWithValue("@InterfaceID", If(viewMAXInterfaceItems(intCount).InterfaceID, ""))
                    SqlDataReader = SqlCommand.ExecuteReader()

                    If SqlDataReader.Read Then
                        '###################################
                        '## Existing Interface -> UPDATE/CHECK
                        '###################################
                        If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                            '# UPDATE
                            If CynoRia2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then CynoRia2viewMAX.Update(viewMAXInterfaceItems(intCount))
                        Else
                            '# No Changes
                            LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                        End If
                    Else
                        '############################
                        '## New Interface -> INSERT
                        '############################
                        If CynoRia2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then CynoRia2viewMAX.Insert(viewMAXInterfaceItems(intCount))

                    End If

                    SqlDataReader.Close()

                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ERROR > " & ex.ToString)
                    AutoCollection2CynoRiaItems = False
                Finally
                    If Not (SqlDataReader Is Nothing) Then
                        SqlDataReader.Dispose()
                    End If

                    If Not (SqlCommand Is Nothing) Then
                        SqlCommand.Dispose()
                    End If

                    If Not (SqlConnection Is Nothing) Then
                        SqlConnection.Dispose()
                    End If
                End Try

            End If
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        CynoRia2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        viewMAXInterfaceItems.RemoveAll()
    End Function

    Private Function AutoCollection2CSVItems() As Boolean
        ' Uses one connection for all items. An item with TimeStamp -1 is compared by MD5Hash. Any
        ' other stamp is compared numerically with the stored TimeStamp and updated only when it
        ' is larger: stored 100 and incoming 150 updates, while 150 and 150 only logs no changes.
        Dim intCount As Integer = 0
        Dim intLoop As Integer = 0

        AutoCollection2CSVItems = True

        '############################
        '### Check Interface Update
        '############################
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                For intCount = 0 To viewMAXInterfaceItems.Count - 1
                    Try
                        sqlStmt = "select "
                        sqlStmt = sqlStmt & "MD5Hash, DateCreated, TimeStamp "
                        sqlStmt = sqlStmt & "from NVInterface "
                        sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                        SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                        SqlCommand.Parameters.AddWithValue("@InterfaceID", If(viewMAXInterfaceItems(intCount).InterfaceID, ""))
                        SqlDataReader = SqlCommand.ExecuteReader()

                        If SqlDataReader.Read Then
                            '###################################
                            '## Existing Interface -> UPDATE/CHECK
                            '###################################
                            If viewMAXInterfaceItems(intCount).TimeStamp = "-1" Then
                                '# Timestamp not checked
                                If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                                    '# UPDATE
                                    If CSV2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then CSV2viewMAX.Update(viewMAXInterfaceItems(intCount))
                                Else
                                    '# No Changes
                                    LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                                End If
                            Else
                                'Timestamp checked
                                If CLng(SqlDataReader.Item("TimeStamp")) < CLng(viewMAXInterfaceItems(intCount).TimeStamp) Then
                                    '# UPDATE
                                    If CSV2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then CSV2viewMAX.Update(viewMAXInterfaceItems(intCount))
                                Else
                                    '# No Changes
                                    LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                                End If
                            End If
                        Else
                            '############################
                            '## New Interface -> INSERT
                            '############################
                            If CSV2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then CSV2viewMAX.Insert(viewMAXInterfaceItems(intCount))
                        End If

                        SqlDataReader.Close()

                    Catch ex As Exception
                        Console.WriteLine(ex.ToString)
                        LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ERROR > " & ex.ToString)
                        AutoCollection2CSVItems = False
                    Finally
                        If Not (SqlDataReader Is Nothing) Then
                            SqlDataReader.Dispose()
                        End If

                        If Not (SqlCommand Is Nothing) Then
                            SqlCommand.Dispose()
                        End If
                    End Try

                    ' DoEvents per item keeps the window repainting during long imports.
                    Application.DoEvents()
                Next
            End Using

            '#########################################################
            '### Transfer to viewsMAX Events and Rooms Table
            '############################################################
            CSV2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
            AutoCollection2CSVItems = False

        End Try

    End Function

    Private Function AutoXML2ProtelItems(ByVal ProtelItems As XMLItems.GeneralXMLItemCollection) As Boolean
        ' Builds the items from the parsed XML with TransferProtel2viewMAX, then runs the same
        ' hash-based insert-or-update through Protel2viewMAX. An item error is logged and the
        ' result stays True.
        Dim intCount As Integer = 0

        AutoXML2ProtelItems = True
        Dim strSQLQuery As String = ""

        '######################
        '### Parse Object
        '######################
        TransferProtel2viewMAX(ProtelItems)

        '############################
        '### Check Interface Update
        '###########################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader

        '############################################
        '## Store Events to Database
        '############################################

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            Try
                SqlConnection = New SqlConnection(strDBConnection)
                SqlConnection.Open()

                strSQLQuery = "select "
                strSQLQuery = strSQLQuery & "MD5Hash "
                strSQLQuery = strSQLQuery & "from NVInterface "
                strSQLQuery = strSQLQuery & "where InterfaceID = @InterfaceID "

                SqlCommand = New SqlCommand(strSQLQuery, SqlConnection)
                SqlCommand.Parameters.AddWithValue("@InterfaceID", viewMAXInterfaceItems(intCount).InterfaceID)
                SqlDataReader = SqlCommand.ExecuteReader()

                If SqlDataReader.Read Then
                    '###################################
                    '## Existing Interface -> UPDATE/CHECK
                    '###################################
                    If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                        '# UPDATE
                        If Protel2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Protel2viewMAX.Update(viewMAXInterfaceItems(intCount))
                    Else
                        '# No Changes
                        LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                    End If
                Else
                    '############################
                    '## New Interface -> INSERT
                    '############################
                    If Protel2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Protel2viewMAX.Insert(viewMAXInterfaceItems(intCount))
                End If

                SqlDataReader.Close()
            Catch ex As Exception
                '################################
                '## Protel Stay already exists...
                '################################
                LogMessage("EventID: " & viewMAXInterfaceItems(intCount).CCMID & " ERROR > " & ex.ToString)
            Finally
                If Not (SqlDataReader Is Nothing) Then
                    SqlDataReader.Dispose()
                End If

                If Not (SqlCommand Is Nothing) Then
                    SqlCommand.Dispose()
                End If

                If Not (SqlConnection Is Nothing) Then
                    SqlConnection.Dispose()
                End If
            End Try
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        Protel2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        ' RemoveAll empties the parsed XML collection passed in; viewMAXInterfaceItems is cleared
        ' by the next Transfer call.
        ProtelItems.RemoveAll()
    End Function

    Private Function AutoXML2BankettProfiItems(ByVal BankettProfiItems As XMLItems.GeneralXMLItemCollection) As Boolean
        ' Same as AutoXML2ProtelItems, but using TransferBankettProfi2viewMAX and
        ' BankettProfi2viewMAX, and an item error sets the result to False.
        Dim intCount As Integer = 0, strSQLQuery As String = ""

        AutoXML2BankettProfiItems = True

        '######################
        '### Parse Object
        '######################
        TransferBankettProfi2viewMAX(BankettProfiItems)

        '############################
        '### Check Interface Update
        '###########################
        Dim SqlConnection As SqlConnection
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader

        '############################################
        '## Store Events to Database
        '############################################

        For intCount = 0 To viewMAXInterfaceItems.Count - 1
            Try
                SqlConnection = New SqlConnection(strDBConnection)
                SqlConnection.Open()

                strSQLQuery = "select "
                strSQLQuery = strSQLQuery & "MD5Hash "
                strSQLQuery = strSQLQuery & "from NVInterface "
                strSQLQuery = strSQLQuery & "where InterfaceID = @InterfaceID "

                SqlCommand = New SqlCommand(strSQLQuery, SqlConnection)
                SqlCommand.Parameters.AddWithValue("@InterfaceID", viewMAXInterfaceItems(intCount).InterfaceID)
                SqlDataReader = SqlCommand.ExecuteReader()

                If SqlDataReader.Read Then
                    '###################################
                    '## Existing Interface -> UPDATE/CHECK
                    '###################################
                    If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                        '# UPDATE
                        If BankettProfi2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then BankettProfi2viewMAX.Update(viewMAXInterfaceItems(intCount))
                    Else
                        '# No Changes
                        LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ... No Changes")
                    End If
                Else
                    '############################
                    '## New Interface -> INSERT
                    '############################
                    If BankettProfi2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then BankettProfi2viewMAX.Insert(viewMAXInterfaceItems(intCount))
                End If

                SqlDataReader.Close()
            Catch ex As Exception
                LogMessage("EventID: " & viewMAXInterfaceItems(intCount).CCMID & " ERROR > " & ex.ToString)
                AutoXML2BankettProfiItems = False
            Finally
                If Not (SqlDataReader Is Nothing) Then
                    SqlDataReader.Dispose()
                End If

                If Not (SqlCommand Is Nothing) Then
                    SqlCommand.Dispose()
                End If

                If Not (SqlConnection Is Nothing) Then
                    SqlConnection.Dispose()
                End If
            End Try
        Next

        '##########################################
        '### Transfer to Events and Room Table
        '##########################################
        BankettProfi2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        BankettProfiItems.RemoveAll()
    End Function

    Private Function AutoCollection2ExchangeItems() As Boolean
        ' Uses one connection for all items. TransferExchange2viewMAX always fills TimeStamp with
        ' the appointment stamp's ticks, so an existing row is updated only when its stored
        ' TimeStamp is numerically smaller.
        Dim intCount As Integer = 0

        AutoCollection2ExchangeItems = True

        '############################
        '### Check Interface Update
        '############################
        Dim SqlCommand As SqlCommand
        Dim SqlDataReader As SqlDataReader
        Dim sqlStmt As String = ""

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                For intCount = 0 To viewMAXInterfaceItems.Count - 1
                    Try
                        sqlStmt = "select "
                        sqlStmt = sqlStmt & "DateCreated, TimeStamp "
                        sqlStmt = sqlStmt & "from NVInterface "
                        sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                        SqlCommand = New SqlCommand(sqlStmt, SqlConnection)
                        SqlCommand.Parameters.AddWithValue("@InterfaceID", If(viewMAXInterfaceItems(intCount).InterfaceID, ""))
                        SqlDataReader = SqlCommand.ExecuteReader()

                        If SqlDataReader.Read Then
                            '###################################
                            '## Existing Interface -> UPDATE/CHECK
                            '###################################
                            If viewMAXInterfaceItems(intCount).TimeStamp = "-1" Then
                                '# Timestamp not checked
                                If SqlDataReader.Item("MD5Hash").ToString <> viewMAXInterfaceItems(intCount).MD5Hash Then
                                    '# UPDATE
                                    If Exchange2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Exchange2viewMAX.Update(viewMAXInterfaceItems(intCount))
                                Else
                                    '# No Changes
                                    LogMessage("InterfaceID: ..." & Strings.Right(viewMAXInterfaceItems(intCount).InterfaceID, 10) & " - No Changes")
                                End If
                            Else
                                'Timestamp checked
                                If CLng(SqlDataReader.Item("TimeStamp")) < CLng(viewMAXInterfaceItems(intCount).TimeStamp) Then
                                    '# UPDATE
                                    If Exchange2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Exchange2viewMAX.Update(viewMAXInterfaceItems(intCount))
                                Else
                                    '# No Changes
                                    LogMessage("InterfaceID: ..." & Strings.Right(viewMAXInterfaceItems(intCount).InterfaceID, 10) & " - No Changes")
                                End If
                            End If
                        Else

                            '############################
                            '## New Interface -> INSERT
                            '############################
                            If Exchange2viewMAX.Validate(viewMAXInterfaceItems(intCount)) Then Exchange2viewMAX.Insert(viewMAXInterfaceItems(intCount))

                        End If

                        SqlDataReader.Close()

                    Catch ex As Exception
                        Console.WriteLine(ex.ToString)
                        LogMessage("InterfaceID: " & viewMAXInterfaceItems(intCount).InterfaceID & " ERROR > " & ex.ToString)
                        AutoCollection2ExchangeItems = False
                    Finally
                        If Not (SqlDataReader Is Nothing) Then
                            SqlDataReader.Dispose()
                        End If

                        If Not (SqlCommand Is Nothing) Then
                            SqlCommand.Dispose()
                        End If
                    End Try
                Next
            End Using

            '##########################################
            '### Transfer to Events and Room Table
            '##########################################
            Exchange2viewMAX.Transfer(viewMAXInterfaceItems, strDoNotShow)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
            AutoCollection2ExchangeItems = False

        End Try

    End Function
#End Region

#Region "Transfer Interface"
    '##############################################################################################################
    '######                                 Transfer                                                     ##########
    '##############################################################################################################

    Private Sub TransferFidelioV82viewMAX(ByVal InterfaceData As FidelioV8ItemCollection)
        ' Turns each parsed record with a known room into an item; records whose room is not in
        ' NVRoom are dropped. Date and time parts are joined as text and converted to DateTime.
        ' CCMID doubles as InterfaceID, and the hash covers room, times, customer and notes.
        Dim datFromDate As DateTime
        Dim datToDate As DateTime

        Dim intCount As Integer = 0
        Dim objEvent As viewMAXInterfaceItems
        Dim strMD5 As String

        Try
            viewMAXInterfaceItems.Clear()

            For intCount = 0 To InterfaceData.Count - 1

                objEvent = New viewMAXInterfaceItems

                ' Reads the room from the FidelioV8Items field. RunV8Interface passes that same
                ' collection as InterfaceData, so both indexes refer to the same record.
                objEvent.RoomID = GetRoomID(FidelioV8Items(intCount).RoomName)
                If Not (objEvent.RoomID = 0) Then

                    ' ToShortDateString and ToShortTimeString format with the current culture, and
                    ' the result is parsed back with it, so the date is kept but seconds are
                    ' dropped.
                    datFromDate = InterfaceData(intCount).EventStartDate.ToShortDateString & " " & InterfaceData(intCount).EventStartTime.ToShortTimeString
                    datToDate = InterfaceData(intCount).EventEndDate.ToShortDateString & " " & InterfaceData(intCount).EventEndTime.ToShortTimeString
                    objEvent.CCMID = InterfaceData(intCount).EventID
                    objEvent.InterfaceID = objEvent.CCMID.ToString
                    objEvent.DateCreated = InterfaceData(intCount).TimeStamp
                    objEvent.DateTimeFrom = datFromDate
                    objEvent.DateTimeTo = datToDate
                    objEvent.RoomName = InterfaceData(intCount).RoomName
                    objEvent.CustomerName = InterfaceData(intCount).EventName
                    objEvent.Notes1 = InterfaceData(intCount).ProfileName
                    objEvent.Notes2 = InterfaceData(intCount).InfoBoard
                    objEvent.Notes3 = InterfaceData(intCount).EventName
                    objEvent.DisplayText = InterfaceData(intCount).ProfileName
                    objEvent.PublishingType = PublishingType.vmAll

                    ' The hash input joins room, both times as culture-formatted text, customer
                    ' and the three notes. A change in any of them makes AutoXML2FidelioV8Items
                    ' update the stored event.
                    strMD5 = objEvent.RoomName
                    strMD5 = strMD5 & datFromDate
                    strMD5 = strMD5 & datToDate
                    strMD5 = strMD5 & objEvent.CustomerName
                    strMD5 = strMD5 & objEvent.Notes1
                    strMD5 = strMD5 & objEvent.Notes2
                    strMD5 = strMD5 & objEvent.Notes3

                    objEvent.MD5Hash = CreateMDStringHash(strMD5)

                    viewMAXInterfaceItems.Add(objEvent)

                End If
            Next

        Catch ex As Exception
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferOpera2viewMAX(ByVal InterfaceData() As String)
        ' Maps one tab-split line to an item. Positions 1 (room), 3 (start time), 4 (end time), 6
        ' (start date), 7 (end date) and 8 (InterfaceID) are fixed, and the intIFCField positions
        ' pick the text fields.
        Dim intCount As Integer = 0
        Dim objOpera As viewMAXInterfaceItems
        Dim strMD5 As String = ""
        Dim datFromDate As Date = Nothing
        Dim datToDate As Date = Nothing

        objOpera = New viewMAXInterfaceItems

        Try

            ' Lines with fewer than nine fields, such as a blank line, are skipped without
            ' logging.
            If InterfaceData.Length < 9 Then
                Exit Sub
            End If

            objOpera.RoomID = GetRoomID(Trim(InterfaceData(1)))
            ' An unknown room skips the line; GetRoomID has already logged it.
            If (objOpera.RoomID = 0) Then Exit Sub

            '# Not used -> Data not sorted,
            '==============================
            objOpera.DateCreated = Now

            ' Dates arrive as yyyyMMdd. Characters 7-8, 5-6 and 1-4 are rearranged into dd.MM.yyyy
            ' and converted, then joined with the short time from column 3 and converted again.
            ' Both conversions use the current culture.
            datFromDate = CDate(CDate(Mid(InterfaceData(6), 7, 2) & "." & Mid(InterfaceData(6), 5, 2) & "." & Mid(InterfaceData(6), 1, 4)).ToShortDateString & " " & CDate(InterfaceData(3)).ToShortTimeString)
            datToDate = CDate(CDate(Mid(InterfaceData(7), 7, 2) & "." & Mid(InterfaceData(7), 5, 2) & "." & Mid(InterfaceData(7), 1, 4)).ToShortDateString & " " & CDate(InterfaceData(4)).ToShortTimeString)

            objOpera.InterfaceID = Trim(InterfaceData(8))
            objOpera.CCMID = objOpera.InterfaceID
            ' A configured field position beyond the end of the line raises an exception, which is
            ' logged, and the line is skipped.
            objOpera.CustomerName = Trim(InterfaceData(intIFCField(0)))
            objOpera.RoomName = Trim(InterfaceData(1))
            objOpera.Notes1 = Trim(InterfaceData(intIFCField(0)))
            objOpera.Notes2 = Trim(InterfaceData(intIFCField(1)))
            objOpera.Notes3 = Trim(InterfaceData(intIFCField(2)))
            objOpera.DateTimeFrom = datFromDate
            objOpera.DateTimeTo = datToDate
            objOpera.DisplayText = Trim(InterfaceData(intIFCField(0)))
            objOpera.PublishingType = PublishingType.vmAll

            strMD5 = objOpera.RoomName
            strMD5 = strMD5 & datFromDate
            strMD5 = strMD5 & datToDate
            strMD5 = strMD5 & objOpera.CustomerName
            strMD5 = strMD5 & objOpera.Notes1
            strMD5 = strMD5 & objOpera.Notes2
            strMD5 = strMD5 & objOpera.Notes3

            objOpera.MD5Hash = CreateMDStringHash(strMD5)

            viewMAXInterfaceItems.Add(objOpera)

        Catch ex As Exception
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferExcel2viewMAX(ByVal InterfaceData As ArrayList)
        ' Builds one item from a row of cell texts using strIFCDataSchema. Each index:Field entry
        ' copies the cell at that index into the named field, so 3:DateFrom reads the fourth cell
        ' as the start date.
        Dim intCount As Integer = 0
        Dim objExcel As viewMAXInterfaceItems
        Dim intStartPosition As Integer = 0
        Dim strSQLQuery As String = ""

        Dim datDateTimeFrom As Date = Nothing
        Dim datDateTimeTo As Date = Nothing
        Dim strDateFrom As String = ""
        Dim strDateTo As String = ""
        Dim strTimeFrom As String = ""
        Dim strTimeTo As String = ""
        Dim arrParts() As String = Nothing
        Dim strColumn() As String
        Dim intColumn As Integer

        objExcel = New viewMAXInterfaceItems

        Try

            strColumn = Split(strIFCDataSchema, ",")

            '# Set Default Values
            objExcel.DateCreated = Now
            objExcel.TimeStamp = "-1"

            For intCount = 0 To UBound(strColumn)
                arrParts = Split(strColumn(intCount), ":")
                ' The index part is converted implicitly to Integer. A non-numeric index, or an
                ' entry without a colon, throws, and the row is dropped with a logged error.
                intColumn = arrParts(0)

                ' DateValue keeps only the date, so DateCreated ends up as today at midnight for
                ' every row.
                objExcel.DateCreated = DateValue(Now.ToString)

                Select Case arrParts(1)
                    Case "CCMID"
                        ' Values that are not numeric or are longer than eight characters are kept
                        ' only as InterfaceID, with CCMID set to -1. A short number fills both
                        ' fields, so 12345 gives CCMID 12345 and InterfaceID 12345.
                        If Not (IsNumeric(InterfaceData.Item(intColumn))) Or (Len(InterfaceData.Item(intColumn)) > 8) Then
                            objExcel.InterfaceID = Trim(InterfaceData.Item(intColumn).ToString)
                            objExcel.CCMID = -1
                        Else
                            objExcel.CCMID = Trim(InterfaceData.Item(intColumn).ToString)
                            objExcel.InterfaceID = Trim(InterfaceData.Item(intColumn).ToString)
                        End If
                    Case "InterfaceID"
                        If IsDBNull(InterfaceData.Item(intColumn)) Then Exit Sub
                        objExcel.InterfaceID = Trim(InterfaceData.Item(intColumn).ToString)
                        objExcel.CCMID = objExcel.InterfaceID
                    Case "RoomName"
                        ' GetRoomDetails returns ID;Name, or 0;0 for an unknown room, in which
                        ' case the row is dropped. Schema entries after RoomName are then not
                        ' read.
                        arrParts = Split(GetRoomDetails(Trim(InterfaceData.Item(intColumn).ToString)), ";")
                        objExcel.RoomID = arrParts(0)
                        objExcel.RoomName = arrParts(1)
                        If (objExcel.RoomID = 0) Then Exit Sub
                    Case "CustomerName"
                        objExcel.CustomerName = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "DisplayText"
                        objExcel.DisplayText = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "Notes1"
                        objExcel.Notes1 = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "Notes2"
                        objExcel.Notes2 = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "Notes3"
                        objExcel.Notes3 = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "DateFrom"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then strDateFrom = Format(DateValue(Trim(InterfaceData.Item(intColumn).ToString)), "yyyy-MM-dd")
                    Case "DateTo"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then strDateTo = Format(DateValue(Trim(InterfaceData.Item(intColumn).ToString)), "yyyy-MM-dd")
                    Case "TimeFrom"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then
                            ' Text that is not a time is kept as given. It may still form a valid
                            ' date once joined with DateFrom after the loop.
                            strTimeFrom = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                        Else
                            strTimeFrom = Trim(InterfaceData.Item(intColumn).ToString)
                        End If
                    Case "TimeTo"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then
                            strTimeTo = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                        Else
                            strTimeTo = Trim(InterfaceData.Item(intColumn).ToString)
                        End If
                    Case "DateTimeFrom"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then datDateTimeFrom = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "DateTimeTo"
                        If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then datDateTimeTo = Trim(InterfaceData.Item(intColumn).ToString)
                    Case "TimeStamp"
                        If IsNumeric(Trim(InterfaceData.Item(intColumn).ToString)) Then
                            objExcel.TimeStamp = InterfaceData.Item(intColumn).ToString()
                        End If

                End Select
            Next intCount

            ' A valid DateFrom/TimeFrom pair overrides a DateTimeFrom column. With neither,
            ' DateTimeFrom stays at the Date default.
            If IsDate(strDateFrom & " " & strTimeFrom) Then datDateTimeFrom = CDate(strDateFrom & " " & strTimeFrom)
            If IsDate(strDateTo & " " & strTimeTo) Then datDateTimeTo = CDate(strDateTo & " " & strTimeTo)

            objExcel.DateTimeFrom = datDateTimeFrom
            objExcel.DateTimeTo = datDateTimeTo
            ' CustomerName and DisplayText are always overwritten with Notes1, so schema columns
            ' for them do not survive.
            objExcel.CustomerName = objExcel.Notes1
            objExcel.DisplayText = objExcel.Notes1
            objExcel.PublishingType = PublishingType.vmAll

            ' strSQLQuery holds the hash input here, not SQL: the room, both times, the customer
            ' and the notes.
            strSQLQuery = objExcel.RoomName

            strSQLQuery = strSQLQuery & datDateTimeFrom
            strSQLQuery = strSQLQuery & datDateTimeTo
            strSQLQuery = strSQLQuery & objExcel.CustomerName
            strSQLQuery = strSQLQuery & objExcel.Notes1
            strSQLQuery = strSQLQuery & objExcel.Notes2
            strSQLQuery = strSQLQuery & objExcel.Notes3

            objExcel.MD5Hash = CreateMDStringHash(strSQLQuery)

            viewMAXInterfaceItems.Add(objExcel)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferCynoRia2viewMAX(ByVal InterfaceData As ArrayList)
        ' Builds one item from a row of the booking view using strIFCDataSchema, as
        ' TransferExcel2viewMAX does. It additionally clamps multi-day bookings to today and
        ' tomorrow and derives the publishing type from a type code.
        Dim intCount As Integer = 0
        Dim objCynoRia As viewMAXInterfaceItems
        Dim strSQLQuery As String = ""

        Dim datDateTimeFrom As Date = Nothing
        Dim datDateTimeTo As Date = Nothing
        Dim strDateFrom As String = ""
        Dim strDateTo As String = ""
        Dim strTimeFrom As String = ""
        Dim strTimeTo As String = ""
        Dim arrParts() As String = Nothing
        Dim strColumn() As String = Nothing
        Dim intColumn As Integer

        objCynoRia = New viewMAXInterfaceItems

        Try
            strColumn = Split(strIFCDataSchema, ",")

            '# if not all values defined by schema, exit procedure
            If (InterfaceData.Count < UBound(strColumn)) Then Exit Sub

            For intCount = 0 To UBound(strColumn)
                arrParts = Split(strColumn(intCount), ":")
                intColumn = arrParts(0)

                '# Set Default Values
                objCynoRia.DateCreated = DateValue(Now.ToString)

                Select Case arrParts(1)
                    Case "InterfaceID"
                        objCynoRia.InterfaceID = Trim(InterfaceData.Item(intColumn).ToString)

                    Case "Type"
                        ' Code 401 maps to vmRoomOnly; 400 and every other code map to vmAll.
                        Select Case CInt(InterfaceData.Item(intColumn))
                            Case 400
                                objCynoRia.PublishingType = PublishingType.vmAll
                            Case 401
                                objCynoRia.PublishingType = PublishingType.vmRoomOnly
                            Case Else
                                objCynoRia.PublishingType = PublishingType.vmAll
                        End Select

                    Case "Notes1"
                        If Not (IsDBNull(InterfaceData.Item(intColumn))) Then
                            objCynoRia.Notes1 = Trim(InterfaceData.Item(intColumn).ToString)
                        Else
                            objCynoRia.Notes1 = ""
                        End If
                    Case "Notes2"
                        If Not (IsDBNull(InterfaceData.Item(intColumn))) Then
                            objCynoRia.Notes2 = Trim(InterfaceData.Item(intColumn).ToString)
                        Else
                            objCynoRia.Notes2 = ""
                        End If
                    Case "Notes3"
                        If Not (IsDBNull(InterfaceData.Item(intColumn))) Then
                            objCynoRia.Notes3 = Trim(InterfaceData.Item(intColumn).ToString)
                        Else
                            objCynoRia.Notes3 = ""
                        End If
                    Case "DateFrom"
                        If IsDate(InterfaceData.Item(intColumn)) Then strDateFrom = Format(DateValue(InterfaceData.Item(intColumn).ToString), "yyyy-MM-dd")
                    Case "DateTo"
                        If IsDate(InterfaceData.Item(intColumn)) Then strDateTo = Format(DateValue(InterfaceData.Item(intColumn).ToString), "yyyy-MM-dd")
                    Case "TimeFrom"
                        If Not (IsDBNull(InterfaceData.Item(intColumn))) Then
                            If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then
                                strTimeFrom = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                            Else
                                strTimeFrom = Trim(InterfaceData.Item(intColumn).ToString)
                            End If
                        Else
                            ' A null time falls back to the default hours from configuration, so
                            ' 7.5 gives 07:30:00.
                            strTimeFrom = Format(Date.MinValue.AddHours(dblDefaultStartTime), "HH:mm:ss")
                        End If
                    Case "TimeTo"
                        If Not (IsDBNull(InterfaceData.Item(intColumn))) Then
                            If IsDate(Trim(InterfaceData.Item(intColumn).ToString)) Then
                                strTimeTo = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                            Else
                                strTimeTo = Trim(InterfaceData.Item(intColumn).ToString)
                            End If
                        Else
                            strTimeTo = Format(Date.MinValue.AddHours(dblDefaultEndTime), "HH:mm:ss")
                        End If
                    Case "FirstDayTimeFrom"
                        If IsDate(InterfaceData.Item(intColumn)) Then
                            ' On the booking's first day, this column replaces TimeFrom. It
                            ' compares with strDateFrom as set so far, so DateFrom must come
                            ' earlier in the schema for this to take effect.
                            If Format(DateValue(Now.ToString), "yyyy-MM-dd") = strDateFrom Then
                                strTimeFrom = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                            End If
                        End If
                    Case "LastDayTimeTo"
                        If IsDate(InterfaceData.Item(intColumn)) Then
                            ' On the booking's last day, this column replaces TimeTo. Like the
                            ' first-day rule, it depends on DateTo appearing earlier in the
                            ' schema.
                            If Format(DateValue(Now.ToString), "yyyy-MM-dd") = strDateTo Then
                                strTimeTo = Format(TimeValue(Trim(InterfaceData.Item(intColumn).ToString)), "HH:mm:ss")
                            End If
                        End If
                    Case "RoomName"
                        arrParts = Split(GetRoomDetails(Trim(InterfaceData.Item(intColumn).ToString)), ";")
                        objCynoRia.RoomID = arrParts(0)
                        objCynoRia.RoomName = arrParts(1)

                        If (objCynoRia.RoomID = 0) Then Exit Sub

                End Select
            Next intCount

            '# Check Eventduration spanning days
            If CDate(strDateFrom) > DateValue(Now.ToString) Then
                ' A booking that begins after today keeps its own start date; one that began today
                ' or earlier starts today at its start time. A booking from two days ago to three
                ' days ahead, 09:00 to 17:00, becomes today 09:00 to tomorrow 17:00.
                datDateTimeFrom = CDate(strDateFrom & " " & strTimeFrom)
            Else
                datDateTimeFrom = CDate(DateValue(Now.ToString) & " " & strTimeFrom)
            End If

            ' End dates of tomorrow or later are cut to tomorrow at the end time; earlier end
            ' dates end today.
            If CDate(strDateTo) >= DateValue(Now.ToString).AddDays(1) Then
                datDateTimeTo = CDate(DateValue(Now.AddDays(1).ToString) & " " & strTimeTo)
            Else
                datDateTimeTo = CDate(DateValue(Now.ToString) & " " & strTimeTo)
            End If

            objCynoRia.DateTimeFrom = datDateTimeFrom
            objCynoRia.DateTimeTo = datDateTimeTo
            objCynoRia.CustomerName = objCynoRia.Notes1
            objCynoRia.DisplayText = objCynoRia.Notes1

            ' Notes2 and Notes3 are cleared after mapping, so they reach neither the display
            ' fields nor the hash.
            objCynoRia.Notes2 = ""
            objCynoRia.Notes3 = ""

            strSQLQuery = objCynoRia.RoomName
            ' The publishing type name is part of the hash, so switching a booking between 400 and
            ' 401 counts as a change.
            strSQLQuery = strSQLQuery & objCynoRia.PublishingType.ToString
            strSQLQuery = strSQLQuery & datDateTimeFrom
            strSQLQuery = strSQLQuery & datDateTimeTo
            strSQLQuery = strSQLQuery & objCynoRia.CustomerName
            strSQLQuery = strSQLQuery & objCynoRia.Notes1
            strSQLQuery = strSQLQuery & objCynoRia.Notes2
            strSQLQuery = strSQLQuery & objCynoRia.Notes3

            objCynoRia.MD5Hash = CreateMDStringHash(strSQLQuery)

            viewMAXInterfaceItems.Add(objCynoRia)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferCSV2viewMAX(ByVal InterfaceData As String)
        ' Splits one line on chrIFCSeparation and maps it with strIFCDataSchema as
        ' TransferExcel2viewMAX does. Here an InterfaceID column always sets CCMID to -1, and a
        ' TimeStamp column may hold either a number or a date.
        Dim intCount As Integer = 0
        Dim objCSV As viewMAXInterfaceItems
        Dim intStartPosition As Integer = 0
        Dim strSQLQuery As String = ""

        Dim datDateTimeFrom As Date = Nothing
        Dim datDateTimeTo As Date = Nothing
        Dim strDateFrom As String = ""
        Dim strDateTo As String = ""
        Dim strTimeFrom As String = ""
        Dim strTimeTo As String = ""
        Dim arrStrData() As String = Nothing
        Dim arrParts() As String = Nothing
        Dim arrRoomData() As String = Nothing
        Dim strColumn() As String
        Dim intColumn As Integer

        objCSV = New viewMAXInterfaceItems

        Try
            strColumn = Split(strIFCDataSchema, ",")

            ' A schema index beyond the number of fields on the line throws, and the line is
            ' dropped with a logged error.
            arrStrData = Split(InterfaceData, chrIFCSeparation)

            '# Set Default Values
            objCSV.DateCreated = Now
            objCSV.TimeStamp = "-1"

            For intCount = 0 To UBound(strColumn)
                Application.DoEvents()

                arrParts = Split(strColumn(intCount), ":")
                intColumn = arrParts(0)

                Select Case arrParts(1)
                    Case "CCMID"
                        If Not (IsNumeric(arrStrData(intColumn))) Or (Len(arrStrData(intColumn)) > 8) Then
                            '# HEX String
                            objCSV.InterfaceID = Trim(arrStrData(intColumn))
                            objCSV.CCMID = -1
                        Else
                            objCSV.CCMID = Trim(arrStrData(intColumn))
                            objCSV.InterfaceID = Trim(arrStrData(intColumn))
                        End If
                    Case "InterfaceID"
                        If IsDBNull(arrStrData(intColumn)) Then Exit Sub
                        objCSV.InterfaceID = Trim(arrStrData(intColumn))
                        objCSV.CCMID = -1
                    Case "RoomName"
                        arrRoomData = Split(GetRoomDetails(Trim(arrStrData(intColumn))), ";")
                        objCSV.RoomID = arrRoomData(0)
                        objCSV.RoomName = arrRoomData(1)

                        If (objCSV.RoomID = 0) Then Exit Sub
                    Case "CustomerName"
                        objCSV.CustomerName = Trim(arrStrData(intColumn))
                    Case "DisplayText"
                        objCSV.DisplayText = Trim(arrStrData(intColumn))
                    Case "Notes1"
                        objCSV.Notes1 = Trim(arrStrData(intColumn))
                    Case "Notes2"
                        objCSV.Notes2 = Trim(arrStrData(intColumn))
                    Case "Notes3"
                        objCSV.Notes3 = Trim(arrStrData(intColumn))
                    Case "DateFrom"
                        If IsDate(Trim(arrStrData(intColumn))) Then strDateFrom = Format(DateValue(Trim(arrStrData(intColumn))), "yyyy-MM-dd")
                    Case "DateTo"
                        If IsDate(Trim(arrStrData(intColumn))) Then strDateTo = Format(DateValue(Trim(arrStrData(intColumn))), "yyyy-MM-dd")
                    Case "TimeFrom"
                        If IsDate(Trim(arrStrData(intColumn))) Then
                            strTimeFrom = Format(TimeValue(Trim(arrStrData(intColumn))), "HH:mm:ss")
                        Else
                            strTimeFrom = Trim(arrStrData(intColumn))
                        End If
                    Case "TimeTo"
                        If IsDate(Trim(arrStrData(intColumn))) Then
                            Console.WriteLine(Trim(arrStrData(intColumn)))
                            strTimeTo = Format(TimeValue(Trim(arrStrData(intColumn))), "HH:mm:ss")
                        Else
                            strTimeTo = Trim(arrStrData(intColumn))
                        End If
                    Case "DateTimeFrom"
                        If IsDate(Trim(arrStrData(intColumn))) Then datDateTimeFrom = CDate(Trim(arrStrData(intColumn)))
                    Case "DateTimeTo"
                        If IsDate(Trim(arrStrData(intColumn))) Then datDateTimeTo = CDate(Trim(arrStrData(intColumn)))
                    Case "TimeStamp"
                        If (IsNumeric(Trim(arrStrData(intColumn)))) Then objCSV.TimeStamp = arrStrData(intColumn)
                        ' A date is stored as its tick count, so AutoCollection2CSVItems can
                        ' compare it numerically like a numeric stamp; a later date gives a larger
                        ' value.
                        If (IsDate(Trim(arrStrData(intColumn)))) Then objCSV.TimeStamp = CDate(arrStrData(intColumn)).Ticks.ToString
                End Select
            Next intCount

            ' A valid DateFrom/TimeFrom pair overrides a DateTimeFrom column, as in
            ' TransferExcel2viewMAX.
            If IsDate(strDateFrom & " " & strTimeFrom) Then datDateTimeFrom = CDate(strDateFrom & " " & strTimeFrom)
            If IsDate(strDateTo & " " & strTimeTo) Then datDateTimeTo = CDate(strDateTo & " " & strTimeTo)

            objCSV.DateTimeFrom = datDateTimeFrom
            objCSV.DateTimeTo = datDateTimeTo
            ' CustomerName and DisplayText always end up equal to Notes1, whatever the schema
            ' mapped to them.
            objCSV.CustomerName = objCSV.Notes1
            objCSV.DisplayText = objCSV.Notes1
            objCSV.PublishingType = PublishingType.vmAll

            strSQLQuery = objCSV.RoomName

            strSQLQuery = strSQLQuery & datDateTimeFrom
            strSQLQuery = strSQLQuery & datDateTimeTo
            strSQLQuery = strSQLQuery & objCSV.CustomerName
            strSQLQuery = strSQLQuery & objCSV.Notes1
            strSQLQuery = strSQLQuery & objCSV.Notes2
            strSQLQuery = strSQLQuery & objCSV.Notes3

            objCSV.MD5Hash = CreateMDStringHash(strSQLQuery)

            viewMAXInterfaceItems.Add(objCSV)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)

        End Try
    End Sub

    Private Sub TransferProtel2viewMAX(ByVal InterfaceData As XMLItems.GeneralXMLItemCollection)
        ' Clears the working list, then adds one item per parsed record whose RoomName is known in
        ' NVRoom. EventName goes to Notes1 and DisplayText, Company to CustomerName, BookName to
        ' Notes2 and DoorCard to Notes3.
        Dim intCount As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim strSQLQuery As String = ""
        Dim objProtel As viewMAXInterfaceItems = Nothing

        Dim datDateTimeFrom As Date = Nothing
        Dim datDateTimeTo As Date = Nothing

        Try
            viewMAXInterfaceItems.Clear()

            For intCount = 0 To InterfaceData.Count - 1

                objProtel = New viewMAXInterfaceItems

                '# Get the Room ID from the Room table
                objProtel.RoomID = GetRoomID(InterfaceData(intCount).RoomName)
                If Not (objProtel.RoomID = 0) Then
                    objProtel.DateCreated = Now

                    ' Date and time parts are joined as short culture text and converted back,
                    ' which drops seconds.
                    datDateTimeFrom = InterfaceData(intCount).StartDate.ToShortDateString & " " & InterfaceData(intCount).StartTime.ToShortTimeString
                    datDateTimeTo = InterfaceData(intCount).EndDate.ToShortDateString & " " & InterfaceData(intCount).EndTime.ToShortTimeString

                    objProtel.CCMID = InterfaceData(intCount).EventID
                    objProtel.InterfaceID = objProtel.CCMID.ToString
                    objProtel.DateTimeFrom = datDateTimeFrom
                    objProtel.DateTimeTo = datDateTimeTo
                    objProtel.RoomName = InterfaceData(intCount).RoomName
                    objProtel.CustomerName = InterfaceData(intCount).Company
                    objProtel.Notes1 = InterfaceData(intCount).EventName
                    objProtel.Notes2 = InterfaceData(intCount).BookName
                    objProtel.Notes3 = InterfaceData(intCount).DoorCard
                    objProtel.DisplayText = InterfaceData(intCount).EventName
                    objProtel.PublishingType = PublishingType.vmAll

                    strSQLQuery = objProtel.RoomName

                    strSQLQuery = strSQLQuery & datDateTimeFrom
                    strSQLQuery = strSQLQuery & datDateTimeTo
                    strSQLQuery = strSQLQuery & objProtel.CustomerName
                    strSQLQuery = strSQLQuery & objProtel.Notes1
                    strSQLQuery = strSQLQuery & objProtel.Notes2
                    strSQLQuery = strSQLQuery & objProtel.Notes3

                    objProtel.MD5Hash = CreateMDStringHash(strSQLQuery)

                    viewMAXInterfaceItems.Add(objProtel)

                End If
            Next
        Catch ex As Exception
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferBankettProfi2viewMAX(ByVal InterfaceData As XMLItems.GeneralXMLItemCollection)
        ' Same shape as TransferProtel2viewMAX, except that Company fills CustomerName, Notes1 and
        ' DisplayText, and EventName goes to Notes2.
        Dim intCount As Integer = 0
        Dim datDateTimeFrom As Date
        Dim datDateTimeTo As Date
        Dim objBankettProfi As viewMAXInterfaceItems
        Dim strMD5 As String

        Try
            viewMAXInterfaceItems.Clear()

            For intCount = 0 To InterfaceData.Count - 1

                objBankettProfi = New viewMAXInterfaceItems

                objBankettProfi.RoomID = GetRoomID(InterfaceData(intCount).RoomName)
                If Not (objBankettProfi.RoomID = 0) Then

                    '# Not used -> Data not sorted,
                    '==============================
                    objBankettProfi.DateCreated = Now

                    datDateTimeFrom = InterfaceData(intCount).StartDate.ToShortDateString & " " & InterfaceData(intCount).StartTime.ToShortTimeString
                    datDateTimeTo = InterfaceData(intCount).EndDate.ToShortDateString & " " & InterfaceData(intCount).EndTime.ToShortTimeString

                    objBankettProfi.CCMID = InterfaceData(intCount).EventID
                    objBankettProfi.InterfaceID = objBankettProfi.CCMID.ToString
                    objBankettProfi.DateTimeFrom = datDateTimeFrom
                    objBankettProfi.DateTimeTo = datDateTimeTo
                    objBankettProfi.RoomName = InterfaceData(intCount).RoomName
                    objBankettProfi.CustomerName = InterfaceData(intCount).Company
                    objBankettProfi.Notes1 = InterfaceData(intCount).Company
                    objBankettProfi.Notes2 = InterfaceData(intCount).EventName
                    objBankettProfi.Notes3 = InterfaceData(intCount).DoorCard
                    objBankettProfi.DisplayText = InterfaceData(intCount).Company
                    objBankettProfi.PublishingType = PublishingType.vmAll

                    strMD5 = objBankettProfi.RoomName
                    strMD5 = strMD5 & datDateTimeFrom
                    strMD5 = strMD5 & datDateTimeTo
                    strMD5 = strMD5 & objBankettProfi.CustomerName
                    strMD5 = strMD5 & objBankettProfi.Notes1
                    strMD5 = strMD5 & objBankettProfi.Notes2
                    strMD5 = strMD5 & objBankettProfi.Notes3

                    objBankettProfi.MD5Hash = CreateMDStringHash(strMD5)

                    viewMAXInterfaceItems.Add(objBankettProfi)

                End If
            Next
        Catch ex As Exception
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    Private Sub TransferExchange2viewMAX(ByVal appEvent As Appointment, ByVal intRoomID As Integer, ByVal strRoomName As String)
        ' Maps one appointment to an item for the given room and appends it to the working list.
        ' Errors are logged, and the appointment is then left out.
        Dim objExchange As New viewMAXInterfaceItems

        Try
            Dim datStart As Date = Nothing
            Dim datEnd As Date = Nothing

            '# Check for all day events
            If appEvent.IsAllDayEvent Then
                ' dblDefaultStartTime and dblDefaultEndTime are hours of today, 7.5 being 07:30.
                datStart = Now.Date.AddHours(dblDefaultStartTime)
                datEnd = Now.Date.AddHours(dblDefaultEndTime)
            Else
                datStart = appEvent.Start()
                datEnd = appEvent.End()
            End If

            With objExchange
                .RoomID = intRoomID
                .RoomName = strRoomName
                .DateCreated = Now
                ' The ticks of the iCalendar stamp act as the change marker that
                ' AutoCollection2ExchangeItems compares, and the hash is left empty.
                .TimeStamp = appEvent.ICalDateTimeStamp.Value.Ticks.ToString

                .MD5Hash = ""
                ' Month and day, the room ID padded to eight digits and the iCalendar UID make up
                ' the key, so the same meeting gets a separate row per day and per room. Room 42
                ' contributes 00000042 after the four digits of month and day.
                .InterfaceID = Format(Now.Month, "00") & Format(Now.Day, "00") & Format(intRoomID, "00000000") & appEvent.ICalUid.ToString
                .CCMID = 0

                '# if private event on -> show generic subject for No-Admins 
                If appEvent.Sensitivity = Sensitivity.Normal Then
                    ' Any sensitivity other than Normal shows strPrivateMessage instead of the
                    ' subject. Subjects are cut to 200 characters here and CustomerName to 120
                    ' below.
                    .Notes1 = Strings.Left(appEvent.Subject, 200)
                Else
                    .Notes1 = strPrivateMessage
                End If

                .Notes2 = ""
                .Notes3 = appEvent.LastModifiedName

                .DateTimeFrom = datStart
                .DateTimeTo = datEnd

                .CustomerName = Strings.Left(objExchange.Notes1, 120)
                .DisplayText = objExchange.Notes1
                .PublishingType = PublishingType.vmAll

            End With

            viewMAXInterfaceItems.Add(objExchange)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the MD5 of the text as 32 upper-case hex characters, or an empty string after a
    ''' message box on error. The text is encoded as ASCII first, so every non-ASCII character
    ''' becomes ? before hashing. Each byte is padded to two digits, so 10 gives 0A.
    ''' </summary>
    Public Function CreateMDStringHash(ByVal strData As String) As String
        Dim Hash As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
        Dim ByteSource() As Byte
        Dim ByteHash() As Byte
        Dim strResult As String = ""
        Dim strTest As String = ""
        Dim intCount As Integer

        Try
            ByteSource = System.Text.Encoding.ASCII.GetBytes(strData)
            ByteHash = Hash.ComputeHash(ByteSource)

            For intCount = 0 To ByteHash.Length - 1
                strTest = Hex(ByteHash(intCount))
                If Len(strTest) = 1 Then strTest = "0" & strTest
                strResult = strResult & strTest
            Next

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
            strResult = ""
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Looks up the NVRoom row whose InterfaceID matches and returns its ID and Name joined by a
    ''' semicolon, such as 12;Hall A. An unknown room logs a message and returns 0;0, which callers
    ''' treat as "skip this record". A database error returns Nothing.
    ''' </summary>
    Private Shared Function GetRoomDetails(ByVal strInterfaceID As String) As String

        Dim sqlStmt As String = ""
        Dim strResult As String = Nothing

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                sqlStmt = "select "
                sqlStmt = sqlStmt & "ID, Name "
                sqlStmt = sqlStmt & "from NVRoom "
                sqlStmt = sqlStmt & "where InterfaceID = @InterfaceID "

                Using SqlCommand As New SqlCommand(sqlStmt, SqlConnection)
                    ' If(..., "") sends an empty string instead of a null parameter value.
                    SqlCommand.Parameters.AddWithValue("@InterfaceID", If(strInterfaceID, ""))
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader()

                        If SqlDataReader.Read Then
                            strResult = SqlDataReader.Item("ID").ToString & ";" & SqlDataReader.Item("Name").ToString
                        Else
                            LogMessage("Room '" & strInterfaceID & "' could not be found - check Room setup")
                            strResult = "0;0"
                        End If

                        SqlDataReader.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("Error resolving Room ID: ERROR > " & ex.ToString)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' Returns NVRoom.ID for the given InterfaceID, or 0 when no room matches or the query fails;
    ''' callers drop records with 0. When several rooms share an InterfaceID, the first row read
    ''' wins.
    ''' </summary>
    Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer

        Dim intRoomID As Integer = 0
        Dim strStmt As String = ""

        strStmt = "select "
        strStmt = strStmt & "ID "
        strStmt = strStmt & "from NVRoom "
        strStmt = strStmt & "where InterfaceID = @InterfaceID "

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                Using SqlCommand As New SqlCommand(strStmt, SqlConnection)
                    SqlCommand.Parameters.AddWithValue("@InterfaceID", If(strInterfaceID, ""))
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader()

                        If SqlDataReader.Read Then
                            intRoomID = SqlDataReader.Item("ID")
                        Else
                            LogMessage("Room '" & strInterfaceID & "' could not be found - check Room setup")
                            intRoomID = 0
                        End If

                        SqlDataReader.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("Error resolving Room ID: ERROR > " & ex.ToString)
        End Try

        Return intRoomID
    End Function

    ''' <summary>
    ''' Marks every NVRoom row as changed, the same flag RunWebInterface looks for. timPolling_Tick
    ''' calls this only on a real day change.
    ''' </summary>
    Public Sub SetAllRoomsFlag()
        Dim sqlStmt As String = ""

        Try
            Using SqlConnection As New SqlConnection(strDBConnection)
                SqlConnection.Open()

                sqlStmt = "update "
                sqlStmt = sqlStmt & "NVRoom set "
                sqlStmt = sqlStmt & "Changed = 1 "

                Using SqlCommand As New SqlCommand(sqlStmt, SqlConnection)
                    SqlCommand.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Prepends a timestamped line to strMessage and keeps only the first 20000 characters, so the
    ''' oldest text drops off the end. The message goes to WriteToLog when logging is on or when it
    ''' contains ERROR in any letter case.
    ''' </summary>
    Public Shared Sub LogMessage(ByVal Message As String)
        Dim ex As Exception

        Try
            strMessage = Strings.Left("[" & Now.ToShortTimeString & "] " & Message & vbNewLine & strMessage, 20000)

            If bolWriteLog Or InStr(Message, "ERROR", CompareMethod.Text) <> 0 Then
                WriteToLog(viewMAXModule, strDBConnection, Message)
            End If


        Catch ex
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the bar down by 10 per tick from the 100 set at the end of each poll. The check keeps
    ''' it from going below 0 when the ticks outrun the poll.
    ''' </summary>
    Private Sub timProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timProgress.Tick
        If pgrPolling.Value >= 10 Then
            pgrPolling.Value = pgrPolling.Value - 10
        End If
    End Sub

    ''' <summary>
    ''' Runs one complete poll and is also called directly by tmiGetDataNow_Click. Both timers and
    ''' the manual menu item stay disabled for the whole run and are re-enabled at the end, so a
    ''' long import delays the next poll instead of overlapping it.
    ''' </summary>
    Private Sub timPolling_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timPolling.Tick
        Dim ex As Exception

        '################################
        '### Set Progress Bar to zero
        '################################
        timProgress.Enabled = False
        timPolling.Enabled = False
        tmiGetDataNow.Enabled = False
        txtControl.BackColor = Color.LightPink
        ' Refresh paints the pink status before the import blocks the UI thread.
        Me.Refresh()
        pgrPolling.Value = 0
        tosTop.Enabled = False
        panStatus.Enabled = False

        Me.Cursor = Cursors.WaitCursor

        '############################################################
        '### Check if Date has changed OR Program just started...  
        '############################################################
        If Format(Today, "dd.MM.yyyy") <> Format(CDate(labDate.Text), "dd.MM.yyyy") Or bolStartUp Then

            '### Set all rooms as changed
            Try
                ' A day change is detected by comparing today with the date text kept in labDate.
                ' It is updated first, so each change is handled only once.
                labDate.Text = Today.ToShortDateString

                If bolStartUp = False Then
                    ' On a real day change, though not on the first poll after start, all rooms
                    ' are flagged and bolChanged forces new screens.
                    SetAllRoomsFlag()

                    bolChanged = True
                End If

                bolStartUp = False
            Catch ex
                LogMessage("ERROR Changing date ")
            End Try
        End If

        '#########################################
        '## Load configuration from database
        '#########################################
        LoadConfiguration()

        '#########################################
        '## RUN interface type
        '#########################################
        Select Case intIFCTypeID
            ' The configuration has just been reloaded, so a changed interface type or address
            ' takes effect on this poll.
            Case InterfaceType.vmMFSuite8
                RunV8Interface()

            Case InterfaceType.vmMFOpera
                RunOperaInterface()

            Case InterfaceType.vmMSExcel
                RunExcelInterface()

            Case InterfaceType.vmCynoRia
                RunCynoRiaInterface()

            Case InterfaceType.vmCSVText
                RunCSVInterface()

            Case InterfaceType.vmProtelXML
                RunProtelInterface()

            Case InterfaceType.vmWeb
                RunWebInterface()

            Case InterfaceType.vmBankettProfi
                RunBankettProfiInterface()

            Case InterfaceType.vmMSExchange
                RunExchangeInterface()

            Case Else
                ' Replaces the whole status text instead of logging.
                strMessage = "No Interface"

        End Select

        '#########################
        '## Create new displays
        '#########################
        If bolChanged Then
            ' Screens are rebuilt at most once per poll, and only when something set bolChanged.
            viewMAXUpdate.CreateDisplays()
            LogMessage("New Screens created")
            bolChanged = False
        End If

        txtStatus.Text = strMessage

        pgrPolling.Value = 100
        ' Intervals are recomputed because the reload may have changed the polling interval.
        timPolling.Interval = CInt(labInterval.Text) * 1000
        timProgress.Interval = CInt(labInterval.Text) * 100

        tosTop.Enabled = True
        panStatus.Enabled = True

        Me.Cursor = Cursors.Default
        txtControl.BackColor = Color.PaleGreen

        tmiGetDataNow.Enabled = True

        timProgress.Enabled = True
        timPolling.Enabled = True
    End Sub

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        LogMessage("Shutting down Interface...")
    End Sub

    ''' <summary>
    ''' Downloads the file named by labIFCAddress to import.txt in the local user app-data folder,
    ''' replacing any earlier copy. It returns 1 on success, or 0 on any error, which is logged.
    ''' </summary>
    Private Function FTPDownloadFile() As Integer
        Dim buffer() As Byte
        Dim credentials As NetworkCredential
        Dim FileStreamDest As FileStream
        Dim ftpRequest As FtpWebRequest
        Dim ftpResponse As FtpWebResponse
        Dim read As Integer
        Dim readSize As Integer
        Dim ResStream As Stream
        Dim strHost As String
        Dim strPath As String
        Dim strFile As String

        Try
            strFile = labIFCAddress.Text
            strPath = ""
            strHost = ""

            '### Create network credentials for the FTP-site
            credentials = New NetworkCredential(strIFCUser, strIFCPassword)

            strFile = Replace(LCase(strFile), "ftp://", "")
            strPath = Strings.Left(strFile, InStr(strFile, "/") - 1)
            strHost = Strings.Right(strFile, Len(strFile) - (InStr(strFile, "/") - 1))

            ftpRequest = CType(FtpWebRequest.Create("ftp://" & strPath & "/" & strHost), FtpWebRequest)

            With ftpRequest
                .Credentials = credentials
                .Method = WebRequestMethods.Ftp.DownloadFile
                .UsePassive = bolFTPPassive
                .UseBinary = True
                .KeepAlive = False
                ' FTPTimeOut is in seconds, while the request expects milliseconds.
                .Timeout = My.Settings.FTPTimeOut * 1000
            End With

            ftpResponse = CType(ftpRequest.GetResponse, FtpWebResponse)
            ResStream = ftpResponse.GetResponseStream
            FileStreamDest = New FileStream(Application.LocalUserAppDataPath & "\import.txt", FileMode.Create)

            ' ReDim with 2048 creates 2049 bytes. Each Read asks for at most 2048, and only the
            ' count actually read is written.
            readSize = 2 * 1024
            ReDim buffer(readSize)
            read = ResStream.Read(buffer, 0, readSize)

            Do While read > 0
                FileStreamDest.Write(buffer, 0, read)
                read = ResStream.Read(buffer, 0, readSize)
            Loop

            FileStreamDest.Close()
            ResStream.Close()

            Return 1

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            LogMessage(ex.Message)
            Return 0
        End Try

    End Function

    '################################################
    '### Show Menu & change date, roomcount and 
    '### License Control
    '################################################
    Private Sub timRetryDBConnect_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timRetryDBConnect.Tick
        Me.Refresh()

        ' The timer is stopped during the attempt and restarted only on failure, so configuration
        ' keeps being retried until the database answers; DBConnected then starts polling.
        timRetryDBConnect.Enabled = False

        If LoadConfiguration() Then
            DBConnected()
        Else
            timRetryDBConnect.Enabled = True
        End If
    End Sub

    Private Sub tmiGetDataNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmiGetDataNow.Click
        ' Runs a poll at once. Because the poll disables and re-enables both timers when done, the
        ' countdown to the next automatic poll starts over.
        timPolling_Tick(sender, e)
    End Sub

    Private Sub tmiShowLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmiShowLog.Click
        ' Shown modally and disposed afterwards. DBConnected enables the menu item only when
        ' logging was on at start-up.
        Dim frmLog As New frmLog

        Try
            frmLog.ShowDialog()
            frmLog.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub tmiExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmiExit.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunHTTPReader()
    End Sub

    '##########################################
    '## System notification Eventhandler
    '##########################################
    Private Sub ntiInterface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' TopMost keeps the restored window above other windows.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.TopMost = True
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim MsgResult As MsgBoxResult

        ' Only a close by the user asks for confirmation; closes for other reasons, such as
        ' Windows shutdown, proceed at once.
        If e.CloseReason = CloseReason.UserClosing Then
            MsgResult = MsgBox("Do you want to shut down the viewMAX Interface?", MsgBoxStyle.YesNo, "viewMAX Interface")
            If MsgResult = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Disposing the notify icon removes it from the tray at once.
        ntiInterface.Dispose()

        With My.Settings
            .WindowState = CInt(Me.WindowState)

            ' Bounds are saved only when the window is not maximized, so the next start restores
            ' the last normal size and position.
            If (Me.WindowState <> FormWindowState.Maximized) Then
                .top = Me.Top
                .left = Me.Left
                .width = Me.Width
                .height = Me.Height
            End If
        End With

    End Sub
End Class
