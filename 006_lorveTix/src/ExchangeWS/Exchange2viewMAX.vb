' Moves interface records between the NVInterface table and the info board. Validate screens an
' item, and Insert and Update write it to NVInterface, each leaving the row at Status '1'.
' Transfer pushes every Status '1' row to NVInfoBoard through viewMAXUpdate, sets it to '0', and
' then calls DeleteOld. DeleteOld treats every '0' row whose InterfaceID is absent from the given
' collection as stale and removes it from both tables. Every method opens its own connection from
' the shared connection string, and failures are mostly logged and swallowed; only Delete
' rethrows.
Imports System.Data.SqlClient

Namespace ExchangeWS
    Public Class Exchange2viewMAX

        ''' <summary>
        ''' Read once, when the class is first used, so a later change to frmMain.strDBConnection is
        ''' not seen by these methods.
        ''' </summary>
        Private Shared strDBConnection As String = frmMain.strDBConnection

        ''' <summary>
        ''' Returns True only when the item has an InterfaceID and its time window overlaps the next
        ''' 24 hours: it must start before one day from now and end after now. For example, at 10:00
        ''' an item running from 09:00 to 11:00 tomorrow passes, since 09:00 tomorrow is before
        ''' 10:00 tomorrow. An item that ended at 09:30 today fails. Any exception returns False and
        ''' is only written to the console.
        ''' </summary>
        Public Shared Function Validate(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems) As Boolean
            Try
                If InterfaceItem.InterfaceID = "" Then
                    frmMain.LogMessage("Validation Fail for empty InterfaceID")
                    Return False
                End If
                If InterfaceItem.DateTimeFrom < Now.AddDays(1) And InterfaceItem.DateTimeTo > Now Then
                    Return True
                Else

                    ' Only the last ten characters of the ID are logged; Right returns the whole
                    ' string when it is shorter.
                    frmMain.LogMessage("Validation Fail for InterfaceID: ..." & Right(InterfaceItem.InterfaceID, 10) & " ... Check Date")
                    Return False
                End If
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds one new NVInterface row for the item, always with CCMID 0 and Status '1', so the
        ''' next Transfer picks it up. A rejected insert, such as a duplicate key, is not raised to
        ''' the caller. It is logged with the full exception text, and the method returns normally.
        ''' </summary>
        Public Shared Sub Insert(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems)
            Dim tmpStr As String = ""

            Try  '  Exception Handler

                Using dbConnection As New SqlConnection(strDBConnection)
                    dbConnection.Open()

                    tmpStr = "INSERT "
                    tmpStr += "NVInterface ( "
                    tmpStr += "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                    tmpStr += "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash, TimeStamp ) "
                    tmpStr += "VALUES ( "
                    tmpStr += "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                    tmpStr += "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash, @TimeStamp )"

                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)

                        With dbCommand
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceItem.InterfaceID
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
                            ' Status '1' is the value Transfer selects on; it is what marks the
                            ' row as waiting to be published.
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                            .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.BigInt)).Value = InterfaceItem.TimeStamp
                        End With

                        dbCommand.ExecuteNonQuery()

                    End Using

                End Using

                ' Reached only when ExecuteNonQuery did not throw; the affected row count is not
                ' checked.
                frmMain.LogMessage("InterfaceID: ..." & Right(InterfaceItem.InterfaceID, 10) & " - XML Insert OK")
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("Insert failed for EventID: ..." & Right(InterfaceItem.InterfaceID, 10) & ", ERROR > " & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Rewrites the NVInterface row that has the item's InterfaceID and sets it back to Status
        ''' '1', so Transfer republishes it even if it was already set to '0'. CCMID is not touched.
        ''' When no row has that ID, nothing changes and the success message is still logged.
        ''' </summary>
        Public Shared Sub Update(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceItems)
            Dim tmpStr As String = ""

            Try  '  Exception Handler

                Using dbConnection As New SqlConnection(strDBConnection)
                    dbConnection.Open()

                    tmpStr = "UPDATE "
                    tmpStr += "NVInterface SET "
                    tmpStr += "DateCreated = @DateCreated, "
                    tmpStr += "DateTimeFrom = @DateTimeFrom, "
                    tmpStr += "DateTimeTo = @DateTimeTo, "
                    tmpStr += "RoomID = @RoomID, "
                    tmpStr += "RoomName = @RoomName, "
                    tmpStr += "CustomerName = @CustomerName, "
                    tmpStr += "DisplayText = @DisplayText, "
                    tmpStr += "Notes1 = @Notes1, "
                    tmpStr += "Notes2 = @Notes2, "
                    tmpStr += "Notes3 = @Notes3, "
                    tmpStr += "Status = @Status, "
                    tmpStr += "MD5Hash = @MD5Hash, "
                    tmpStr += "TimeStamp = @TimeStamp "
                    tmpStr &= "WHERE InterfaceID = @InterfaceID "

                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)

                        With dbCommand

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
                            ' MD5Hash is set to the literal "-1" here, not to the item's own hash
                            ' as Insert does.
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = "-1"
                            .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.BigInt)).Value = InterfaceItem.TimeStamp
                            ' @InterfaceID is added last, but SqlClient matches parameters by
                            ' name, so its position in the list does not matter.
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceItem.InterfaceID
                        End With

                        dbCommand.ExecuteNonQuery()

                    End Using

                End Using

                frmMain.LogMessage("InterfaceID: ..." & Right(InterfaceItem.InterfaceID, 10) & " - XML Update OK")
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("Update failed for EventID: ..." & Right(InterfaceItem.InterfaceID, 10) & ", Error Message-> " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Publishes every pending NVInterface row to the info board. strIFCDoNotShow is passed to
        ''' InsertInfoBoard only for rows that already have an info board entry; rows new to the
        ''' board get an empty string. A failure on one row is logged and the loop moves on to the
        ''' next.
        ''' </summary>
        Public Shared Sub Transfer(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)
            Dim bolHasRows As Boolean = False

            Try

                Dim tmpStr As String
                Dim db As New SqlConnection(strDBConnection)

                Try
                    db.Open()

                    tmpStr = "select "
                    tmpStr += "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
                    tmpStr += "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
                    tmpStr += "from NVInterface "
                    tmpStr += "where Status = '1' "

                    Using cmdSelect As New SqlCommand(tmpStr, db)

                        ' The reader holds db for the whole loop, so each row's lookup and status
                        ' change run on a second connection. A SqlConnection cannot run another
                        ' command while a reader is open on it unless multiple active result sets
                        ' are enabled.
                        Using dr As SqlDataReader = cmdSelect.ExecuteReader()

                            While dr.Read

                                ' Set before the row is processed, so a row whose processing fails
                                ' still counts as a change for bolChanged.
                                bolHasRows = True
                                ' Lets the form handle pending messages between rows so the window
                                ' stays responsive during a long pass.
                                Application.DoEvents()

                                Dim dbConnection As New SqlConnection
                                Dim dbCommand As SqlCommand = Nothing
                                Dim drFind As SqlDataReader = Nothing

                                Try
                                    dbConnection.ConnectionString = strDBConnection
                                    dbConnection.Open()

                                    '   Do Insert/Update into NVInfoBoard  
                                    '   Delete
                                    tmpStr = "select InterfaceID "
                                    tmpStr += "from NVInfoBoard "
                                    tmpStr &= "where InterfaceID = @InterfaceID "

                                    '   execute the command  
                                    dbCommand = New SqlCommand(tmpStr, dbConnection)
                                    dbCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = dr("InterfaceID").ToString
                                    drFind = dbCommand.ExecuteReader()

                                    ' An existing entry is deleted and inserted again rather than
                                    ' updated. The open reader dr is handed over so
                                    ' InsertInfoBoard reads the current NVInterface row.
                                    If drFind.Read Then
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(dr("InterfaceID").ToString, CInt(dr("RoomID")))
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(dr, strIFCDoNotShow)
                                    Else
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(dr, "")
                                    End If

                                    drFind.Close()
                                    dbCommand.Dispose()

                                    '   Do Free the Entry in NVInterface  
                                    tmpStr = "UPDATE "
                                    tmpStr += "NVInterface SET "
                                    tmpStr += "Status = '0' "
                                    tmpStr &= "where InterfaceID = @InterfaceID "

                                    '   execute the command  
                                    dbCommand = New SqlCommand(tmpStr, dbConnection)
                                    dbCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = dr("InterfaceID").ToString
                                    ' Status '0' is written only after the info board calls have
                                    ' returned. If either of them throws, the catch below logs it
                                    ' and the row stays at '1', so the next Transfer tries it
                                    ' again.
                                    dbCommand.ExecuteNonQuery()
                                    dbCommand.Dispose()

                                Catch ex As Exception
                                    Console.WriteLine(ex.ToString)
                                    frmMain.LogMessage("ERROR > " & ex.ToString)
                                Finally
                                    ' Runs for every row, whether it succeeded or not, so the
                                    ' row's reader, command and connection are released before the
                                    ' next Read.
                                    If Not drFind Is Nothing AndAlso Not drFind.IsClosed Then drFind.Close()
                                    If Not dbCommand Is Nothing Then dbCommand.Dispose()

                                    If Not db Is Nothing Then

                                        If dbConnection.State <> ConnectionState.Closed Then
                                            dbConnection.Close()
                                        End If
                                        dbConnection.Dispose()

                                    End If
                                End Try

                            End While

                            dr.Close()

                        End Using

                    End Using

                Finally
                    If Not db Is Nothing Then db.Dispose()
                End Try

                ' Or does not short-circuit in Visual Basic, so DeleteOld runs on every call, even
                ' when rows were transferred. bolChanged is raised when either step did work.
                If bolHasRows Or DeleteOld(InterfaceItem) Then
                    frmMain.bolChanged = True
                End If

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Removes rows that the collection no longer supplies. Every '0' row is first marked 'D',
        ''' and each InterfaceID in the collection is then reset from 'D' back to '0'. Whatever is
        ''' still 'D' is taken off the info board and deleted from NVInterface. For example, with A
        ''' and B at '0', C at '1' and a collection holding A and C: A and B become 'D', A returns
        ''' to '0', C stays '1', and B is deleted, so the result is True. With an empty collection,
        ''' every '0' row is deleted.
        ''' </summary>
        Public Shared Function DeleteOld(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceCollection) As Boolean
            Dim RowID As Integer = 0
            Dim nDeleted As Integer = 0

            Dim tmpStr As String = ""

            '06.04.2010 reorganiziert

            Try

                Using dbConnection As New SqlConnection(strDBConnection)

                    dbConnection.Open()
                    '   Stage 1 Antikontamination
                    tmpStr = "UPDATE NVInterface "
                    ' Rows at '1' are left out, so items not yet transferred are never swept.
                    tmpStr += "set Status = 'D' "
                    tmpStr += "where Status = '0' "

                    '  execute the command.  
                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)
                        dbCommand.ExecuteNonQuery()
                    End Using   ' cmdDelete

                    'Deleting not refreshed InterfaceItem 
                    '   Set Status Deleted all Items with unmodified Items, Deleted were before    

                    For RowID = 0 To InterfaceItem.Count - 1
                        ' Keeps the form responsive, since this loop runs one UPDATE per item in
                        ' the collection.
                        Application.DoEvents()
                        tmpStr = "UPDATE NVInterface "
                        ' Only rows marked 'D' are set back to '0'; a row still marked '1', for
                        ' example one whose Transfer failed, keeps its status.
                        tmpStr += "set Status = '0' "
                        tmpStr &= "where InterfaceID = @InterfaceID and Status = 'D' "

                        Using dbCommand As New SqlCommand(tmpStr, dbConnection)
                            dbCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceItem.Item(RowID).InterfaceID
                            dbCommand.ExecuteNonQuery()
                        End Using   ' cmdDelete

                    Next

                    '   Now Delete all Infos from NVInfoBoard, wenn the Interface Status is = D

                    tmpStr = "select InterfaceID, RoomID "
                    tmpStr += "from NVInterface "
                    ' Selects every 'D' row, including any left at 'D' by an earlier run that
                    ' stopped partway, so those are swept now as well.
                    tmpStr += "where status = 'D' "

                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)

                        Using dr As SqlDataReader = dbCommand.ExecuteReader()

                            nDeleted = 0

                            While dr.Read
                                Application.DoEvents()
                                ' An exception from DeleteInfoBoard is not caught inside the loop.
                                ' It ends the sweep through the outer handler, and the remaining
                                ' rows stay at 'D' until the next call.
                                lorveTix.viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(dr("InterfaceID").ToString, CInt(dr("RoomID")))
                                Try
                                    ' Delete opens its own connection, because this one is busy
                                    ' with the open reader.
                                    Delete(dr("InterfaceID").ToString)
                                    ' Counts only rows whose Delete returned without throwing; a
                                    ' failed row is logged and skipped.
                                    nDeleted += 1
                                Catch ex As Exception
                                    frmMain.LogMessage("ERROR > " & ex.ToString)
                                End Try
                            End While

                            dr.Close()

                        End Using

                    End Using

                End Using

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try

            ' The result reports only whether rows were deleted. An exception before the sweep
            ' gives False, and an exception partway through still returns True if any deletes had
            ' finished.
            If nDeleted > 0 Then
                frmMain.LogMessage("Total old Rows deleted = " & CStr(nDeleted))
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Removes every NVInterface row with this InterfaceID on a fresh connection. Unlike the
        ''' other methods it rethrows after writing to the console, so DeleteOld can leave a failed
        ''' row out of its count.
        ''' </summary>
        Private Shared Sub Delete(ByVal InterfaceID As String)
            Dim tmpStr As String = ""

            Try

                Using dbConnection As New SqlConnection(strDBConnection)

                    dbConnection.Open()
                    tmpStr = "delete "
                    tmpStr += "from NVInterface "
                    tmpStr &= "where InterfaceID = @InterfaceID "
                    '   execute the command.  

                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)
                        dbCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = InterfaceID
                        dbCommand.ExecuteNonQuery()
                    End Using   '  cmdDelete

                End Using   ' dbConnection

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Looks up the NVRoom ID for an InterfaceID, using the first matching row. The result has
        ''' three cases: the found ID, 0 with a log message when no room matches, or the initial -1
        ''' when the query throws.
        ''' </summary>
        Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer
            Dim tmpID As Integer = -1
            Dim tmpStr As String = ""

            Try
                '   check if room exists
                Using dbConnection As New SqlConnection(strDBConnection)
                    dbConnection.Open()

                    tmpStr = "select "
                    tmpStr += "ID "
                    tmpStr += "from NVRoom "
                    tmpStr &= "where InterfaceID = @InterfaceID "

                    Using dbCommand As New SqlCommand(tmpStr, dbConnection)
                        dbCommand.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 200)).Value = strInterfaceID

                        Using dr As SqlDataReader = dbCommand.ExecuteReader()

                            If dr.Read Then

                                ' CInt throws if the column is DBNull; the catch below then leaves
                                ' tmpID at -1.
                                tmpID = CInt(dr("ID"))

                            Else
                                frmMain.LogMessage("Room """ & strInterfaceID & """ could not be found - check Room setup")
                                tmpID = 0
                            End If

                        End Using ' DataReader

                    End Using ' cmd

                End Using ' dbConnection


            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try

            Return tmpID

        End Function


    End Class

End Namespace
