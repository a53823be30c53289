' Keeps the NVInterface table and the info boards in step, using the Status column as a small
' state machine. Insert and Update store incoming items as Status '1'. Transfer publishes every
' '1' row to an info board through viewMAXUpdate, marks it '0', then calls DeleteOld. DeleteOld
' briefly marks '0' rows as 'D', clears the mark on every row still listed in the current
' collection, and removes the info board and row for whatever stays 'D'. Every method that reaches
' the database opens its own connection from one shared connection string and logs failures
' through frmMain instead of raising them, except Delete, which rethrows.
Imports System.Data.SqlClient


Namespace CynoRia

    Public Class CynoRia2viewMAX

#Region " Global Variable Declaration Section "

        ''' <summary>
        ''' Set once, when the class is first used, so a later change to frmMain.strDBConnection
        ''' does not reach these methods.
        ''' </summary>
        Private Shared strDBConnection As String = frmMain.strDBConnection

#End Region

        ''' <summary>
        ''' Publishes each pending row to the info board, marks it published, then prunes rows that
        ''' InterfaceItem no longer lists. strIFCDoNotShow is passed unchanged to InsertInfoBoard.
        ''' An error on one row is logged and the loop goes on to the next row; frmMain.bolChanged
        ''' is set when anything was read for publishing or removed.
        ''' </summary>
        Public Shared Sub Transfer(ByVal InterfaceItem As lorveTix.viewMAXInterface.viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)

            Dim bolChange As Boolean = False
            Dim strSQL As String = ""

            ' The live reader row is handed to InsertInfoBoard below, so only the columns selected
            ' here are available to it.
            strSQL = "select "
            strSQL = strSQL & "CCMID, InterfaceID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
            strSQL = strSQL & "CustomerName, DisplayText, Notes1, Notes2, Notes3, PublishingType, Status, MD5Hash "
            strSQL = strSQL & "from NVInterface "
            strSQL = strSQL & "where Status = '1' "

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()
                    Using com As New SqlCommand(strSQL, conn)
                        Using reader As SqlDataReader = com.ExecuteReader()
                            While reader.Read()
                                ' Any row read counts as a change, even if publishing it fails
                                ' below and is only logged.
                                bolChange = True
                                Application.DoEvents()

                                Dim sqlExists As SqlCommand
                                ' A second connection is needed because conn is held by the open
                                ' reader, and a SqlConnection cannot run another command while a
                                ' reader is open on it unless multiple active result sets are
                                ' enabled.
                                Dim connExists As New SqlConnection()
                                sqlExists = Nothing
                                Dim rdExists As SqlDataReader = Nothing

                                Try
                                    connExists.ConnectionString = strDBConnection
                                    connExists.Open()
                                    strSQL = "select InterfaceID "
                                    strSQL = strSQL & "from NVInfoBoard "
                                    strSQL = strSQL & "where InterfaceID = @InterfaceID "

                                    sqlExists = New SqlCommand(strSQL, connExists)
                                    sqlExists.Parameters.AddWithValue("@InterfaceID", reader.Item("InterfaceID").ToString)
                                    rdExists = sqlExists.ExecuteReader()

                                    ' When a board entry already exists for this InterfaceID it is
                                    ' deleted first, so both branches end with the same
                                    ' InsertInfoBoard call.
                                    If rdExists.Read Then
                                        'Issue ReSendSingle, if Infoboard exists
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(reader.Item("InterfaceID").ToString, CInt(reader.Item("RoomID")))
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(reader, strIFCDoNotShow)
                                    Else
                                        lorveTix.viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(reader, strIFCDoNotShow)
                                    End If

                                    ' Closed before the UPDATE is built, because connExists cannot
                                    ' run another command while rdExists is still open on it.
                                    rdExists.Close()
                                    sqlExists.Dispose()

                                    'And set the Interface text to Status 0
                                    strSQL = "UPDATE "
                                    ' Reached only after InsertInfoBoard returns; if anything
                                    ' above throws, control jumps to the Catch, the row stays '1',
                                    ' and the next Transfer tries it again.
                                    strSQL = strSQL & "NVInterface SET "
                                    strSQL = strSQL & "Status = '0' "
                                    strSQL = strSQL & "where InterfaceID = @InterfaceID "

                                    sqlExists = New SqlCommand(strSQL, connExists)
                                    sqlExists.Parameters.AddWithValue("@InterfaceID", reader.Item("InterfaceID").ToString)
                                    sqlExists.ExecuteNonQuery()

                                    rdExists.Close()
                                    sqlExists.Dispose()

                                Catch ex As System.Exception
                                    System.Console.WriteLine(ex.ToString)
                                    Call frmMain.LogMessage("ERROR > " & ex.ToString)

                                Finally
                                    ' Cleans up whichever objects were created, so a failure at
                                    ' any step still closes and disposes connExists before the
                                    ' next row.
                                    If rdExists IsNot Nothing AndAlso Not rdExists.IsClosed Then
                                        rdExists.Close()
                                    End If
                                    If sqlExists IsNot Nothing Then
                                        sqlExists.Dispose()
                                    End If
                                    If conn IsNot Nothing Then
                                        If connExists.State <> ConnectionState.Closed Then
                                            connExists.Close()
                                        End If
                                        connExists.Dispose()
                                    End If
                                End Try
                            End While
                            reader.Close()
                        End Using
                    End Using
                End Using

                ' VB's Or, unlike OrElse, evaluates both sides, so DeleteOld runs on every
                ' Transfer that gets this far. Because it runs after the loop, a row published
                ' just now is already '0' and is pruned straight away if InterfaceItem does not
                ' list it.
                If bolChange Or DeleteOld(InterfaceItem) Then
                    frmMain.bolChanged = True
                End If

            Catch ex As System.Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Accepts an item only if its end time is later than the local clock and its InterfaceID
        ''' is not the string "0". Example: DateTimeTo 10:00 with Now at 09:30 gives True; an item
        ''' that ended yesterday gives False and is logged. If reading the item throws, the result
        ''' is False rather than an exception.
        ''' </summary>
        Public Shared Function Validate(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems) As Boolean

            Try

                'To avoid added complexity & timezone issues, use a simple query :

                If (InterfaceItem.DateTimeTo > Now) AndAlso (InterfaceItem.InterfaceID <> "0") Then
                    Return True
                Else
                    frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Validation failed, check Date and EventID")
                    Return False
                End If

            Catch ex As Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("ERROR > " & ex.ToString)

                Return False
            End Try


        End Function

        ''' <summary>
        ''' Adds the item as a new Status '1' row, which the next Transfer publishes. CCMID is
        ''' always stored as 0. Any SQL error is logged with its message only and is not raised, so
        ''' the caller gets no signal of failure.
        ''' </summary>
        Public Shared Sub Insert(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)

            Dim strSQL As String = ""

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()
                    strSQL = "INSERT "
                    strSQL = strSQL & "NVInterface ( "
                    strSQL = strSQL & "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                    strSQL = strSQL & "CustomerName, DisplayText, Notes1, Notes2, Notes3, PublishingType, Status, MD5Hash ) "

                    strSQL = strSQL & "VALUES ( "
                    strSQL = strSQL & "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                    strSQL = strSQL & "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @PublishingType, @Status, @MD5Hash )"

                    Using sqlcmd As New SqlCommand(strSQL, conn)
                        With sqlcmd
                            .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 30)).Value = InterfaceItem.InterfaceID
                            .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = 0
                            .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                            .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                            .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                            .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                            .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                            .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                            ' Left clips the four text fields to 200 characters to match the
                            ' parameter sizes; for example, a 250-character DisplayText is stored
                            ' as its first 200.
                            .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = Left(InterfaceItem.DisplayText, 200)
                            .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = Left(InterfaceItem.Notes1, 200)
                            .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = Left(InterfaceItem.Notes2, 200)
                            .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = Left(InterfaceItem.Notes3, 200)
                            .Parameters.Add(New SqlParameter("@PublishingType", SqlDbType.Int)).Value = InterfaceItem.PublishingType
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1" 'New Record set to Active
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        End With

                        sqlcmd.ExecuteNonQuery()
                    End Using
                End Using

                frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID.ToString & " ... Insert OK")

            Catch ex As Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("Insert failed for EventID: " & InterfaceItem.InterfaceID.ToString & ", Error Message-> " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Overwrites every stored field except CCMID for the row with this InterfaceID and sets
        ''' Status back to '1', so the next Transfer republishes it through the delete-then-insert
        ''' path. The success message is written whenever the command runs, whether or not a row
        ''' matched.
        ''' </summary>
        Public Shared Sub Update(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceItems)

            Dim strSQL As String = ""

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()
                    strSQL = "UPDATE "
                    strSQL = strSQL & "NVInterface SET "
                    strSQL = strSQL & "DateCreated = @DateCreated, "
                    strSQL = strSQL & "DateTimeFrom = @DateTimeFrom, "
                    strSQL = strSQL & "DateTimeTo = @DateTimeTo, "
                    strSQL = strSQL & "RoomID = @RoomID, "
                    strSQL = strSQL & "RoomName = @RoomName, "
                    strSQL = strSQL & "CustomerName = @CustomerName, "
                    strSQL = strSQL & "DisplayText = @DisplayText, "
                    strSQL = strSQL & "Notes1 = @Notes1, "
                    strSQL = strSQL & "Notes2 = @Notes2, "
                    strSQL = strSQL & "Notes3 = @Notes3, "
                    strSQL = strSQL & "PublishingType = @PublishingType, "
                    strSQL = strSQL & "Status = @Status, "
                    strSQL = strSQL & "MD5Hash = @MD5Hash "
                    strSQL = strSQL & "WHERE InterfaceID = @InterfaceID "

                    Using sqlcmd As New SqlCommand(strSQL, conn)
                        With sqlcmd
                            .Parameters.Add(New SqlParameter("@DateCreated", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateCreated
                            .Parameters.Add(New SqlParameter("@DateTimeFrom", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeFrom
                            .Parameters.Add(New SqlParameter("@DateTimeTo", SqlDbType.DateTime, 8)).Value = InterfaceItem.DateTimeTo
                            .Parameters.Add(New SqlParameter("@RoomID", SqlDbType.Int)).Value = InterfaceItem.RoomID
                            .Parameters.Add(New SqlParameter("@RoomName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.RoomName
                            .Parameters.Add(New SqlParameter("@CustomerName", SqlDbType.NVarChar, 120)).Value = InterfaceItem.CustomerName
                            ' Unlike Insert, the text fields are passed here without Left.
                            .Parameters.Add(New SqlParameter("@DisplayText", SqlDbType.VarChar, 200)).Value = InterfaceItem.DisplayText
                            .Parameters.Add(New SqlParameter("@Notes1", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes1
                            .Parameters.Add(New SqlParameter("@Notes2", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes2
                            .Parameters.Add(New SqlParameter("@Notes3", SqlDbType.NVarChar, 200)).Value = InterfaceItem.Notes3
                            .Parameters.Add(New SqlParameter("@PublishingType", SqlDbType.Int)).Value = InterfaceItem.PublishingType
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1" 'Updated Record set to Active
                            .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                            ' Added last, which is harmless because SqlClient binds parameters by
                            ' name, not by position.
                            .Parameters.AddWithValue("@InterfaceID", InterfaceItem.InterfaceID)
                        End With

                        sqlcmd.ExecuteNonQuery()
                    End Using
                End Using

                frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Update OK")

            Catch ex As Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", Error Message-> " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Removes rows that were already published but are no longer listed in InterfaceItem,
        ''' together with their info boards, using Status 'D' as a temporary mark. Returns True when
        ''' at least one row was removed, which Transfer turns into frmMain.bolChanged.
        ''' </summary>
        Public Shared Function DeleteOld(ByVal InterfaceItem As viewMAXInterface.viewMAXInterfaceCollection) As Boolean

            Dim i As Integer = 0
            Dim iCount As Integer = 0
            Dim strInterfaceID As String = ""

            Dim strSQL As String = ""

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()

                    'Set ALL records with Status 0 to D
                    strSQL = "UPDATE NVInterface "
                    strSQL = strSQL & "set Status = 'D' "
                    strSQL = strSQL & "where Status = '0' "

                    Using sqlcmd As New SqlCommand(strSQL, conn)
                        sqlcmd.ExecuteNonQuery()
                    End Using

                    ' If InterfaceItem is empty the loop does nothing, and every row previously at
                    ' '0' is removed.
                    For i = 0 To InterfaceItem.Count - 1

                        ' Lets the form handle pending messages while many IDs are processed.
                        Application.DoEvents()

                        'Now set ALL records in the A.A response to 0
                        strSQL = "UPDATE NVInterface "
                        ' Only rows marked 'D' are set back to '0'. A row still at '1' keeps its
                        ' status, so it is published again on the next Transfer.
                        strSQL = strSQL & "set Status = '0' "
                        strSQL = strSQL & "where InterfaceID = @InterfaceID and Status = 'D' "

                        Using sqlcmd As New SqlCommand(strSQL, conn)
                            sqlcmd.Parameters.AddWithValue("@InterfaceID", InterfaceItem.Item(i).InterfaceID)
                            sqlcmd.ExecuteNonQuery()
                        End Using
                    Next

                    strSQL = "select InterfaceID, RoomID  "
                    strSQL = strSQL & "from NVInterface "
                    strSQL = strSQL & "where status = 'D' "

                    ' Any 'D' rows left by an earlier run that stopped midway are also picked up
                    ' here, unless the loop above has just restored them.
                    Using sqlcmd As New SqlCommand(strSQL, conn)
                        Using drReader As SqlDataReader = sqlcmd.ExecuteReader()
                            iCount = 0

                            While drReader.Read()
                                Application.DoEvents()

                                'Issue ReSendSingle
                                lorveTix.viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(drReader.Item("InterfaceID").ToString, CInt(drReader.Item("RoomID")))
                                ' Delete opens its own connection, since conn is still held by
                                ' drReader. Delete rethrows, so one failure ends this loop through
                                ' the outer Catch. iCount then covers only the rows removed before
                                ' the failure, and the remaining 'D' rows wait for the next
                                ' DeleteOld.
                                Delete(drReader.Item("InterfaceID").ToString)

                                iCount = iCount + 1
                            End While

                            drReader.Close()
                        End Using
                    End Using

                End Using

            Catch ex As System.Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try

            ' Checked outside the Try, so a run that fails midway still returns True for the rows
            ' it did remove.
            If iCount > 0 Then
                Call frmMain.LogMessage("Total old Rows deleted = " & iCount)
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Removes every NVInterface row with this InterfaceID. Unlike the other methods, it
        ''' rethrows after logging, so DeleteOld stops at the first failed delete.
        ''' </summary>
        Private Shared Sub Delete(ByVal InterfaceID As String)

            Dim strSQL As String = ""

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()

                    strSQL = "delete "
                    strSQL = strSQL & "from NVInterface "
                    strSQL = strSQL & "where InterfaceID = @InterfaceID "

                    Using com As New SqlCommand(strSQL, conn)
                        com.Parameters.AddWithValue("@InterfaceID", InterfaceID)
                        com.ExecuteNonQuery()
                        com.Dispose()
                    End Using
                End Using

            Catch ex As Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("ERROR > " & ex.ToString)
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Looks up NVRoom.ID for an InterfaceID, using only the first matching row. It returns 0,
        ''' with a log line, when no room matches, and -1 when the query throws, so a caller can
        ''' tell a missing room from a database error.
        ''' </summary>
        Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer

            Dim iRoomID As Integer = -1
            Dim strSQL As String = ""

            Try
                Using conn As New SqlConnection(strDBConnection)
                    conn.Open()

                    strSQL = "select "
                    strSQL = strSQL & "ID "
                    strSQL = strSQL & "from NVRoom "
                    strSQL = strSQL & "where InterfaceID = @InterfaceID "

                    Using com As New SqlCommand(strSQL, conn)
                        com.Parameters.AddWithValue("@InterfaceID", strInterfaceID)
                        Using reader As SqlDataReader = com.ExecuteReader()

                            If reader.Read() Then
                                iRoomID = CInt(reader.Item("ID"))
                            Else
                                Call frmMain.LogMessage("Room """ & strInterfaceID & """ could not be found - check Room setup")
                                ' 0 is kept apart from the starting value of -1, which survives
                                ' only when an exception skips this block.
                                iRoomID = 0
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Exception
                System.Console.WriteLine(ex.ToString)
                Call frmMain.LogMessage("ERROR > " & ex.ToString)
            End Try

            Return iRoomID

        End Function

    End Class


End Namespace
