' Moves imported interface records through the NVInterface table into the info board. Validate,
' Insert and Update work on single records, and Insert and Update leave each row at Status '1'.
' Transfer copies each Status '1' row to the info board through viewMAXInfoboard.viewMAXUpdate and
' marks it '0'. It then calls DeleteOld with the current import collection, which removes
' published rows no longer in that collection from both tables. Each method opens its own
' connection from the shared connection string, and errors are logged through frmMain rather than
' passed on, except in Delete.
Imports System
Imports System.IO.File
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports lorveTix.viewMAXInterface

Namespace CSVImport
''' <summary>
''' Has only shared members, so callers use it without creating an instance.
''' </summary>
Public Class CSV2viewMAX

    ''' <summary>
    ''' Read once, when the class's shared fields are initialized, so a later change to
    ''' frmMain.strDBConnection is not seen by any method here.
    ''' </summary>
    Private Shared strDBConnection As System.String = frmMain.strDBConnection

    ''' <summary>
    ''' Accepts a record only when its end time is still in the future and its InterfaceID is not
    ''' empty. Example: a record whose DateTimeTo was an hour ago fails whatever its ID, and the
    ''' failure is logged.
    ''' </summary>
    Public Shared Function Validate(ByVal InterfaceItem As viewMAXInterfaceItems) As Boolean
        Try
            ' VB compares a Nothing string as equal to "", so a Nothing InterfaceID also fails;
            ' And evaluates both operands.
            If InterfaceItem.DateTimeTo > Now() And InterfaceItem.InterfaceID <> "" Then
                Return True
            Else
                FrmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Validation failed, check Date and EventID")
                Return False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds one staging row for the next Transfer to publish. The InterfaceID is trimmed, CCMID is
    ''' always written as 0, and the three notes go through PrepareStr, so a Nothing note is stored
    ''' as an empty string. Any failure is logged and swallowed, so the caller cannot tell whether
    ''' the row was written.
    ''' </summary>
    Public Shared Sub Insert(ByVal InterfaceItem As viewMAXInterfaceItems)
        Dim SQLInsert As String = ""
        Try
            Using SQLcnt As New SqlConnection(strDBConnection)
                SQLcnt.Open()

                SQLInsert = "INSERT "
                SQLInsert = SQLInsert & "NVInterface ( "
                SQLInsert = SQLInsert & "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                SQLInsert = SQLInsert & "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash, TimeStamp ) "
                SQLInsert = SQLInsert & "VALUES ( "
                SQLInsert = SQLInsert & "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                SQLInsert = SQLInsert & "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash, @TimeStamp )"

                Using SQLcmd As New SqlCommand(SQLInsert, SQLcnt)
                    With SQLcmd
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = Trim(InterfaceItem.InterfaceID)
                        .Parameters.Add(New SqlParameter("@CCMID", SqlDbType.Int)).Value = 0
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
                        ' Status '1' marks the row as waiting for Transfer.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.BigInt)).Value = InterfaceItem.TimeStamp
                    End With
                    SQLcmd.ExecuteNonQuery()
                End Using
            End Using

            FrmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID.ToString & " ... Insert OK")

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            FrmMain.LogMessage("Insert failed for EventID: " & InterfaceItem.InterfaceID.ToString & ", Error Message-> " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites every column except CCMID for the row with this InterfaceID and sets Status back to
    ''' '1', so the next Transfer republishes the changed record. The affected row count is not
    ''' read, so an ID with no matching row still logs Update OK.
    ''' </summary>
    Public Shared Sub Update(ByVal InterfaceItem As viewMAXInterfaceItems)
        Dim SQLUpdate As String = ""
        Try
            Using SQLcnt As New SqlConnection(strDBConnection)
                SQLcnt.Open()

                SQLUpdate = "UPDATE "
                SQLUpdate = SQLUpdate & "NVInterface SET "

                SQLUpdate = SQLUpdate & "DateCreated = @DateCreated, "
                SQLUpdate = SQLUpdate & "DateTimeFrom = @DateTimeFrom, "
                SQLUpdate = SQLUpdate & "DateTimeTo = @DateTimeTo, "
                SQLUpdate = SQLUpdate & "RoomID = @RoomID, "
                SQLUpdate = SQLUpdate & "RoomName = @RoomName, "
                SQLUpdate = SQLUpdate & "CustomerName = @CustomerName, "
                SQLUpdate = SQLUpdate & "DisplayText = @DisplayText, "
                SQLUpdate = SQLUpdate & "Notes1 = @Notes1, "
                SQLUpdate = SQLUpdate & "Notes2 = @Notes2, "
                SQLUpdate = SQLUpdate & "Notes3 = @Notes3, "
                SQLUpdate = SQLUpdate & "Status = @Status, "
                SQLUpdate = SQLUpdate & "MD5Hash = @MD5Hash, "
                SQLUpdate = SQLUpdate & "TimeStamp = @TimeStamp "
                SQLUpdate = SQLUpdate & "WHERE InterfaceID = @InterfaceID "

                Using SQLcmd As New SqlCommand(SQLUpdate, SQLcnt)
                    With SQLcmd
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
                        .Parameters.Add(New SqlParameter("@TimeStamp", SqlDbType.BigInt)).Value = InterfaceItem.TimeStamp
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = InterfaceItem.InterfaceID
                    End With
                    SQLcmd.ExecuteNonQuery()
                End Using
            End Using

            FrmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... Update OK")

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            FrmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", Error Message-> " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For each row at Status '1', it checks NVInfoBoard for that InterfaceID, replaces or inserts
    ''' the board entry, then sets the row to '0'. A second connection is opened per row because the
    ''' outer reader keeps SQLcnt busy until it closes. strIFCDoNotShow is only passed on to
    ''' InsertInfoBoard. frmMain.bolChanged is raised when any row was read or DeleteOld reports
    ''' deletions.
    ''' </summary>
    Public Shared Sub Transfer(ByVal InterfaceItem As viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)
        Dim bolUpdate As Boolean = False
        Dim SQLString As String = ""
        Try
            Using SQLcnt As New SqlConnection(strDBConnection)
                SQLcnt.Open()

                SQLString = "select "
                SQLString = SQLString & "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
                SQLString = SQLString & "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
                SQLString = SQLString & "from NVInterface "
                SQLString = SQLString & "where Status = '1' "

                Using SQLcmd As New SqlCommand(SQLString, SQLcnt)
                    Using SQLRead As SqlDataReader = SQLcmd.ExecuteReader
                        While SQLRead.Read
                            ' Set on the first row read, so it stays True even if publishing that
                            ' row later fails.
                            bolUpdate = True
                            ' Processes pending window messages so the UI stays responsive while
                            ' many rows are handled.
                            Application.DoEvents()
                            ' A failure only skips this row. The status update below is not
                            ' reached, so the row stays '1' and is retried on the next Transfer,
                            ' and the loop moves on to the next row.
                            Try
                                Using IBcnt As New SqlConnection(strDBConnection)
                                    IBcnt.Open()
                                    SQLString = "select InterfaceID "
                                    SQLString = SQLString & "from NVInfoBoard "
                                    SQLString = SQLString & "where InterfaceID = @InterfaceID "

                                    Using IBcmd As New SqlCommand(SQLString, IBcnt)
                                        IBcmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = SQLRead.Item("InterfaceID").ToString
                                        Using IBRead As SqlDataReader = IBcmd.ExecuteReader
                                            If IBRead.Read Then ' if it already exists, then update, otherwise insert ...
                                                ' The existing board entry for this InterfaceID and
                                                ' RoomID is removed first, so the insert replaces
                                                ' it.
                                                viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(SQLRead.Item("InterfaceID").ToString, SQLRead.Item("RoomID"))
                                                viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(SQLRead, strIFCDoNotShow)
                                            Else
                                                viewMAXInfoboard.viewMAXUpdate.InsertInfoBoard(SQLRead, strIFCDoNotShow)
                                            End If
                                        End Using
                                    End Using

                                    ' IBRead has been disposed by now, which frees IBcnt for this
                                    ' command. Status '0' marks the row as published, and
                                    ' DeleteOld looks for that value.
                                    SQLString = "UPDATE "
                                    SQLString = SQLString & "NVInterface SET "
                                    SQLString = SQLString & "Status = '0' "
                                    SQLString = SQLString & "WHERE InterfaceID = @InterfaceID "

                                    Using Updcmd As New SqlCommand(SQLString, IBcnt)
                                        Updcmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = SQLRead.Item("InterfaceID").ToString
                                        Updcmd.ExecuteNonQuery()
                                    End Using
                                End Using

                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                frmMain.LogMessage("ERROR > " & ex.ToString)
                            End Try
                        End While
                    End Using
                End Using
            End Using

            ' VB's Or evaluates both sides, so DeleteOld runs on every Transfer, even when rows
            ' were published.
            If bolUpdate Or DeleteOld(InterfaceItem) Then frmMain.bolChanged = True


        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses Status as a mark in three steps: every published row ('0') becomes 'D', IDs present in
    ''' InterfaceItem go back to '0', and each row still at 'D' loses its info board entry and its
    ''' NVInterface row. Example: rows A and B at '0' and a collection holding only A leave A at '0'
    ''' and delete B. An empty collection deletes every published row. On an error it logs and
    ''' returns the default False, and rows left at 'D' are picked up by the next sweep.
    ''' </summary>
    Public Shared Function DeleteOld(ByVal InterfaceItem As viewMAXInterfaceCollection) As Boolean
        Dim counter As Integer = 0
        Dim intTot As Integer = 0
        Dim SQLString As String = ""

        Try
            Using SQLcnt As New SqlConnection(strDBConnection)
                SQLcnt.Open()

                'set deleted flag
                SQLString = "UPDATE NVInterface "
                ' Rows still at '1', not yet published, are never touched by this sweep.
                SQLString = SQLString & "set Status = 'D' "
                SQLString = SQLString & "where Status = '0' "
                Using Cmd As New SqlCommand(SQLString, SQLcnt)
                    Cmd.ExecuteNonQuery()
                End Using

                For counter = 0 To InterfaceItem.Count - 1
                    Application.DoEvents()
                    SQLString = "UPDATE NVInterface "
                    SQLString = SQLString & "set Status = '0' "
                    SQLString = SQLString & "where InterfaceID = @InterfaceID and Status = 'D' "
                    Using rcmd As New SqlCommand(SQLString, SQLcnt)
                        ' Sets '0' for the listed ID only where it is marked 'D'; a row still at '1'
                        ' stays queued. Duplicate IDs just repeat the update.
                        rcmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = InterfaceItem.Item(counter).InterfaceID
                        rcmd.ExecuteNonQuery()
                    End Using
                Next

                ' This reader holds SQLcnt open while it runs, which is why Delete opens its own
                ' connection for each row.
                SQLString = "select InterfaceID, RoomID  "
                SQLString = SQLString & "from NVInterface "
                SQLString = SQLString & "where status = 'D' "

                Using rcmd As New SqlCommand(SQLString, SQLcnt)
                    Using RS As SqlDataReader = rcmd.ExecuteReader
                        intTot = 0
                        While RS.Read
                            Application.DoEvents()
                            viewMAXInfoboard.viewMAXUpdate.DeleteInfoBoard(RS("InterfaceID").ToString, RS("RoomID"))
                            ' The board entry is removed first, using the row's RoomID, and then
                            ' the staging row.
                            Delete(RS("InterfaceID").ToString)

                            intTot = intTot + 1
                        End While
                    End Using
                End Using
            End Using

            ' intTot counts the rows deleted, so True means at least one row was removed.
            If intTot > 0 Then
                frmMain.LogMessage("Total old Rows deleted = " & intTot)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("Delete of old Rows failed")
        End Try

    End Function

    ''' <summary>
    ''' Removes every NVInterface row with this InterfaceID, whatever its status. It rethrows after
    ''' logging, so inside DeleteOld the first failure ends the loop and lands in DeleteOld's Catch.
    ''' </summary>
    Private Shared Sub Delete(ByVal InterfaceID As String)
        Dim SQLString As String = ""
        Try
            'delete
            Using SQLcnt As New SqlConnection(strDBConnection)
                SQLcnt.Open()
                SQLString = "delete "
                SQLString = SQLString & "from NVInterface "
                SQLString = SQLString & "where InterfaceID = @InterfaceID "
                Using SQLCmd As New SqlCommand(SQLString, SQLcnt)
                    SQLCmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = InterfaceID
                    SQLCmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the NVRoom ID for this InterfaceID and uses the first row read. It returns 0 when
    ''' no room matches (after logging) and also 0 on an error, because RoomID starts at 0.
    ''' </summary>
    Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer
        Dim RoomID As Integer
        Dim strSQL As String = ""

        Try
            Using Buscnt As New SqlConnection(strDBConnection)
                Buscnt.Open()

                strSQL = "select "
                strSQL = strSQL & "ID "
                strSQL = strSQL & "from NVRoom "
                strSQL = strSQL & "where InterfaceID = @InterfaceID "

                Using SQLcmd As New SqlCommand(strSQL, Buscnt)
                    SQLcmd.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar, 300)).Value = strInterfaceID
                    Using myReader As SqlDataReader = SQLcmd.ExecuteReader
                        If myReader.Read Then 'retrieve RoomID
                            RoomID = myReader.Item("ID")
                        Else
                            frmMain.LogMessage("Room """ & strInterfaceID & """ could not be found - check Room setup")
                            RoomID = 0
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try

        Return RoomID

    End Function

    ''' <summary>
    ''' VB treats Nothing and "" as equal in this comparison, so both give "". Any other value is
    ''' returned trimmed; for example "  note " becomes "note".
    ''' </summary>
    Private Shared Function PrepareStr(ByVal strValue As String) As String
        Try
            If strValue = Nothing Then
                Return ""
            Else
                Return strValue.Trim
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
