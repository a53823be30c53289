Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports SqlStub
Imports talvaTix
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The SQL Server stand-in with the viewMAX schema of 004's update.sql, started once for all tests.
''' </summary>
Public Class ViewMAXDatabase
    Implements IDisposable

    Public ReadOnly Server As SqlStubServer = SqlStubServer.Start()

    Public Sub New()
        Dim strRoot As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(strRoot, "Signage.slnx"))
            strRoot = Path.GetDirectoryName(strRoot.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Server.RunScript(Path.Combine(strRoot, "004_selmeTor", "src", "update.sql"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub
End Class

''' <summary>
''' Empty tables for each test, rows written with parameters, and the checks of rendered JPEGs. 005 keeps its
''' settings in Shared fields, so the tests run one after another.
''' </summary>
Public MustInherit Class Harness
    Implements IClassFixture(Of ViewMAXDatabase)

    Protected Const Black As Integer = &HFF000000
    Protected Const White As Integer = -1
    Protected Const ModuleName As String = "talvaTix.Tests"
    Protected ReadOnly cs As String
    Protected ReadOnly datNow As Date

    Protected Sub New(ByVal db As ViewMAXDatabase)
        cs = db.Server.ConnectionString()
        ' Whole seconds, as the datetime columns keep them exactly.
        Dim datStart As Date = Now
        datNow = datStart.AddTicks(-(datStart.Ticks Mod TimeSpan.TicksPerSecond))
        For Each strTable As String In {"NVLog", "NVImages", "NVFTPUpload", "NVSequences", "NVMovies", "NVInfoBoard", "NVRoom", "NVTerminal",
                                        "NVTemplate", "NVTempText", "NVTempPic", "NVTermiRoom", "NVGroups", "NVGroupsRooms", "NVTerminalGroups",
                                        "NVClusters", "NVClusterTerminals", "NVClusterRooms", "NVInfoText", "NVInfoTextSchedule",
                                        "NVTerminalSchedule", "NVInterface"}
            Exec("delete from " & strTable)
        Next
        Exec("update NVConfig set InfoTextUpdated = 0, BigDisplayUpdated = 0")
    End Sub

    ''' <summary>The settings object as 004 and 006 build it before each update cycle.</summary>
    Protected Function Displays(Optional ByVal bolLicensed As Boolean = True) As belvaRaScreen.Displays
        Return New belvaRaScreen.Displays(bolLicensed, "./.", True, 0, 0, 95, 3, ModuleName, 8, 18, cs)
    End Function

    Protected Sub Exec(ByVal strSQL As String, ByVal ParamArray args() As Object)
        SqlStub.SqlStubServer.Exec(cs, strSQL, args)
    End Sub

    Protected Function Rows(ByVal strSQL As String, ByVal ParamArray args() As Object) As List(Of Object())
        Return SqlStub.SqlStubServer.Rows(cs, strSQL, args)
    End Function

    Protected Function Scalar(ByVal strSQL As String, ByVal ParamArray args() As Object) As Object
        Return SqlStub.SqlStubServer.Scalar(cs, strSQL, args)
    End Function

    ''' <summary>Inserts a row and gives its identity.</summary>
    Protected Function Insert(ByVal strSQL As String, ByVal ParamArray args() As Object) As Integer
        Return CInt(Scalar(strSQL & "; select SCOPE_IDENTITY()", args))
    End Function

    ''' <summary>
    ''' A white 800 x 600 template (NVScreenSizes 0) with one black text field at 20,20 (760 x 100) holding
    ''' "#" &amp; strText, so the middle of the screen stays blank.
    ''' </summary>
    Protected Function Template(ByVal strText As String, Optional ByVal intMaxRows As Integer = 0, Optional ByVal intNextEvent As Integer = -1) As Integer
        Dim intID As Integer = Insert("insert into NVTemplate (Name, PicSize, BackGroundType, GradientType, color1, color2, StatusLEDColor, StatusLEDLevel, " &
                                      "HideText_1, NVNextEventTemplateID, RowsHeight, MaxRowsPerScreen, SortOrder, BlendingType, BlendingTime) " &
                                      "values (@p0, 0, 0, 0, -1, -1, 0, 0, 0, @p1, 50, @p2, 1, 1, 5)", strText, intNextEvent, intMaxRows)
        Exec("insert into NVTempText (NVTemplateID, Name, DefValue, XVal, YVal, Width, Height, bcolor, fcolor, fontsize, fontname, fontstyle, TextAlign) " &
             "values (@p0, 'Text', @p1, 20, 20, 760, 100, @p2, @p3, 28, 'DejaVu Sans', 'Bold', 1)", intID, "#" & strText, White, Black)
        Return intID
    End Function

    ''' <summary>A room and its terminal (its own parent), sending default screens from intDefault.</summary>
    Protected Function Terminal(ByVal strName As String, ByVal intType As Integer, ByVal intTemplate As Integer, Optional ByVal intDefault As Integer = 0,
                                Optional ByVal intProtocol As Integer = 0, Optional ByRef intRoom As Integer = 0) As Integer
        intRoom = Insert("insert into NVRoom (Name, Description, Symbol, DispOrder, NVTemplateID, Changed) values (@p0, 'Floor 1', 'A', 1, @p1, 1)", strName, intTemplate)
        Dim intID As Integer = Insert("insert into NVTerminal (Name, TerminalType, Protocol, Rotate, Res_Horizontal, Res_Vertical, SendDef, NVRoomID, " &
                                      "NVDefaultScreenID, AllowInfoText, ShowAllRooms, PlayerType) values (@p0, @p1, @p2, 0, 800, 600, 1, @p3, @p4, 0, 0, 0)",
                                      "Door " & strName, intType, intProtocol, intRoom, intDefault)
        Exec("update NVTerminal set NVParentTerminalID = ID where ID = @p0", intID)
        Return intID
    End Function

    ''' <summary>An info board entry whose room display and public list times run from datFrom to datTo.</summary>
    Protected Function Board(ByVal intRoom As Integer, ByVal intTemplate As Integer, ByVal strText As String, ByVal datFrom As Date, ByVal datTo As Date) As Integer
        Return Insert("insert into NVInfoBoard (NVRoomID, NVTemplateID, InterfaceID, Datetime_From, Datetime_To, EventDtTime_From, EventDtTime_To, " &
                      "PublicDatetime_From, PublicDatetime_To, RoomDisplayText, BigDisplayText) values (@p0, @p1, @p2, @p3, @p4, @p3, @p4, @p3, @p4, @p5, @p5)",
                      intRoom, intTemplate, "IFC-" & strText, datFrom, datTo, strText)
    End Function

    ''' <summary>Upload rows of a terminal: ID, Type, Status, DateTime_From, NVImageID, NVInfoBoardID, NVSequenceID, ParameterXML.</summary>
    Protected Function Uploads(ByVal intTerminal As Integer) As List(Of Object())
        Return Rows("select ID, Type, Status, DateTime_From, NVImageID, NVInfoBoardID, NVSequenceID, ParameterXML, NVMovieID from NVFTPUpload " &
                    "where NVTerminalID = @p0 order by DateTime_From, ID", intTerminal)
    End Function

    ''' <summary>The JPEG of an NVImages row, decoded.</summary>
    Protected Function Picture(ByVal objImageID As Object) As Bitmap
        Return New Bitmap(New MemoryStream(CType(Scalar("select Image from NVImages where ID = @p0", objImageID), Byte())))
    End Function

    ''' <summary>Pixels darker than dblBrightness inside rect (every second pixel).</summary>
    Protected Shared Function Ink(ByVal bmp As Bitmap, ByVal rect As Rectangle, Optional ByVal dblBrightness As Double = 0.5) As Integer
        Dim n As Integer = 0
        For x As Integer = rect.Left To rect.Right - 1 Step 2
            For y As Integer = rect.Top To rect.Bottom - 1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < dblBrightness Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>An 800 x 600 screen with text in the template's text field.</summary>
    Protected Sub AssertScreen(ByVal objImageID As Object)
        Using bmp As Bitmap = Picture(objImageID)
            Assert.Equal(New Size(800, 600), bmp.Size)
            Assert.True(Ink(bmp, New Rectangle(20, 20, 760, 100)) > 20, "no text drawn")
        End Using
    End Sub

    Protected Function Log() As String
        Return String.Join(vbLf, Rows("select LogDetails from NVLog").Select(Function(r) r(0).ToString()))
    End Function
End Class
