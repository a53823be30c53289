' Moves booking rows from an interface source into the NVInfoBoard table, removes them again, and
' starts the display rebuild. InsertInfoBoard reads the current row of a SqlDataReader. It drops
' rows marked as hidden and, unless frmMain.bolShowNextEvent is set, rejects rows that overlap
' another entry in a single-occupancy room. It then calls AddInfoBoard to write the row and sets
' the room's Changed flag. DeleteInfoBoard removes every entry for an InterfaceID together with
' its NVFTPUpload and NVImages rows, then sets the room's Changed flag. Shared fields carry values
' between calls. The second namespace holds a serializable item class and a typed list of those
' items.
Imports System.Data.SqlClient

Namespace viewMAXInfoboard
    Public Class viewMAXUpdate

        ''' <summary>
        ''' Shared, so one value serves every caller. CheckAutoUpdateBigDisp sets it True when
        ''' NVConfig.BigDispAllRoom is 0 or null and False for any other number.
        ''' </summary>
        Private Shared bolIncludeAllRoom As Boolean = True

        ''' <summary>
        ''' These three instance flags keep their starting values until CheckAutoUpdateBigDisp
        ''' overwrites them from the first NVConfig row.
        ''' </summary>
        Private DemoComment As Boolean = True
        Private AutoUpdateBDisp As Boolean = True
        Private BigDispUpdated As Boolean = False
        ''' <summary>
        ''' Set by AddInfoBoard from NVRoom.NVTemplateID, or -1 when that column is null. If no
        ''' NVRoom row matches, it keeps whatever the previous call left in it.
        ''' </summary>
        Private Shared intTemplateID As Integer
        ''' <summary>
        ''' Receives the new NVInfoBoard id in AddInfoBoard. The other methods declare locals with
        ''' the same name, which hide this field inside them.
        ''' </summary>
        Private Shared intInfoID As Integer
        ''' <summary>
        ''' Recomputed on every AddInfoBoard call and then used as PublicDatetime_From. Being
        ''' shared, it also holds the last value afterwards.
        ''' </summary>
        Private Shared datPublicDateTimeFrom As Date
        Private Shared bolIconAvailable As Boolean = False
        Private Shared bolHideText_1 As Boolean = False
        ''' <summary>
        ''' Copied from frmMain.strDoNotShow at the start of each InsertInfoBoard, so a setting
        ''' changed between rows takes effect on the next row.
        ''' </summary>
        Private Shared strDoNotShow As String

        ''' <summary>
        ''' Look-ahead passed to the public, group and cluster display updates in CreateDisplays.
        ''' </summary>
        Private Shared intDaysInAdvance As Integer = 2
        ''' <summary>
        ''' A shared initializer runs once, so this copies frmMain.strDBConnection when the class is
        ''' first used. A later reassignment on frmMain is not seen here, although CreateDisplays
        ''' passes frmMain's current value directly.
        ''' </summary>
        Private Shared strDBConnection As String = frmMain.strDBConnection

        ''' <summary>
        ''' Builds a Displays object from the current frmMain settings, then calls the shared update
        ''' methods of that type in a fixed order. The order is room boards, then the public, group
        ''' and cluster displays with the look-ahead, then the configuration update and the room
        ''' reset.
        ''' </summary>
        Public Shared Sub CreateDisplays()

            Dim clasDisplay As New talvaTix.belvaRaScreen.Displays(frmMain.bolLicenseValid, _
                                                                          frmMain.strDoNotShow, _
                                                                          frmMain.bolShowNextEvent, _
                                                                          frmMain.intPreStart, _
                                                                          frmMain.intPostEnd, _
                                                                          frmMain.intQuality, _
                                                                          frmMain.intBrightness, _
                                                                          frmMain.viewMAXModule, _
                                                                          frmMain.dblDefaultStartTime, _
                                                                          frmMain.dblDefaultEndTime, _
                                                                          frmMain.strDBConnection)

            talvaTix.belvaRaScreen.Displays.UpdateRoomBoards()
            ' Only these three date-ranged updates take intDaysInAdvance (2); the room board
            ' update takes no argument.
            talvaTix.belvaRaScreen.Displays.UpdatePublicDisplays(intDaysInAdvance)
            talvaTix.belvaRaScreen.Displays.UpdateGroupDisplays(intDaysInAdvance)
            talvaTix.belvaRaScreen.Displays.UpdateClusterDisplays(intDaysInAdvance)
            talvaTix.belvaRaScreen.Displays.UpdateConfig(1)
            talvaTix.belvaRaScreen.Displays.ResetRooms()
        End Sub

        ''' <summary>
        ''' InterfaceData must already be positioned on a row by Read. Columns read through this
        ''' method and AddInfoBoard include Notes1, Notes2, Notes3, InterfaceID, RoomID,
        ''' DateTimeFrom, DateTimeTo, DisplayText, PublishingType and CCMID. Failures are logged and
        ''' never raised, so the caller cannot tell an inserted row from a skipped one.
        ''' </summary>
        Public Shared Sub InsertInfoBoard(ByVal InterfaceData As SqlDataReader, ByVal strIFCDoNotShow As String)

            ' Fixed at True, so the ElseIf below is taken whenever CheckOverlapping reports a
            ' clash.
            Dim bolTransOverlapping As Boolean = True
            Dim bolOverlapping As Boolean

            Dim objEvent As lorveTix.viewMAXEvent.EventItem
            Dim strSQL As String = ""
            ' Local copy that hides the shared field; -1 is the failure value AddInfoBoard
            ' returns.
            Dim intInfoID As Integer = -1

            bolOverlapping = False
            objEvent = New lorveTix.viewMAXEvent.EventItem
            strDoNotShow = frmMain.strDoNotShow
            ' An empty marker turns the check off. Otherwise a row is hidden when Notes1 or Notes2
            ' starts with the marker: with marker "#", Notes2 "#private" is logged and never
            ' inserted. Or is not short-circuiting, so both columns are always read.
            If strDoNotShow <> "" AndAlso (Left(InterfaceData("Notes1").ToString, Len(strDoNotShow)) = strDoNotShow _
                Or Left(InterfaceData("Notes2").ToString, Len(strDoNotShow)) = strDoNotShow) Then
                ' Right(..., 10) logs only the last ten characters of the InterfaceID; shorter ids
                ' are logged whole.
                frmMain.LogMessage("InterfaceID: " & Right(InterfaceData("InterfaceID").ToString, 10) & " - should not visible")
            Else
                'Check Overlapping
                If frmMain.bolShowNextEvent = False Then
                    ' CheckOverlapping returns False when its own query fails, so a database error
                    ' here lets the row through to the insert.
                    bolOverlapping = CheckOverlapping(InterfaceData)
                    If bolOverlapping = False Then
                        'Update Prestart
                        frmMain.intPreStart = frmMain.intPreStart
                    ElseIf bolOverlapping = bolTransOverlapping Then
                        frmMain.LogMessage("InterfaceID: ..." & Right(InterfaceData("InterfaceID").ToString, 10) & " - Overlapping Events RoomID: " & InterfaceData("RoomID").ToString)
                        ' A clash ends the call before any insert and before the room is flagged.
                        Exit Sub
                    End If
                End If
                'Ende Check Overlapping

                intInfoID = AddInfoBoard(InterfaceData)
                ' AddInfoBoard has already logged the error. Leaving here keeps the room from
                ' being flagged for a row that was never written.
                If intInfoID = -1 Then
                    Exit Sub
                End If

                Try
                    'Update Room for Listener
                    Using conUpdate As New SqlConnection(strDBConnection)
                        ' Runs on a fresh connection after AddInfoBoard's connection has closed,
                        ' so Changed = 1 is set only once a new row id came back.
                        conUpdate.Open()
                        strSQL = "update "
                        strSQL = strSQL & "NVRoom set "
                        strSQL = strSQL & "Changed = 1 "
                        strSQL = strSQL & "where ID = @RoomID "

                        Using cmdUpdate As New SqlCommand(strSQL, conUpdate)
                            cmdUpdate.Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceData("RoomID")
                            cmdUpdate.ExecuteNonQuery()
                            ' The success entry goes through viewMAXLog and is written only after
                            ' the update has executed. Any failure jumps to the Catch and is
                            ' logged as an error instead.
                            talvaTix.viewMAXLog.WriteToLog(frmMain.viewMAXModule, strDBConnection, "InterfaceID: ..." & Right(InterfaceData("InterfaceID").ToString, 10) & " - Transfer to InfoBoard successful")
                        End Using
                    End Using
                Catch objException As Exception
                    Console.WriteLine(objException.ToString)
                    frmMain.LogMessage("ERROR > " & objException.ToString)
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Returns True when the same room, with MultiOccupancy 0 or null, already holds an
        ''' NVInfoBoard row from a different InterfaceID whose stored window intersects this event's
        ''' window. The stored windows already include the pre-start and post-end margins that
        ''' AddInfoBoard adds.
        ''' </summary>
        Private Shared Function CheckOverlapping(ByVal InterfaceData As IDataReader) As Boolean
            Dim blnOverlapping As Boolean = False
            Dim intInfoID As Integer
            Dim strDatetime_From As String = ""
            Dim strDatetime_To As String = ""
            intInfoID = -1
            Dim strSQL As String = ""

            Try
                'Check Overlapping
                Using conCheck As New SqlConnection(strDBConnection)

                    conCheck.Open()

                    ' The window starts intPreStart minus one minute before the event. With
                    ' intPreStart 15, intPostEnd 10 and an event from 10:00 to 11:00, the check
                    ' runs from 09:46:00 to 11:10:00. An earlier entry whose stored Datetime_To is
                    ' 09:45 is then not caught by the inclusive BETWEEN, so back-to-back bookings
                    ' do not count as overlapping.
                    strDatetime_From = Format(DateAdd(DateInterval.Minute, (0 - frmMain.intPreStart + 1), CDate(InterfaceData("DateTimeFrom"))), "yyyy-MM-dd HH:mm:ss")
                    ' This format gives the same text layout as CONVERT style 120. The string
                    ' comparisons in the query therefore order the values the same way as the
                    ' times themselves.
                    strDatetime_To = Format(DateAdd(DateInterval.Minute, (frmMain.intPostEnd), CDate(InterfaceData("DateTimeTo"))), "yyyy-MM-dd HH:mm:ss")

                    strSQL = "select "
                    strSQL = strSQL & "NVInfoBoard.ID InfoBoardID "
                    strSQL = strSQL & "from NVInfoBoard, NVRoom "
                    strSQL = strSQL & "where NVInfoBoard.NVRoomID = NVRoom.ID "
                    strSQL = strSQL & "and NVRoom.ID = @RoomID "
                    strSQL = strSQL & "and (MultiOccupancy = 0 "
                    strSQL = strSQL & "or MultiOccupancy is null) "
                    ' Three cases are tested against each existing row: the new start falls inside
                    ' it, the new end falls inside it, or the new window fully encloses it.
                    strSQL = strSQL & "and (("
                    strSQL = strSQL & "'" & strDatetime_From & "' "
                    strSQL = strSQL & "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                    strSQL = strSQL & "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
                    strSQL = strSQL & "or "
                    strSQL = strSQL & "'" & strDatetime_To & "' "
                    strSQL = strSQL & "between CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                    strSQL = strSQL & "and CONVERT(varchar, NVInfoBoard.Datetime_To, 120) "
                    strSQL = strSQL & "or "
                    strSQL = strSQL & "'" & strDatetime_From & "' < CONVERT(varchar, NVInfoBoard.Datetime_From, 120) "
                    strSQL = strSQL & "and '" & strDatetime_To & "' > CONVERT(varchar, NVInfoBoard.Datetime_To, 120))) "
                    ' Rows with the same InterfaceID are excluded, so re-sending a changed booking
                    ' does not clash with its own earlier entry.
                    strSQL = strSQL & "and NVInfoboard.InterfaceID <> @InterfaceID "

                    Using cmdCheck As New SqlCommand(strSQL, conCheck)
                        cmdCheck.Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceData("RoomID")
                        cmdCheck.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceData("InterfaceID").ToString

                        ' ExecuteScalar yields Nothing when no row matches; any matching row
                        ' counts as an overlap.
                        If cmdCheck.ExecuteScalar() IsNot Nothing Then
                            blnOverlapping = True
                        End If

                    End Using

                End Using

            Catch objException As Exception

                ' After an error the method still returns False, the starting value.
                Console.WriteLine(objException.ToString)
                frmMain.LogMessage("ERROR > " & objException.ToString)
            End Try

            Return blnOverlapping
        End Function

        ''' <summary>
        ''' Uses one connection for every step. It looks up the customer named by DisplayText for
        ''' images and public text, reads the room's template, and works out the public start time.
        ''' It then inserts the NVInfoBoard row and reads back the new id in the same batch. Any
        ''' exception makes it return -1.
        ''' </summary>
        Private Shared Function AddInfoBoard(ByVal InterfaceData As SqlDataReader) As Integer
            Dim datTime As Date
            Dim bytTempIcon As Byte() = Nothing
            Dim bytTempIconSmall As Byte() = Nothing
            Dim strPublicDisplay As String = ""
            Dim strSQL As String = ""
            Try
                'Check for existing Icon and insert InfoBoard data
                Using conCheck As New SqlConnection(strDBConnection)
                    conCheck.Open()

                    strSQL = "select "
                    strSQL = strSQL & "ID, Name, PublicDisplay, Image_Large, Image_Small "
                    strSQL = strSQL & "from NVCustomers "
                    strSQL = strSQL & "where Name = @Name "

                    Using cmdCheck As New SqlCommand(strSQL, conCheck)
                        ' Apostrophes become acute accents before the lookup, so "O'Neil" is
                        ' looked up as "O´Neil" and customer names must be stored in that form to
                        ' match.
                        cmdCheck.Parameters.Add(New SqlParameter("@Name", SqlDbType.VarChar)).Value = Replace(InterfaceData("DisplayText").ToString, "'", "´")

                        Using drCheck As SqlDataReader = cmdCheck.ExecuteReader()

                            ' Only the first matching customer row is read.
                            If drCheck.Read() Then

                                frmMain.LogMessage("InterfaceID: ..." & Right(InterfaceData("InterfaceID").ToString, 10) & " - Customer found: '" & drCheck("Name").ToString & "'")

                                If Not IsDBNull(drCheck("Image_large")) Then
                                    'Load icon from database.

                                    bytTempIcon = DirectCast(drCheck("Image_large"), Byte())
                                End If

                                If Not IsDBNull(drCheck("Image_small")) Then
                                    'Load icon from database.

                                    bytTempIconSmall = DirectCast(drCheck("Image_small"), Byte())
                                End If

                                ' If the customer is found but PublicDisplay is null,
                                ' strPublicDisplay stays empty; it does not fall back to
                                ' DisplayText.
                                If Not IsDBNull(drCheck("PublicDisplay")) Then
                                    strPublicDisplay = drCheck("PublicDisplay").ToString
                                End If

                            Else
                                ' With no customer match, the raw DisplayText is shown,
                                ' apostrophes unchanged, and no icons are attached.
                                strPublicDisplay = InterfaceData("DisplayText").ToString
                            End If

                            drCheck.Close()

                        End Using

                    End Using

                    ' This reuses conCheck, which is possible because the customer reader above
                    ' was closed first.
                    strSQL = "select "
                    strSQL = strSQL & "NVTemplateID "
                    strSQL = strSQL & "from NVRoom "
                    strSQL = strSQL & "where ID = @RoomID"

                    Using cmdNVTemplate As New SqlCommand(strSQL, conCheck)
                        cmdNVTemplate.Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceData("RoomID")

                        Using drNVTemplate As SqlDataReader = cmdNVTemplate.ExecuteReader()

                            ' With no matching room row, neither branch runs, so intTemplateID
                            ' keeps its previous value.
                            If drNVTemplate.Read() Then
                                If Not IsDBNull(drNVTemplate("NVTemplateID")) Then
                                    intTemplateID = drNVTemplate("NVTemplateID")
                                Else
                                    intTemplateID = -1
                                End If
                            End If
                            drNVTemplate.Close()

                        End Using

                    End Using

                    'New Public Text on Room
                    If Not IsDBNull(InterfaceData("PublishingType")) Then
                        ' PublishingType 2 blanks the first line of both the big display and the
                        ' room display; a null type leaves the text as it is.
                        If CInt(InterfaceData("PublishingType")) = 2 Then
                            strPublicDisplay = ""
                        End If
                    End If

                    ' With next-day events on, the public start is a fixed time of day rather than
                    ' an offset from the event. If datNextDayEventsStartTime is 18:00, an event
                    ' dated after today is shown from 18:00 today. An event dated today or earlier
                    ' is shown from 18:00 yesterday, so it is already visible.
                    If frmMain.bolNextDayEventsEnabled Then
                        If CType(DateValue(InterfaceData("DateTimeFrom").ToString), Date) > CType(DateValue(Now.ToString), Date) Then
                            ' The date and short time are joined as text and converted back to
                            ' Date implicitly, so parsing follows the current culture settings.
                            datPublicDateTimeFrom = CStr(DateValue(Now.ToString)) & " " & frmMain.datNextDayEventsStartTime.ToShortTimeString
                        Else
                            datPublicDateTimeFrom = CStr(DateValue(Now.AddDays(-1).ToString)) & " " & frmMain.datNextDayEventsStartTime.ToShortTimeString
                        End If
                    Else
                        ' Otherwise the public start is offset from the event: an event at 14:00
                        ' with intPublicPreStart 30 becomes public at 13:30.
                        datPublicDateTimeFrom = CDate(InterfaceData("DateTimeFrom")).AddMinutes(-frmMain.intPublicPreStart)
                    End If

                    datTime.ToShortTimeString()

                    strSQL = "INSERT "
                    strSQL = strSQL & "NVInfoBoard ("
                    strSQL = strSQL & "CCMID, InterfaceID, "
                    strSQL = strSQL & "PublicDatetime_From, PublicDatetime_To, "
                    strSQL = strSQL & "Datetime_From, Datetime_To, EventDTtime_From, EventDTtime_To, "
                    strSQL = strSQL & "NVRoomID, Status, Description, Icon, PDIcon, NVTemplateID, "
                    strSQL = strSQL & "BigDisplayText, BigDisplayText2, BigDisplayText3, "
                    strSQL = strSQL & "RoomDisplayText, RoomDisplayText2, RoomDisplayText3 ) "
                    strSQL = strSQL & "VALUES ("
                    strSQL = strSQL & "@CCMID, @InterfaceID, "
                    strSQL = strSQL & "@PublicDatetime_From, @PublicDatetime_To, "
                    strSQL = strSQL & "@Datetime_From, @Datetime_To, @EventDTtime_From, @EventDTtime_To, "
                    strSQL = strSQL & "@NVRoomID, @Status, @Description, @Icon, @PDIcon, @NVTemplateID, "
                    strSQL = strSQL & "@BigDisplayText, @BigDisplayText2, @BigDisplayText3, "
                    strSQL = strSQL & "@RoomDisplayText, @RoomDisplayText2, @RoomDisplayText3 ) "
                    ' The SELECT runs in the same batch as the INSERT, so ExecuteScalar returns
                    ' the new row's id from its first column.
                    strSQL = strSQL & "SELECT id FROM NVInfoBoard WHERE id = @@IDENTITY"

                    Using cmdInsert As New SqlCommand(strSQL, conCheck)
                        With cmdInsert
                            ' A null CCMID is stored as -1.
                            If Not IsDBNull(InterfaceData("CCMID")) Then
                                .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = InterfaceData("CCMID")
                            Else
                                .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = -1
                            End If
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceData("InterfaceID")
                            ' Four windows are stored. The public one runs from
                            ' datPublicDateTimeFrom to the end plus intPublicPostEnd. The display
                            ' one runs from the start minus intPreStart to the end plus
                            ' intPostEnd; CheckOverlapping compares against this one. The raw
                            ' event times are stored as well.
                            .Parameters.Add(New SqlParameter("@PublicDatetime_From", SqlDbType.DateTime, 8)).Value = datPublicDateTimeFrom
                            .Parameters.Add(New SqlParameter("@PublicDatetime_To", SqlDbType.DateTime, 8)).Value = CDate(InterfaceData("DateTimeTo")).AddMinutes(frmMain.intPublicPostEnd)
                            ' Example: an event from 10:00 to 11:00 with intPreStart 15 and
                            ' intPostEnd 10 is stored with Datetime_From 09:45 and Datetime_To
                            ' 11:10.
                            .Parameters.Add(New SqlParameter("@Datetime_From", SqlDbType.DateTime, 8)).Value = CDate(InterfaceData("DateTimeFrom")).AddMinutes(-frmMain.intPreStart)
                            .Parameters.Add(New SqlParameter("@Datetime_To", SqlDbType.DateTime, 8)).Value = CDate(InterfaceData("DateTimeTo")).AddMinutes(frmMain.intPostEnd)
                            .Parameters.Add(New SqlParameter("@EventDTtime_From", SqlDbType.DateTime, 8)).Value = InterfaceData("DateTimeFrom")
                            .Parameters.Add(New SqlParameter("@EventDTtime_To", SqlDbType.DateTime, 8)).Value = InterfaceData("DateTimeTo")
                            .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = InterfaceData("RoomID")
                            ' Every row written here starts with status "N".
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"

                            ' The CCMID is used unless its text is "0". A null CCMID converts to
                            ' an empty string, which is not "0", so it takes this branch and the
                            ' description ends right after the colon.
                            If InterfaceData("CCMID").ToString <> "0" Then
                                .Parameters.Add(New SqlParameter("@Description", SqlDbType.VarChar, 255)).Value = "Interface Entry: " & InterfaceData("CCMID").ToString
                            Else
                                .Parameters.Add(New SqlParameter("@Description", SqlDbType.VarChar, 255)).Value = "Interface Entry: " & InterfaceData("InterfaceID").ToString
                            End If

                            ' The big display and the room display get the same three lines: the
                            ' public text, then Notes2, then Notes3. Notes1 is only used for the
                            ' hide check.
                            .Parameters.Add(New SqlParameter("@BigDisplayText", SqlDbType.VarChar, 255)).Value = strPublicDisplay
                            .Parameters.Add(New SqlParameter("@BigDisplayText2", SqlDbType.VarChar, 255)).Value = InterfaceData("Notes2")
                            .Parameters.Add(New SqlParameter("@BigDisplayText3", SqlDbType.VarChar, 255)).Value = InterfaceData("Notes3")

                            .Parameters.Add(New SqlParameter("@RoomDisplayText", SqlDbType.VarChar, 255)).Value = strPublicDisplay
                            .Parameters.Add(New SqlParameter("@RoomDisplayText2", SqlDbType.VarChar, 255)).Value = InterfaceData("Notes2")
                            .Parameters.Add(New SqlParameter("@RoomDisplayText3", SqlDbType.VarChar, 255)).Value = InterfaceData("Notes3")

                            ' A missing customer or a null image column leaves the array as
                            ' Nothing, which is stored as NULL.
                            If Not bytTempIcon Is Nothing Then
                                .Parameters.Add(New SqlParameter("@Icon", SqlDbType.Image)).Value = bytTempIcon
                            Else
                                .Parameters.Add(New SqlParameter("@Icon", SqlDbType.Image)).Value = DBNull.Value
                            End If

                            If Not bytTempIconSmall Is Nothing Then
                                .Parameters.Add(New SqlParameter("@PDIcon", SqlDbType.Image)).Value = bytTempIconSmall
                            Else
                                .Parameters.Add(New SqlParameter("@PDIcon", SqlDbType.Image)).Value = DBNull.Value
                            End If

                            ' May be -1 when the room has no template.
                            .Parameters.Add(New SqlParameter("@NVTemplateID", SqlDbType.Int)).Value = intTemplateID

                        End With

                        ' intInfoID here is the shared field, not a local. If the insert
                        ' throws, -1 is returned.
                        intInfoID = cmdInsert.ExecuteScalar()
                    End Using

                End Using

            Catch objException As Exception

                ' Any failure in the lookups or the insert lands here, so the caller only ever
                ' sees -1.
                intInfoID = -1
                Console.WriteLine(objException.ToString)
                frmMain.LogMessage("ERROR > " & objException.ToString)
            End Try

            Return intInfoID

        End Function

        ''' <summary>
        ''' Deletes every NVInfoBoard row carrying this InterfaceID, each together with its
        ''' NVFTPUpload and NVImages rows. It then flags the given room as changed. RoomID comes
        ''' from the caller and is not checked against the deleted rows.
        ''' </summary>
        Public Shared Sub DeleteInfoBoard(ByVal InterfaceID As String, ByVal RoomID As Integer)
            Dim intInfoID As Integer
            Dim strSQL As String = ""
            intInfoID = -1
            Try

                Using conCheck As New SqlConnection(strDBConnection)
                    conCheck.Open()

                    strSQL = "select ID "
                    strSQL = strSQL & "from NVInfoBoard "
                    strSQL = strSQL & "where InterfaceID = @InterfaceID "

                    Using cmdCheck As New SqlCommand(strSQL, conCheck)
                        ' A Nothing InterfaceID is sent as an empty string, which matches only
                        ' rows stored with an empty id.
                        cmdCheck.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = If(InterfaceID, "")

                        Using drCheck As SqlDataReader = cmdCheck.ExecuteReader()

                            While drCheck.Read()
                                ' Lets the Windows Forms message loop run between rows so the
                                ' window stays responsive during a long delete.
                                Application.DoEvents()
                                intInfoID = drCheck("id")

                                ' Each row has its own Try, so a failed delete is logged and the
                                ' loop goes on with the next id.
                                Try
                                    ' A second connection is needed because conCheck is still busy
                                    ' with the open reader drCheck.
                                    Using conDelete As New SqlConnection(strDBConnection)
                                        conDelete.Open()
                                        ' The dependent rows are removed before the board row, so
                                        ' no NVFTPUpload or NVImages row is left pointing at a
                                        ' deleted id.
                                        strSQL = "DELETE FROM NVFTPUpload WHERE NVInfoBoardID = " & intInfoID

                                        Using cmdDelete As New SqlCommand(strSQL, conDelete)
                                            cmdDelete.ExecuteNonQuery()
                                        End Using

                                        strSQL = "DELETE FROM NVImages WHERE NVInfoBoardID = " & intInfoID

                                        Using cmdDelete As New SqlCommand(strSQL, conDelete)
                                            cmdDelete.ExecuteNonQuery()
                                        End Using


                                        strSQL = "DELETE FROM NVInfoBoard WHERE ID = " & intInfoID

                                        Using cmdDelete As New SqlCommand(strSQL, conDelete)
                                            cmdDelete.ExecuteNonQuery()
                                        End Using

                                    End Using
                                Catch objException As Exception

                                    Console.WriteLine(objException.ToString)
                                    frmMain.LogMessage("ERROR > " & objException.ToString)
                                End Try
                            End While
                            drCheck.Close()

                        End Using

                    End Using

                    'Update Room for Listener
                    strSQL = "update NVRoom "
                    ' The room is flagged even when no rows matched. This runs after the reader is
                    ' closed, so conCheck is free again.
                    strSQL = strSQL & "set Changed = 1 "
                    strSQL = strSQL & "where ID = " & RoomID.ToString & " "

                    Using cmdUpdate As New SqlCommand(strSQL, conCheck)
                        cmdUpdate.ExecuteNonQuery()

                    End Using

                End Using
            Catch objException As Exception

                Console.WriteLine(objException.ToString)
                frmMain.LogMessage("ERROR > " & objException.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Reads the first NVConfig row into the four flags. AutoUpdateBigDisp, BigDispAllRoom and
        ''' BigDisplayUpdated map 0 or null to True and any other number to False. Comment maps 1 to
        ''' DemoComment False and anything else to True. If there is no row or the query fails, the
        ''' flags keep their values.
        ''' </summary>
        Private Function CheckAutoUpdateBigDisp() As Boolean
            Dim strSQL As String = ""
            Try
                Using conCheck As New SqlConnection(strDBConnection)
                    conCheck.Open()

                    strSQL = "select "
                    strSQL = strSQL & "AutoUpdateBigDisp,BigDisplayUpdated,BigDispAllRoom,Comment "
                    strSQL = strSQL & "from NVConfig "

                    Using cmdCheck As New SqlCommand(strSQL, conCheck)

                        Using drCheck As SqlDataReader = cmdCheck.ExecuteReader()

                            If drCheck.Read() Then

                                If Not IsDBNull(drCheck("AutoUpdateBigDisp")) Then
                                    ' CInt throws on a value that is not numeric; the Catch then
                                    ' logs it and leaves the flags not yet set unchanged.
                                    If CInt(drCheck("AutoUpdateBigDisp")) = 0 Then
                                        AutoUpdateBDisp = True
                                    Else
                                        AutoUpdateBDisp = False
                                    End If
                                Else
                                    AutoUpdateBDisp = True
                                End If

                                If Not IsDBNull(drCheck("BigDispAllRoom")) Then
                                    If CInt(drCheck("BigDispAllRoom")) = 0 Then
                                        bolIncludeAllRoom = True
                                    Else
                                        bolIncludeAllRoom = False
                                    End If
                                Else
                                    bolIncludeAllRoom = True
                                End If

                                If Not IsDBNull(drCheck("BigDisplayUpdated")) Then
                                    If CInt(drCheck("BigDisplayUpdated")) = 0 Then
                                        BigDispUpdated = True
                                    Else
                                        BigDispUpdated = False
                                    End If
                                Else
                                    BigDispUpdated = True
                                End If

                                If Not IsDBNull(drCheck("Comment")) Then
                                    ' Unlike the three flags above, this one is False only for
                                    ' exactly 1, so 0, 2 and null all give True.
                                    If CInt(drCheck("Comment")) = 1 Then
                                        DemoComment = False
                                    Else
                                        DemoComment = True
                                    End If
                                Else
                                    DemoComment = True
                                End If


                            End If

                        End Using

                    End Using

                End Using

            Catch objException As Exception

                Console.WriteLine(objException.ToString)
                frmMain.LogMessage("ERROR > " & objException.ToString)
            End Try

        End Function

    End Class
End Namespace


Namespace viewMAXInterface
    ''' <summary>
    ''' Plain serializable record with one backing field per property. The setters store values as
    ''' given, without validation, so strings may be Nothing and dates default to their zero value.
    ''' </summary>
    <Serializable()> _
    Public Class viewMAXInterfaceItems
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Integer and Date fields start at 0 and the minimum date; string fields and mIcon start
        ''' as Nothing.
        ''' </summary>
        Private mID As Integer
        Private mCCMID As Integer
        Private mInterfaceID As String
        Private mRoomID As Integer
        Private mMD5Hash As String
        Private mRoomName As String
        Private mPublishingType As Integer
        Private mDateCreated As Date
        Private mDateTimeFrom As Date
        Private mDateTimeTo As Date
        Private mCustomerName As String
        Private mDisplayText As String
        Private mNotes1 As String
        Private mNotes2 As String
        Private mNotes3 As String
        Private mRemark As String
        Private mStatus As String
        Private mTimeStamp As String
        ''' <summary>
        ''' Held as an image object, whereas AddInfoBoard works with raw byte arrays from the
        ''' database.
        ''' </summary>
        Private mIcon As Drawing.Image

        Public Property ID() As Integer
            Get
                Return Me.mID
            End Get
            Set(ByVal Value As Integer)
                Me.mID = Value
            End Set
        End Property

        Public Property CCMID() As Integer
            Get
                Return Me.mCCMID
            End Get
            Set(ByVal Value As Integer)
                Me.mCCMID = Value
            End Set
        End Property

        Public Property InterfaceID() As String
            Get
                Return Me.mInterfaceID
            End Get
            Set(ByVal Value As String)
                Me.mInterfaceID = Value
            End Set
        End Property

        Public Property RoomID() As Integer
            Get
                Return Me.mRoomID
            End Get
            Set(ByVal Value As Integer)
                Me.mRoomID = Value
            End Set
        End Property

        Public Property MD5Hash() As String
            Get
                Return Me.mMD5Hash
            End Get
            Set(ByVal Value As String)
                Me.mMD5Hash = Value
            End Set
        End Property

        Public Property RoomName() As String
            Get
                Return Me.mRoomName
            End Get
            Set(ByVal Value As String)
                Me.mRoomName = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. For the reader column of the same name, AddInfoBoard treats the value 2
        ''' as "blank the public text".
        ''' </summary>
        Public Property PublishingType() As Integer
            Get
                Return Me.mPublishingType
            End Get
            Set(ByVal Value As Integer)
                Me.mPublishingType = Value
            End Set
        End Property

        Public Property DateCreated() As Date
            Get
                Return Me.mDateCreated
            End Get
            Set(ByVal Value As Date)
                Me.mDateCreated = Value
            End Set
        End Property

        Public Property DateTimeFrom() As Date
            Get
                Return Me.mDateTimeFrom
            End Get
            Set(ByVal Value As Date)
                Me.mDateTimeFrom = Value
            End Set
        End Property

        Public Property DateTimeTo() As Date
            Get
                Return Me.mDateTimeTo
            End Get
            Set(ByVal Value As Date)
                Me.mDateTimeTo = Value
            End Set
        End Property

        Public Property CustomerName() As String
            Get
                Return Me.mCustomerName
            End Get
            Set(ByVal Value As String)
                Me.mCustomerName = Value
            End Set
        End Property

        Public Property DisplayText() As String
            Get
                Return Me.mDisplayText
            End Get
            Set(ByVal Value As String)
                Me.mDisplayText = Value
            End Set
        End Property

        Public Property Icon() As Drawing.Image
            Get
                Return Me.mIcon
            End Get
            Set(ByVal Value As Drawing.Image)
                Me.mIcon = Value
            End Set
        End Property

        Public Property Notes1() As String
            Get
                Return Me.mNotes1
            End Get
            Set(ByVal Value As String)
                Me.mNotes1 = Value
            End Set
        End Property

        Public Property Notes2() As String
            Get
                Return Me.mNotes2
            End Get
            Set(ByVal Value As String)
                Me.mNotes2 = Value
            End Set
        End Property

        Public Property Notes3() As String
            Get
                Return Me.mNotes3
            End Get
            Set(ByVal Value As String)
                Me.mNotes3 = Value
            End Set
        End Property

        Public Property Remark() As String
            Get
                Return Me.mRemark
            End Get
            Set(ByVal Value As String)
                Me.mRemark = Value
            End Set
        End Property

        Public Property Status() As String
            Get
                Return Me.mStatus
            End Get
            Set(ByVal Value As String)
                Me.mStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string, so no date parsing or culture conversion happens on set or get.
        ''' </summary>
        Public Property TimeStamp() As String
            Get
                Return Me.mTimeStamp
            End Get
            Set(ByVal Value As String)
                Me.mTimeStamp = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Typed list of viewMAXInterfaceItems built on CollectionBase; each method passes through to
    ''' the inner List.
    ''' </summary>
    <Serializable()> _
    Public Class viewMAXInterfaceCollection
        Inherits CollectionBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Adds the same item references as the source, so both collections share their items
        ''' rather than copies.
        ''' </summary>
        Public Sub New(ByVal value As viewMAXInterfaceCollection)
            Me.AddRange(value)
        End Sub

        Default Public Property Item(ByVal index As Integer) As viewMAXInterfaceItems
            Get
                ' The cast throws if something other than a viewMAXInterfaceItems was placed in
                ' the inner list.
                Return CType(Me.List(index), viewMAXInterfaceItems)
            End Get
            Set(ByVal Value As viewMAXInterfaceItems)
                Me.List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' A Nothing argument throws at value.Count. Items are appended in source order after any
        ''' existing ones.
        ''' </summary>
        Public Sub AddRange(ByVal value As viewMAXInterfaceCollection)
            Dim i As Integer = 0
            Do While i < value.Count
                Me.Add(value(i))
                i += 1
            Loop
        End Sub

        ''' <summary>
        ''' Returns the index at which the item was placed, which is the old count.
        ''' </summary>
        Public Function Add(ByVal value As viewMAXInterfaceItems) As Integer
            Return MyBase.List.Add(value)
        End Function

        ''' <summary>
        ''' viewMAXInterfaceItems does not override Equals, so this matches by reference: a
        ''' different object with equal fields is not found.
        ''' </summary>
        Public Function Contains(ByVal value As viewMAXInterfaceItems) As Boolean
            Return MyBase.List.Contains(value)
        End Function

        Public Function ItemCount() As Integer
            Return MyBase.Count
        End Function

        ''' <summary>
        ''' Same reference matching as Contains; returns -1 when the item is absent.
        ''' </summary>
        Public Function IndexOf(ByVal value As viewMAXInterfaceItems) As Integer
            Return MyBase.List.IndexOf(value)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As viewMAXInterfaceItems)
            MyBase.List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' Removes only the first occurrence by reference; an absent item leaves the list as it is.
        ''' </summary>
        Public Sub Remove(ByVal value As viewMAXInterfaceItems)
            MyBase.List.Remove(value)
        End Sub

        ''' <summary>
        ''' Always removes the last item, so nothing has to shift. The For bound is fixed at the
        ''' start, so 3 items give three RemoveAt calls, at indices 2, 1 and 0.
        ''' </summary>
        Public Sub RemoveAll()
            If MyBase.Count > 0 Then
                For i As Integer = 0 To Me.ItemCount - 1
                    MyBase.List.RemoveAt(MyBase.Count - 1)
                Next
            End If
        End Sub

    End Class
End Namespace
