' Moves items through the NVInterface staging table and on to the info board, using a Status
' column as a three-step state. Validate and then Insert or Update write an item as a row with
' Status '1'. Transfer hands every Status '1' row to viewMAXInfoboard.viewMAXUpdate and sets it to
' '0'. DeleteOld then removes the info-board entries and staging rows whose IDs are not in the
' current collection, using 'D' as a temporary mark. Errors are logged through frmMain.LogMessage
' and not passed to callers, so the log is the only sign of a failed step.
Imports System.Data.SqlClient

Namespace MicrosoftExcel

    Public Class Excel2viewMAX

        ''' <summary>
        ''' Copied once, when the class is first used; a later change to frmMain.strDBConnection is
        ''' not seen by these methods, because the string was read at type initialisation.
        ''' </summary>
        Private Shared strDBConnection As String = frmMain.strDBConnection

#Region " Validate "

        ''' <summary>
        ''' Returns True only when DateTimeTo is later than the current local time and InterfaceID
        ''' is not blank. For example, an item whose DateTimeTo was an hour ago is rejected and
        ''' logged. The VB Trim function returns an empty string for Nothing, so a missing ID fails
        ''' the check here rather than throwing.
        ''' </summary>
        Public Shared Function Validate(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems) As Boolean

            Try

                'check the values as needed
                If InterfaceItem.DateTimeTo > Now() And Trim(InterfaceItem.InterfaceID) <> "" Then
                    Return True
                Else
                    frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Validation failed, check Date and EventID")
                    Return False
                End If

            Catch ex As Exception

                ' Any exception while reading the item is logged and counted as a failed
                ' validation, so callers only ever get True or False.
                frmMain.LogMessage("ERROR > " & ex.ToString)
                Return False

            End Try

        End Function

#End Region

