' Keeps the NVInterface table and the info board entries in step with a supplied collection of
' interface items. Validate screens an item, and Insert and Update write it to NVInterface with
' Status '1'. Transfer then turns every Status '1' row into a fresh info board entry and marks it
' '0'. Transfer ends by calling DeleteOld, which uses a temporary 'D' status to find published
' rows missing from the latest collection and removes both their board entries and their
' NVInterface rows. Status thus runs '1' (pending), then '0' (published), then 'D' (stale, about
' to be deleted), and each method that touches the database opens its own connection.
Imports System.Data.SqlClient

Namespace FidelioV8
''' <summary>
''' Sync of the Micros-Fidelio Suite8 CCM bookings (RunV8Interface) with NVInterface and the info boards,
''' the same steps as the other *2viewMAX classes. The CCM event ID is kept as CCMID, so the board entry
''' reads "Interface Entry: <CCMID>".
''' </summary>
Public Class V8CCM2viewMAX
    ''' <summary>
    ''' Read once, when the class is first used; every database method below connects with this
    ''' string.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Accepts an item only while its end still lies in the future and its InterfaceID converts to
    ''' a positive integer; for example, an ID of "0" or an end of yesterday is rejected and logged.
    ''' A non-numeric ID makes CInt throw, and the catch logs that and returns False, so Validate
    ''' never raises.
    ''' </summary>
    Public Shared Function Validate(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems) As Boolean
        Try
            If InterfaceItem.DateTimeTo > Now AndAlso CInt(InterfaceItem.InterfaceID) > 0 Then
                Return True
            Else
                frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Validation failed, check Date and EventID")
                Return False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes a new NVInterface row for the item. The ID goes through the same CInt conversion as
    ''' in Validate, so an ID that passed Validate also converts here. Any exception from connecting
    ''' or executing is logged and swallowed, so the caller carries on with its next item and this
    ''' row stays absent until a later attempt.
    ''' </summary>
    Public Shared Sub Insert(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)
        Dim strSQL As String = ""

        Try
            Using cnConnection As New SqlConnection(strDBConnection)
                cnConnection.Open()
                ' New rows start with Status '1' so that the next Transfer picks them up and
                ' publishes them.
                strSQL = "INSERT "
                strSQL &= "NVInterface ( "
                strSQL &= "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                strSQL &= "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash ) "
                strSQL &= "VALUES ( "
                strSQL &= "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                strSQL &= "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash )"

                Using Cmd As New SqlCommand(strSQL, cnConnection)
                    With Cmd
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                        .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = InterfaceItem.CCMID
                        .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                        .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                        .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                        .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                        .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                        .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                        .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = InterfaceItem.DisplayText
                        .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes1
                        .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes2
                        .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes3
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                    End With
                    Cmd.ExecuteNonQuery()
                End Using

            End Using

            frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID.ToString & " ... Insert OK")

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("Insert failed for EventID: " & InterfaceItem.InterfaceID.ToString & ", Error Message-> " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites every column of the row with the matching InterfaceID except CCMID, and sets
    ''' Status back to '1' so the next Transfer rebuilds the board entry from the new values. If no
    ''' row has that ID, the command changes nothing and "Update OK" is still logged.
    ''' </summary>
    Public Shared Sub Update(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)
        Dim strSQL As String = ""

        Try
            Using cnConnection As New SqlConnection(strDBConnection)
                cnConnection.Open()

                strSQL = "UPDATE "
                strSQL &= "NVInterface SET "
                strSQL &= "DateCreated = @DateCreated, "
                strSQL &= "DateTimeFrom = @DateTimeFrom, "
                strSQL &= "DateTimeTo = @DateTimeTo, "
                strSQL &= "RoomID = @RoomID, "
                strSQL &= "RoomName = @RoomName, "
                strSQL &= "CustomerName = @CustomerName, "
                strSQL &= "DisplayText = @DisplayText, "
                strSQL &= "Notes1 = @Notes1, "
                strSQL &= "Notes2 = @Notes2, "
                strSQL &= "Notes3 = @Notes3, "
                strSQL &= "Status = @Status, "
                strSQL &= "MD5Hash = @MD5Hash "
                strSQL &= "WHERE InterfaceID = @InterfaceID"

                Using Cmd As New SqlCommand(strSQL, cnConnection)
                    With Cmd
                        .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                        .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                        .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                        .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                        .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                        .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                        .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = InterfaceItem.DisplayText
                        .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes1
                        .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes2
                        .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes3
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        ' Added last to match the WHERE clause's reading order; SqlClient binds
                        ' parameters by name, so their order in the collection does not matter.
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                    End With
                    Cmd.ExecuteNonQuery()
                End Using

            End Using

            frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Update OK")

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Publishes each pending row as an info board entry. The collection itself is only handed on
    ''' to DeleteOld, and strIFCDoNotShow is only passed through to InsertInfoBoard.
    ''' </summary>
    Public Overloads Shared Sub Transfer(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)
        Dim ListChanged As Boolean
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL &= "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
        strSQL &= "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
        strSQL &= "from NVInterface "
        ' Only rows queued by Insert or Update are read; published rows sit at '0' and are
        ' skipped.
        strSQL &= "where Status = '1' "

        Try
            Using cnConnection As New SqlConnection(strDBConnection)
                cnConnection.Open()
                Using cmd As New SqlCommand(strSQL, cnConnection)
                    Using sdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        While sdr.Read()
                            ListChanged = True
                            ' Lets the window keep processing messages while a long list of rows
                            ' is worked through.
                            Application.DoEvents()
                            ' An open reader occupies its connection, so the lookup, the board
                            ' writes and the status update for this row go through this separate
                            ' connection instead of cnConnection.
                            Dim cnInfoBoard As New SqlConnection
                            Dim cmdInfoBoard As SqlCommand = Nothing
                            Dim sdrInfoBoard As SqlDataReader = Nothing

                            Try
                                cnInfoBoard.ConnectionString = strDBConnection
                                cnInfoBoard.Open()

                                strSQL = "select InterfaceID "
                                strSQL &= "from NVInfoBoard "
                                strSQL &= "where InterfaceID = @InterfaceID "

                                cmdInfoBoard = New SqlClient.SqlCommand(strSQL, cnInfoBoard)
                                cmdInfoBoard.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar)).Value = sdr.Item("InterfaceID").ToString()
                                sdrInfoBoard = cmdInfoBoard.ExecuteReader

                                ' An existing entry is deleted before the insert, so an updated
                                ' interface row replaces its board entry rather than adding a
                                ' second one.
                                If sdrInfoBoard.Read Then
                                    '   The row already exists...

                                    viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(sdr.Item("InterfaceID").ToString, CInt(sdr.Item("RoomID")))

                                    viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(sdr, strIFCDoNotShow)
                                Else
                                    viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(sdr, strIFCDoNotShow)

                                End If

                                sdrInfoBoard.Close()
                                cmdInfoBoard.Dispose()

                                ' The row is marked '0' only after its board entry was written; if
                                ' the lookup or the insert throws, this step is skipped, the row
                                ' stays '1' and the next Transfer tries it again.
                                strSQL = "UPDATE "
                                strSQL &= "NVInterface SET "
                                strSQL &= "Status = '0' "
                                strSQL &= "where InterfaceID = @InterfaceID "

                                cmdInfoBoard = New SqlClient.SqlCommand(strSQL, cnInfoBoard)
                                cmdInfoBoard.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar)).Value = sdr.Item("InterfaceID").ToString()
                                cmdInfoBoard.ExecuteNonQuery()

                                sdrInfoBoard.Close()
                                cmdInfoBoard.Dispose()
                            Catch ex As Exception
                                ' The error is logged for this row only, and the While loop goes
                                ' on with the next row.
                                Console.WriteLine(ex.ToString)
                                frmMain.LogMessage("ERROR > " & ex.ToString)
                            Finally
                                ' Finally runs on success and failure alike and releases the
                                ' reader, command and per-row connection; the IsClosed and State
                                ' checks keep it from closing anything twice.
                                If (sdrInfoBoard IsNot Nothing) Then
                                    If (Not sdrInfoBoard.IsClosed) Then
                                        sdrInfoBoard.Close()
                                    End If
                                End If
                                If (cmdInfoBoard IsNot Nothing) Then
                                    cmdInfoBoard.Dispose()
                                End If
                                If (cnInfoBoard IsNot Nothing) Then
                                    If (cnInfoBoard.State <> ConnectionState.Closed) Then
                                        cnInfoBoard.Close()
                                    End If
                                    cnInfoBoard.Dispose()
                                End If
                            End Try
                        End While
                        sdr.Close()
                    End Using
                End Using

            End Using
            ' VB's Or evaluates both operands, so DeleteOld runs on every Transfer even when rows
            ' were published; bolChanged is set when either step changed something.
            If ListChanged Or DeleteOld(InterfaceItem) Then
                frmMain.bolChanged = True
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Removes interface rows and their board entries when their ID is no longer in the supplied
    ''' collection. Returns True only if at least one row was deleted. The loop below sets a listed
    ''' row back to '0' only where it is marked 'D', so a pending '1' row stays queued.
    ''' </summary>
    Public Overloads Shared Function DeleteOld(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceCollection) As Boolean
        ' Holds the number of stale rows removed and decides the return value; it stays 0 when
        ' nothing is stale or the very first command fails.
        Dim i As Integer = 0
        Dim intRowCount As Integer = 0
        Dim strSQL As String = ""

        Try
            Using cnConnection As New SqlConnection(strDBConnection)
                cnConnection.Open()

                ' Every published row is first marked stale; the loop below clears the mark for
                ' each ID still in the collection, so only rows missing from it remain 'D'.
                strSQL = "UPDATE NVInterface "
                strSQL &= "set Status = 'D' "
                strSQL &= "where Status = '0' "

                Using cmd As New SqlCommand(strSQL, cnConnection)
                    cmd.ExecuteNonQuery()
                End Using

                ' Now set the statuses 
                For i = 0 To InterfaceItem.Count - 1
                    ' Processes pending messages between the per-item updates, which run one
                    ' command per item in the collection.
                    Application.DoEvents()
                    strSQL = "UPDATE NVInterface "
                    strSQL &= "set Status = '0' "
                    strSQL &= "where InterfaceID = @InterfaceID and Status = 'D' "

                    Using Cmd As New SqlCommand(strSQL, cnConnection)
                        Cmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar)).Value = InterfaceItem(i).InterfaceID
                        Cmd.ExecuteNonQuery()
                    End Using
                Next

                ' Example: rows 5 and 6 at '0' and row 7 at '1', with a collection holding 5 and
                ' 7. Rows 5 and 6 become 'D', 5 returns to '0', 6 is read here and deleted, 7 is
                ' never touched, and the function returns True after logging a count of 1.
                strSQL = "select InterfaceID, RoomID  "
                strSQL &= "from NVInterface "
                strSQL &= "where status = 'D' "

                Using cmd As New SqlCommand(strSQL, cnConnection)
                    Using sdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        intRowCount = 0
                        While sdr.Read()
                            Application.DoEvents()
                            ' The board entry goes first, keyed by the interface ID and room, and
                            ' then the NVInterface row itself.
                            viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(sdr.Item("InterfaceID").ToString, CInt(sdr.Item("RoomID")))
                            ' Delete opens its own connection because sdr still occupies
                            ' cnConnection. Delete rethrows, so a failed delete ends this loop
                            ' through the outer catch, and rows already removed still count toward
                            ' the result.
                            Delete(sdr.Item("InterfaceID").ToString)
                            intRowCount += 1
                        End While
                        sdr.Close()
                    End Using
                End Using

            End Using
        Catch ex As Exception
            ' Rows left at 'D' by a failed run are settled on the next call: its loop returns the
            ' listed ones to '0', and the unlisted ones are deleted.
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

        If intRowCount > 0 Then
            frmMain.LogMessage("Total old Rows deleted = " & intRowCount)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes the NVInterface row with the given ID. Unlike the other methods, it logs an error
    ''' and then rethrows it to its caller.
    ''' </summary>
    Private Shared Sub Delete(ByVal InterfaceID As String)
        Dim strSQL As String = ""
        Try
            Using cnConnection As New SqlConnection(strDBConnection)
                cnConnection.Open()

                strSQL = "delete "
                strSQL &= "from NVInterface "
                strSQL &= "where InterfaceID = @InterfaceID "
                Using cmd As New SqlCommand(strSQL, cnConnection)
                    cmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.NVarChar)).Value = InterfaceID
                    cmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Throw
        End Try
    End Sub

End Class
End Namespace
