' Moves booking records through a staging table, NVInterface, and on to the info board table by
' way of viewMAXUpdate. Validate screens a feed item, and Insert or Update writes it with Status
' '1', which queues it. Transfer later reads every '1' row, rewrites its info board entry and sets
' the row to '0'. It then calls DeleteOld with the whole feed, so that sent rows missing from the
' feed are swept off the boards and out of the table. Each database method opens its own
' connection from the shared connection string and logs failures through frmMain instead of
' raising them, except Delete, which rethrows.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Math
Imports lorveTix.viewMAXInfoboard
Imports lorveTix.viewMAXInterface

Namespace Protel
Public Class Protel2viewMAX

    ''' <summary>
    ''' A Shared field initializer runs once, when the class is first used, so a later change to
    ''' frmMain.strDBConnection is not seen here.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Returns True only for a positive InterfaceID whose time span overlaps the window from now to
    ''' one day ahead. Any exception, such as CInt failing on a non-numeric ID, returns False
    ''' without logging.
    ''' </summary>
    Public Shared Function Validate(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems) As Boolean
        Try
            ' validate if field data is acceptable or not for viewMAX
            If CInt(InterfaceItem.InterfaceID) < 1 Then
                frmMain.LogMessage("Validation Fail for InterfaceID: " & InterfaceItem.InterfaceID & " ... Invalid EventID")
                Return False
            End If

            ' The item must start before now plus one day and end after now. Example at noon: a
            ' booking from 11:00 to 13:00 tomorrow passes, because 11:00 tomorrow is before noon
            ' tomorrow. A booking that ended at 11:00 today fails.
            If InterfaceItem.DateTimeFrom < Now.AddDays(1) And InterfaceItem.DateTimeTo > Now Then
                Return True
            Else
                frmMain.LogMessage("Validation Fail for InterfaceID: " & InterfaceItem.InterfaceID & " ... Check Date")
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds a new staging row queued for Transfer. Failures are logged but not raised, so the
    ''' caller cannot tell whether the row was written.
    ''' </summary>
    Public Shared Sub Insert(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems)
        Dim strSQL As String = ""

        Try

            Using conn As New SqlConnection(strDBConnection)
                conn.Open()

                strSQL = "INSERT "
                strSQL += "NVInterface ( "
                strSQL += "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                strSQL += "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash ) "
                strSQL += "VALUES ( "
                strSQL += "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                strSQL += "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash )"

                Using cmd As New SqlCommand(strSQL, conn)
                    With cmd

                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                        ' CCMID is written as a constant 0 for every row.
                        .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = 0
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
                        ' Status '1' is the value Transfer selects on, so a new row is picked up
                        ' on the next Transfer.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        ' MD5Hash comes from the item as given; this method does not compute it.
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        cmd.ExecuteNonQuery()
                    End With
                End Using
            End Using

            frmMain.LogMessage("InterfaceID: " & (InterfaceItem.InterfaceID).ToString & " ... XML Insert OK")

        Catch ex As Exception

            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("Insert failed for EventID: " & (InterfaceItem.InterfaceID).ToString & ", ERROR > " & ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every stored column of the row with this InterfaceID. When no row matches,
    ''' ExecuteNonQuery affects nothing, yet the success message is still logged.
    ''' </summary>
    Public Shared Sub Update(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems)
        Dim strSQL As String = ""

        Try

            Using conn As New SqlConnection(strDBConnection)
                conn.Open()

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
                strSQL += "MD5Hash = @MD5Hash "
                strSQL += "WHERE InterfaceID = @InterfaceID"

                Using cmd As New SqlCommand(strSQL, conn)
                    With cmd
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
                        ' Resetting Status to '1' requeues a row that Transfer had already marked
                        ' '0', so the changed booking is sent again.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"  '1 = new/updated
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        ' SqlClient binds parameters by name, so adding @InterfaceID last still
                        ' matches the WHERE clause.
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                        cmd.ExecuteNonQuery()
                    End With
                End Using
            End Using

            frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... XML Update OK")

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", Error Message-> " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' strIFCDoNotShow is passed on to InsertInfoBoard only when an info board row already exists.
    ''' First-time inserts get an empty string.
    ''' </summary>
    Public Shared Sub Transfer(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)
        Dim strSQL As String
        ' Becomes True as soon as any queued row is read, even if processing that row then fails.
        Dim bolUpdated As Boolean = False

        Try

            Using connMAX As New SqlConnection(strDBConnection)
                connMAX.Open()

                '******************************************************************************
                'Get ALL of the items from NVInterface for transfer
                '******************************************************************************

                strSQL = "select "
                strSQL += "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
                ' PublishingType is read here even though Insert and Update never set it. The
                ' whole reader row is handed to InsertInfoBoard.
                strSQL += "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
                strSQL += "from NVInterface "
                strSQL += "where Status = '1' "

                Using cmd As SqlCommand = New SqlCommand(strSQL, connMAX)
                    Using dr As SqlDataReader = cmd.ExecuteReader()

                        While dr.Read()
                            bolUpdated = True
                            ' Pumps the window message queue so the UI stays responsive during a
                            ' long transfer.
                            Application.DoEvents()

                            ' A second connection is needed because the outer reader keeps connMAX
                            ' busy until the loop ends.
                            Dim conn As SqlConnection = New SqlConnection()
                            Dim cmd2 As SqlCommand = Nothing
                            Dim dr2 As SqlDataReader = Nothing

                            ' Errors for one row are caught here so the loop continues. Because
                            ' the Status '0' update is the last step, a failed row stays '1' and
                            ' is retried on the next Transfer.
                            Try
                                'conn the infoboard DB
                                conn.ConnectionString = strDBConnection
                                conn.Open()

                                'Check if values exist in Infoboard DB else update
                                strSQL = "select InterfaceID "
                                strSQL += "from NVInfoBoard "
                                strSQL += "where InterfaceID = @InterfaceID "
                                cmd2 = New SqlCommand(strSQL, conn)
                                cmd2.Parameters.AddWithValue("@InterfaceID", dr("InterfaceID").ToString)
                                dr2 = cmd2.ExecuteReader

                                ' An existing info board row is removed and then inserted again
                                ' rather than updated in place, which is what the existing
                                ' comments explain.
                                If dr2.Read Then
                                    'Records Exists: UPDATE
                                    ' instead of update, we are deleting and re-inserting as Sharepoint is Project Length Base
                                    ' When someone books a room for longer than 1 day IE Two days, infoBoards created twice. 
                                    viewMAXUpdate.DeleteInfoBoard(dr("InterfaceID").ToString, CInt(dr("RoomID")))

                                    viewMAXUpdate.InsertInfoBoard(dr, strIFCDoNotShow)

                                Else
                                    'No Records: INSERT
                                    viewMAXUpdate.InsertInfoBoard(dr, "")
                                End If

                                ' The lookup reader must be closed before the same connection can
                                ' run the status update.
                                dr2.Close()
                                cmd2.Dispose()
                                ' UPDATE INTERFACE SO WE KNOW ITS BEEN WRITTEN
                                strSQL = "UPDATE "
                                strSQL += "NVInterface SET "
                                ' Status '0' marks the row as sent. DeleteOld later relies on this
                                ' value to find sent rows that are no longer in the feed.
                                strSQL += "Status = '0' "
                                strSQL += "where InterfaceID = @InterfaceID "
                                cmd2 = New SqlCommand(strSQL, conn)
                                cmd2.Parameters.AddWithValue("@InterfaceID", dr("InterfaceID").ToString)
                                cmd2.ExecuteNonQuery()
                                cmd2.Dispose()


                            Catch ex As Exception
                                Console.WriteLine(ex.ToString())
                                frmMain.LogMessage("ERROR > " & ex.ToString)

                            Finally
                                ' Cleans up the reader, command and per-row connection whether or
                                ' not the row succeeded. These were not declared with Using.
                                If dr2 IsNot Nothing AndAlso Not dr2.IsClosed() Then
                                    dr2.Close()
                                End If
                                If cmd2 IsNot Nothing Then
                                    cmd2.Dispose()
                                End If
                                If connMAX IsNot Nothing Then
                                    If conn.State <> System.Data.ConnectionState.Closed Then
                                        conn.Close()
                                    End If
                                    conn.Dispose()
                                End If
                            End Try
                        End While

                        dr.Close()
                    End Using
                End Using
            End Using

            ' VB's Or does not short-circuit, so DeleteOld runs on every Transfer that reaches
            ' this line, even when bolUpdated is already True. bolChanged is raised if anything
            ' was sent or anything was deleted.
            If bolUpdated = True Or DeleteOld(InterfaceItem) Then frmMain.bolChanged = True

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Mark and sweep: every sent row ('0') is marked 'D', each marked InterfaceID in the current feed
    ''' is reset to '0', and whatever is still 'D' is removed from the boards and the table. An empty
    ''' feed therefore removes every sent booking. Transfer calls this after its loop; the reset only
    ''' touches rows marked 'D', so rows still marked '1' stay queued for the next Transfer.
    ''' </summary>
    Public Shared Function DeleteOld(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceCollection) As Boolean
        Dim I As Integer
        Dim TotalDeleted As Integer = 0
        Dim strSQL As String = ""
        Try
            Using connProtel As New SqlConnection(strDBConnection)
                connProtel.Open()

                ' We update any event in the NVInterface that is not in the last pass of the XML data
                ' henceforth, data that is no longer present.
                strSQL = "UPDATE NVInterface "
                strSQL += "set Status = 'D' "
                strSQL += "where Status = '0' "
                Using cmddel As SqlCommand = New SqlCommand(strSQL, connProtel)
                    cmddel.ExecuteNonQuery()
                End Using

                ' Example: sent rows 5, 6 and 7 are all 'D' after the first UPDATE. The feed holds
                ' 5 and 7, so those two return to '0'. Row 6 stays 'D' and is swept below.
                For I = 0 To InterfaceItem.Count() - 1
                    Application.DoEvents()

                    ' This marks that specific id as valid again and will be
                    ' kept from deletion.
                    strSQL = "UPDATE NVInterface "
                    strSQL += "set Status = '0' "
                    ' The Status = 'D' condition stops this reset from touching rows that are
                    ' still queued as '1'.
                    strSQL = strSQL & "where InterfaceID = @InterfaceID and Status = 'D' "

                    Using cmdUpd As SqlCommand = New SqlCommand(strSQL, connProtel)
                        ' The parameter type is inferred from InterfaceID's runtime type, which
                        ' differs from the explicit Int used by Insert and Update.
                        cmdUpd.Parameters.AddWithValue("@InterfaceID", InterfaceItem(I).InterfaceID)
                        cmdUpd.ExecuteNonQuery()
                    End Using
                Next


                strSQL = "select InterfaceID, RoomID  "
                strSQL += "from NVInterface "
                strSQL += "where status = 'D' "

                Using cmd As SqlCommand = New SqlCommand(strSQL, connProtel)
                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        TotalDeleted = 0
                        While dr.Read()
                            Application.DoEvents()

                            ' Delete runs on its own connection because this reader holds
                            ' connProtel open.
                            viewMAXUpdate.DeleteInfoBoard(dr("InterfaceID").ToString, CInt(dr("RoomID")))
                            ' Delete rethrows its errors. An exception here ends the sweep at the
                            ' outer Catch, and any rows not yet handled stay 'D' until a later
                            ' call.
                            Delete(dr("InterfaceID").ToString)
                            TotalDeleted += 1

                        End While
                        dr.Close()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

        ' Returns True when at least one row was swept, even if the sweep stopped early on an
        ' error.
        If TotalDeleted > 0 Then
            frmMain.LogMessage("Total old Rows deleted = " & TotalDeleted)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes the staging row for one InterfaceID. Unlike the other methods, it logs and then
    ''' rethrows, so its caller's loop is interrupted.
    ''' </summary>
    Private Shared Sub Delete(ByVal InterfaceID As String)
        Dim strSQL As String = ""
        Try
            Using conn As New SqlConnection(strDBConnection)
                conn.Open()

                strSQL = "delete "
                strSQL += "from NVInterface "
                strSQL += "where InterfaceID = @InterfaceID "
                Using delCmd As SqlCommand = New SqlCommand(strSQL, conn)
                    delCmd.Parameters.AddWithValue("@InterfaceID", InterfaceID)
                    delCmd.ExecuteNonQuery()
                End Using

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up NVRoom.ID by InterfaceID. It returns the ID when a row is found, 0 when none exists
    ''' (after logging a setup hint), and keeps the initial -1 when the query throws.
    ''' </summary>
    Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer
        Dim strSQL As String = ""

        ' Assigning to the function name sets the value returned if the Catch path is taken, which
        ' distinguishes an error from a missing room.
        GetRoomID = -1
        Try
            Using conn As New SqlConnection(strDBConnection)
                conn.Open()

                strSQL = "select "
                strSQL += "ID "
                strSQL += "from NVRoom "
                strSQL += "where InterfaceID = @InterfaceID "
                Using cmd As SqlCommand = New SqlCommand(strSQL, conn)
                    cmd.Parameters.AddWithValue("@InterfaceID", strInterfaceID)
                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        If dr.Read() Then
                            GetRoomID = CInt(dr("ID"))
                        Else
                            frmMain.LogMessage("Room " & """" & strInterfaceID & """" & " could not be found - check Room setup")
                            GetRoomID = 0
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

    End Function

End Class
End Namespace