#Region " Insert "


        ''' <summary>
        ''' Adds one staging row for the item with Status '1', so the next Transfer will publish it.
        ''' Nothing here checks for an existing row with the same InterfaceID; the caller has to
        ''' choose between Insert and Update.
        ''' </summary>
        Public Shared Sub Insert(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)

            Dim strSQL As String = ""

            Try

                ' Each call opens its own connection and closes it through Using, so no connection
                ' is held between calls.
                Using SqlConnection As New SqlClient.SqlConnection(strDBConnection)

                    SqlConnection.Open()

                    strSQL = "INSERT "
                    strSQL += "NVInterface ( "
                    strSQL += "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                    strSQL += "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash, TimeStamp ) "
                    strSQL += "VALUES ( "
                    strSQL += "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                    strSQL += "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash, @TimeStamp )"

                    Using SqlCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        With SqlCommand

                            ' The ID is trimmed before it is stored; Transfer and DeleteOld later
                            ' find rows by this stored value.
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 30)).Value = Trim(InterfaceItem.InterfaceID)
                            ' CCMID is always written as 0 by this method.
                            .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = 0
                            .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                            .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                            .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                            .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                            .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                            .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                            .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = InterfaceItem.DisplayText
                            ' PrepareStr turns blank or missing notes into NULL rather than an
                            ' empty string.
                            .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes1)
                            .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes2)
                            .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes3)
                            ' Status '1' is the value Transfer selects on, so a newly inserted row
                            ' is pending publication.
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                            .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.Int)).Value = InterfaceItem.TimeStamp

                        End With

                        SqlCommand.ExecuteNonQuery()

                    End Using

                End Using

                frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID.ToString & " ... Insert OK")

            Catch x As Exception

                ' The failure goes to the console and the log and is not rethrown, so the caller
                ' cannot tell it apart from a successful insert.
                Console.WriteLine(x.ToString)
                frmMain.LogMessage("Insert failed for EventID: " & InterfaceItem.InterfaceID.ToString & ", Error Message-> " & x.Message)

            End Try

        End Sub

#End Region

#Region " Update "

        ''' <summary>
        ''' Rewrites every data column of the row with this InterfaceID and sets Status back to '1',
        ''' so a row that was already published is published again by the next Transfer.
        ''' </summary>
        Public Shared Sub Update(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)

            Dim strSQL As String = ""


            Try

                Using SqlConnection As New SqlClient.SqlConnection(strDBConnection)

                    SqlConnection.Open()

                    strSQL = "UPDATE "
                    strSQL += "NVInterface SET "
                    strSQL += "DateCreated = @DateCreated, "
                    strSQL += "DateTimeFrom = @DateTimeFrom, "
                    strSQL += "DateTimeTo = @DateTimeTo, "
                    strSQL += "RoomID = @RoomID, "
                    strSQL += "RoomName = @RoomName, "
                    strSQL += "CustomerName = @CustomerName, "
                    strSQL += "DisplayText = @DisplayText, "
                    strSQL += "Notes1 = @Notes1, "
                    strSQL += "Notes2 = @Notes2, "
                    strSQL += "Notes3 = @Notes3, "
                    strSQL += "Status = @Status, "
                    strSQL += "MD5Hash = @MD5Hash, "
                    strSQL += "TimeStamp = @TimeStamp "
                    strSQL += "WHERE InterfaceID = @InterfaceID "

                    Using SqlCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        With SqlCommand

                            .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                            .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                            .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                            .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                            .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                            .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                            .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = InterfaceItem.DisplayText
                            .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes1)
                            .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes2)
                            .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = PrepareStr(InterfaceItem.Notes3)
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                            .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.Int)).Value = InterfaceItem.TimeStamp
                            ' A Nothing ID is sent as an empty string rather than NULL, so the
                            ' WHERE clause compares against '' instead of matching nothing through
                            ' a NULL comparison.
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = If(InterfaceItem.InterfaceID, "")

                        End With

                        ' The affected row count is not read, so an ID with no matching row still
                        ' ends in the Update OK log message.
                        SqlCommand.ExecuteNonQuery()

                    End Using

                End Using

                frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Update OK")

            Catch x As Exception

                Console.WriteLine(x.ToString)
                frmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", Error Message-> " & x.Message)

            End Try

        End Sub

#End Region

#Region " Transfer "

        ''' <summary>
        ''' Publishes every Status '1' staging row: for each one it replaces or creates the
        ''' info-board entry and then sets the row to '0'. After the loop it always calls DeleteOld
        ''' with the collection, and sets frmMain.bolChanged when rows were published or old rows
        ''' removed. A failure on one row is logged and the loop moves on to the next.
        ''' </summary>
        Public Shared Sub Transfer(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)

            Dim bolAdd As Boolean = False

            Dim strSQL As String = ""

            Try

                ' This connection holds the reader of pending rows open for the whole loop, so the
                ' per-row work below cannot run commands on it.
                Using SQLConnection As New SqlClient.SqlConnection(strDBConnection)

                    SQLConnection.Open()

                    strSQL = "select "
                    strSQL += "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
                    strSQL += "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
                    strSQL += "from NVInterface "
                    strSQL += "where Status = '1' "

                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        Using SQLDataReader As SqlClient.SqlDataReader = SQLCommand.ExecuteReader

                            While SQLDataReader.Read

                                ' Set as soon as any pending row is read, even if publishing that
                                ' row later fails.
                                bolAdd = True

                                ' DoEvents lets the form process its messages between rows so the
                                ' window stays responsive during a long transfer.
                                Application.DoEvents()

                                ' A second connection is needed because the outer connection is
                                ' busy with its open reader. Without multiple active result sets,
                                ' ADO.NET allows only one open reader per connection.
                                Dim cnRoom As New SqlConnection
                                Dim cmRoom As SqlCommand = Nothing
                                Dim drRoom As SqlDataReader = Nothing

                                Try

                                    'figure out if it is an Insert or Update 
                                    'check against NVInfoBoard table
                                    cnRoom.ConnectionString = strDBConnection
                                    cnRoom.Open()

                                    strSQL = "select InterfaceID "
                                    strSQL += "from NVInfoBoard "
                                    strSQL += "where InterfaceID = @InterfaceID "

                                    cmRoom = New SqlCommand(strSQL, cnRoom)
                                    cmRoom.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = SQLDataReader("InterfaceID").ToString
                                    drRoom = cmRoom.ExecuteReader

                                    ' An existing info-board entry is deleted first so that
                                    ' InsertInfoBoard writes a fresh copy. In both branches the
                                    ' outer reader itself is passed, so InsertInfoBoard reads the
                                    ' columns of the row the loop is currently on.
                                    If drRoom.Read Then
                                        viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(SQLDataReader("InterfaceID").ToString, CInt(SQLDataReader("RoomID")))
                                        viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(SQLDataReader, strIFCDoNotShow)
                                    Else
                                        viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(SQLDataReader, strIFCDoNotShow)
                                    End If

                                    ' The lookup reader has to be closed before cnRoom can run the
                                    ' status update below.
                                    drRoom.Close()
                                    cmRoom.Dispose()

                                    ' Setting the row to '0' stops it being published again and
                                    ' makes it a candidate for DeleteOld. If anything above
                                    ' throws, this step is skipped and the row stays '1', so the
                                    ' next Transfer tries it again.
                                    strSQL = "UPDATE "
                                    strSQL += "NVInterface SET "
                                    strSQL += "Status = '0' "
                                    strSQL += "where InterfaceID = @InterfaceID "
                                    cmRoom = New SqlCommand(strSQL, cnRoom)
                                    cmRoom.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = SQLDataReader("InterfaceID").ToString
                                    cmRoom.ExecuteNonQuery()
                                    cmRoom.Dispose()

                                Catch ex As Exception

                                    ' Catching per row keeps one bad row from ending the whole
                                    ' transfer; the outer reader carries on with the next row.
                                    Console.WriteLine(ex.ToString)
                                    frmMain.LogMessage("ERROR > " & ex.ToString)

                                Finally

                                    ' Runs for every row, whether it succeeded or failed, so each
                                    ' row's reader, command and connection are released before the
                                    ' next row opens new ones.
                                    If Not drRoom Is Nothing AndAlso Not drRoom.IsClosed Then
                                        drRoom.Close()
                                    End If

                                    If Not cmRoom Is Nothing Then
                                        cmRoom.Dispose()
                                    End If

                                    If Not SQLConnection Is Nothing Then
                                        If cnRoom.State <> ConnectionState.Closed Then
                                            cnRoom.Close()

                                        End If
                                        cnRoom.Dispose()
                                    End If

                                End Try

                            End While

                            SQLDataReader.Close()

                        End Using

                    End Using

                End Using

                ' VB's Or evaluates both sides, so DeleteOld runs on every Transfer, even when
                ' rows were published. Changing it to OrElse would skip the clean-up whenever
                ' bolAdd is True.
                If bolAdd = True Or DeleteOld(InterfaceItem) Then

                    frmMain.bolChanged = True

                End If

            Catch ex As Exception

                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)

            End Try

        End Sub
#End Region

#Region " DeleteOld "

        ''' <summary>
        ''' Removes staging rows, and their info-board entries, whose InterfaceID is not in the
        ''' given collection, and returns True if at least one was removed. It works in three passes
        ''' on one connection: mark, unmark, then delete what is still marked. Only published rows
        ''' ('0') are considered; pending rows ('1') are never touched.
        ''' </summary>
        Public Shared Function DeleteOld(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceCollection) As Boolean

            Dim x As Integer = 0
            Dim intRowTotal As Integer = 0

            Dim strSQL As String = ""

            Try

                Using SqlConnection As New SqlClient.SqlConnection(strDBConnection)

                    SqlConnection.Open()

                    ' Pass one marks every published row 'D' as a deletion candidate.
                    strSQL = "UPDATE NVInterface "
                    strSQL += "set Status = 'D' "
                    strSQL += "where Status = '0' "

                    Using SqlCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        SqlCommand.ExecuteNonQuery()

                    End Using

                    ' Pass two sets rows back to '0' for each ID in the collection. For example,
                    ' with A and C published and a collection holding A and B, A returns to '0', B
                    ' matches nothing and C stays 'D'.
                    For x = 0 To InterfaceItem.Count - 1

                        Application.DoEvents()

                        strSQL = "UPDATE NVInterface "
                        strSQL += "set Status = '0' "
                        strSQL += "where InterfaceID = @InterfaceID and Status = 'D' "

                        Using SqlCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                            ' A Nothing ID in the collection is sent as an empty string, so it
                            ' clears no mark.
                            SqlCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = If(InterfaceItem.Item(x).InterfaceID, "")
                            SqlCommand.ExecuteNonQuery()

                        End Using

                    Next

                    ' Pass three reads what is still 'D', which in the example above is only C.
                    strSQL = "select InterfaceID, RoomID  "
                    strSQL += "from NVInterface "
                    strSQL += "where status = 'D' "

                    Using SQLDataCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        Using SQLDataReader As SqlClient.SqlDataReader = SQLDataCommand.ExecuteReader

                            intRowTotal = 0

                            Do While SQLDataReader.Read

                                Application.DoEvents()

                                ' The info-board entry is removed before the staging row. Delete
                                ' opens its own connection because this one is busy with the open
                                ' reader.
                                viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(SQLDataReader("InterfaceID").ToString, CInt(SQLDataReader("RoomID")))

                                Delete(SQLDataReader.Item("InterfaceID").ToString)

                                intRowTotal += 1

                            Loop

                            SQLDataReader.Close()

                        End Using

                    End Using

                End Using

            Catch ex As Exception

                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)

            End Try

            ' The count survives the catch above, so this also returns True when an error stopped
            ' the loop after some rows were already removed.
            If intRowTotal > 0 Then

                frmMain.LogMessage("Total old Rows deleted = " & CStr(intRowTotal))
                Return True

            End If

            Return False

        End Function

#End Region

#Region " Delete "

        ''' <summary>
        ''' Deletes every NVInterface row with the given ID, whatever its Status, on a connection of
        ''' its own.
        ''' </summary>
        Private Shared Sub Delete(ByVal InterfaceID As String)

            Dim strSQL As String = ""

            Try

                Using SqlConnection As New SqlClient.SqlConnection(strDBConnection)

                    SqlConnection.Open()

                    strSQL = "delete "
                    strSQL += "from NVInterface "
                    strSQL += "where InterfaceID = @InterfaceID "

                    Using SqlCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        ' A Nothing ID is sent as an empty string, so it deletes only rows whose
                        ' ID is ''.
                        SqlCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = If(InterfaceID, "")
                        SqlCommand.ExecuteNonQuery()

                    End Using

                End Using

            Catch ex As Exception

                Console.WriteLine(ex.ToString)
                ' Unlike the other methods, an error here is logged and passed on to DeleteOld, so
                ' the row is not counted as deleted.
                frmMain.LogMessage("ERROR > " & ex.ToString)
                Throw

            End Try

        End Sub

#End Region

#Region " GetRoomID "

        ''' <summary>
        ''' Looks up the NVRoom ID for an interface ID and gives three kinds of result. It returns
        ''' the ID column of the first matching row, or 0 with a log message when there is no match.
        ''' It keeps its starting value of -1 when the query or the conversion of ID throws.
        ''' </summary>
        Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer

            Dim intRoomID As Integer = -1

            Dim strSQL As String = ""


            strSQL = "select "
            strSQL += "ID "
            strSQL += "from NVRoom "
            strSQL += "where InterfaceID = @InterfaceID "

            Try

                Using SqlConnection As New SqlClient.SqlConnection(strDBConnection)

                    SqlConnection.Open()

                    strSQL = "select "
                    strSQL += "ID "
                    strSQL += "from NVRoom "
                    strSQL += "where InterfaceID = @InterfaceID "

                    Using SQLtCommand As New SqlClient.SqlCommand(strSQL, SqlConnection)

                        SQLtCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = If(strInterfaceID, "")

                        Using SQLDataReader As SqlClient.SqlDataReader = SQLtCommand.ExecuteReader

                            If SQLDataReader.Read Then

                                ' CInt throws if ID is NULL; the catch then leaves the result at
                                ' -1.
                                intRoomID = CInt(SQLDataReader.Item("ID"))

                            Else

                                frmMain.LogMessage("Room """ & strInterfaceID & """ could not be found - check Room setup")
                                intRoomID = 0
                            End If

                        End Using

                    End Using

                End Using

            Catch ex As Exception

                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)

            End Try

            Return intRoomID

        End Function

#End Region

#Region " PrepareStr "

        ''' <summary>
        ''' Gives the trimmed text for a parameter. For example, "  Room A " gives "Room A".
        ''' Blank text gives a database NULL, and so does Nothing, because Trim on Nothing throws
        ''' and the catch returns NULL.
        ''' </summary>
        Public Shared Function PrepareStr(ByVal strValue As String) As Object

            Try
                If strValue.Trim = "" Then
                    Return DBNull.Value
                Else
                    Return strValue.Trim
                End If
            Catch
                Return DBNull.Value
            End Try

        End Function

#End Region

    End Class

End Namespace
