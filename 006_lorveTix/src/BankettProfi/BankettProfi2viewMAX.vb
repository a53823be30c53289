' Keeps the NVInterface table in step with incoming interface items and passes pending rows on to
' the info board. Validate screens an item, and Insert or Update writes it with Status '1'.
' Transfer later reads every Status '1' row, replaces or creates its info board entry through
' viewMAXUpdate, and marks the row '0'. Transfer then always calls DeleteOld, which uses a
' temporary 'D' status to find transferred rows whose InterfaceID is absent from the current
' collection and removes them from both the info board and NVInterface. Each method opens its own
' connection from the shared connection string, and only Delete rethrows its errors.
Imports lorveTix.viewMAXInfoboard
Imports lorveTix.viewMAXInterface
Imports System.Data.SqlClient

Namespace BankettProfi

Public Class BankettProfi2viewMAX

    ''' <summary>
    ''' Set from frmMain once, when the class is first used, so a later change on frmMain is not
    ''' seen here.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection

    Public Sub New()
    End Sub

    'Validate
    Public Shared Function Validate(ByVal InterfaceItem As viewMAXInterfaceItems) As Boolean
        ' Any exception, such as CInt failing on a non-numeric InterfaceID, makes the item invalid
        ' without writing a log entry.
        Try
            'Check if all required fields have been filled in
            If CInt(InterfaceItem.InterfaceID) < 1 Then
                ' IDs of zero or below are rejected before the dates are looked at.
                frmMain.LogMessage("Validation Fail for InterfaceID: " & InterfaceItem.InterfaceID & " ... Invalid EventID")
                Return False
            Else
                'check date
                If InterfaceItem.DateTimeFrom < Now.AddDays(1) And InterfaceItem.DateTimeTo > Now Then
                    'return true if validated
                    Return True
                Else
                    ' Reached when the item has already ended or starts a day or more from now.
                    ' For example, at noon an item starting tomorrow at 11:00 passes, while one
                    ' starting tomorrow at 13:00 fails.
                    frmMain.LogMessage("Validation Fail for InterfaceID: " & InterfaceItem.InterfaceID & " ... Check Date")
                    Return False
                End If
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    'New
    Public Shared Sub Insert(ByVal InterfaceItem As viewMAXInterfaceItems)
        Dim strSQL As String = ""
        'Connect to DB
        Try
            Using conNew As New SqlConnection(strDBConnection)
                conNew.Open()

                'Insert new rows into DB
                strSQL = "INSERT "
                strSQL &= "NVInterface ( "
                strSQL &= "InterfaceID, CCMID, DateCreated, DateTimeFrom, DateTimeTo, RoomID, RoomName, "
                strSQL &= "CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash ) "
                strSQL &= "VALUES ( "
                strSQL &= "@InterfaceID, @CCMID, @DateCreated, @DateTimeFrom, @DateTimeTo, @RoomID, @RoomName, "
                strSQL &= "@CustomerName, @DisplayText, @Notes1, @Notes2, @Notes3, @Status, @MD5Hash )"

                Using comNew As New SqlCommand(strSQL, conNew)
                    With comNew
                        ' CInt throws on a non-numeric InterfaceID, and the Catch below then logs
                        ' the error instead of inserting.
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                        ' CCMID is always written as 0 here.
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
                        ' Status '1' marks the row as not yet transferred, and Transfer selects
                        ' exactly these rows.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                    End With
                    comNew.ExecuteNonQuery()
                End Using
            End Using
            ' Only reached when ExecuteNonQuery did not throw.
            frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID.ToString & " ... XML Insert OK")
        Catch ex As Exception
            ' Any failure is logged and not rethrown, so the caller gets no sign that the insert
            ' did not happen.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("Insert failed for EventID: " & InterfaceItem.InterfaceID.ToString & ", ERROR > " & ex.ToString)
        End Try

    End Sub

    'Update
    Public Shared Sub Update(ByVal InterfaceItem As viewMAXInterfaceItems)
        Dim strSQL As String = ""
        'Connect to DB
        Try
            Using conUpdate As New SqlConnection(strDBConnection)
                conUpdate.Open()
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
                ' Matches on InterfaceID only. If no row has that ID, nothing changes and the
                ' success message below is still logged.
                strSQL &= "WHERE InterfaceID = @InterfaceID"
                Using comUpdate As New SqlCommand(strSQL, conUpdate)
                    With comUpdate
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
                        ' Resetting Status to '1' makes Transfer pick the changed row up again,
                        ' even if it had already been transferred.
                        .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "1"
                        .Parameters.Add(New SqlParameter("@MD5Hash", SqlDbType.VarChar, 32)).Value = InterfaceItem.MD5Hash
                        .Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.Int)).Value = CInt(InterfaceItem.InterfaceID)
                    End With
                    comUpdate.ExecuteNonQuery()
                End Using
            End Using
            frmMain.LogMessage("InterfaceID: " & InterfaceItem.InterfaceID & " ... XML Update OK")
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Unlike Insert, only ex.Message is logged here, not the full exception text.
            frmMain.LogMessage("Update failed for EventID: " & InterfaceItem.InterfaceID & ", Error Message-> " & ex.Message)
        End Try
    End Sub

    ' Transfer Cues
    Public Shared Sub Transfer(ByVal InterfaceItem As viewMAXInterfaceCollection, ByVal strIFCDoNotShow As String)
        ' Set as soon as one pending row is read, so any Status '1' row counts as a change even if
        ' its own work fails later.
        Dim bIsNew As Boolean = False
        Dim strSQL As String = ""
        Try
            Using conNew As New SqlConnection(strDBConnection)
                conNew.Open()
                ' Only rows with Status '1', as written by Insert and Update, are picked up for
                ' transfer.
                strSQL = "select "
                strSQL &= "InterfaceID, CCMID, RoomID, DateCreated, DateTimeFrom, DateTimeTo, RoomName, "
                strSQL &= "PublishingType, CustomerName, DisplayText, Notes1, Notes2, Notes3, Status, MD5Hash "
                strSQL &= "from NVInterface "
                strSQL &= "where Status = '1' "

                Using comNew As New SqlCommand(strSQL, conNew)
                    Using rdrNew As SqlDataReader = comNew.ExecuteReader
                        While rdrNew.Read
                            bIsNew = True
                            ' Keeps the WinForms message loop running while this loop works
                            ' through the rows.
                            Application.DoEvents()
                            Dim comInner As SqlCommand
                            ' A second connection is needed because conNew stays busy serving
                            ' rdrNew until the outer loop ends.
                            Dim conInner As New SqlConnection
                            comInner = Nothing
                            Dim rdrInner As SqlDataReader = Nothing
                            Try
                                conInner.ConnectionString = strDBConnection
                                conInner.Open()
                                'Check that Infoboard entry exists in DB
                                strSQL = "select InterfaceID "
                                strSQL &= "from NVInfoBoard "
                                strSQL &= "where InterfaceID = @InterfaceID "
                                comInner = New SqlCommand(strSQL, conInner)
                                ' Unlike Insert, which sends the ID as an Int, this comparison
                                ' sends it as a VarChar string.
                                comInner.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = rdrNew.Item("InterfaceID").ToString
                                rdrInner = comInner.ExecuteReader

                                ' An existing info board entry is deleted and created again with
                                ' strIFCDoNotShow, while a new entry is created with an empty
                                ' string in its place.
                                If rdrInner.Read Then
                                    viewMAXUpdate.DeleteInfoBoard(rdrNew.Item("InterfaceID").ToString, CType(rdrNew.Item("RoomID"), Int32))
                                    viewMAXUpdate.InsertInfoBoard(rdrNew, strIFCDoNotShow)
                                Else
                                    viewMAXUpdate.InsertInfoBoard(rdrNew, "")
                                End If
                                rdrInner.Close()
                                comInner.Dispose()

                                'Begin update object to set Status = '0'
                                strSQL = "UPDATE "
                                ' The row is marked '0' only after the info board work has
                                ' succeeded. A failed row therefore keeps Status '1' and is tried
                                ' again on the next Transfer.
                                strSQL &= "NVInterface SET "
                                strSQL &= "Status = '0' "
                                strSQL &= "where InterfaceID = @InterfaceID "
                                comInner = New SqlCommand(strSQL, conInner)
                                comInner.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = rdrNew.Item("InterfaceID").ToString
                                comInner.ExecuteNonQuery()
                                comInner.Dispose()

                            Catch ex As Exception
                                ' Errors are handled per row: they are logged and the loop goes on
                                ' to the next pending row.
                                Console.WriteLine(ex.ToString)
                                frmMain.LogMessage("ERROR > " & ex.ToString)
                            Finally
                                ' Runs on both success and failure, so the reader, the command and
                                ' the inner connection are released on every pass of the loop.
                                If Not rdrInner Is Nothing Then
                                    If Not rdrInner.IsClosed Then rdrInner.Close()
                                End If

                                If Not comInner Is Nothing Then comInner.Dispose()

                                If Not conNew Is Nothing Then
                                    If conInner.State <> ConnectionState.Closed Then conInner.Close()
                                    conInner.Dispose()
                                End If
                            End Try
                        End While
                        rdrNew.Close()
                    End Using
                End Using
            End Using

            ' VB's Or evaluates both sides, so DeleteOld runs on every Transfer even when bIsNew
            ' is already True. bolChanged is raised when rows were transferred or removed.
            If bIsNew Or DeleteOld(InterfaceItem) Then
                frmMain.bolChanged = True
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes transferred rows whose InterfaceID no longer appears in the collection, together
    ''' with their info board entries, and returns True when at least one row was removed.
    ''' </summary>
    Public Shared Function DeleteOld(ByVal InterfaceItem As viewMAXInterfaceCollection) As Boolean
        Dim I As Int32
        Dim TotalDeleted As Int32
        Dim strSQL As String = ""
        Try
            Using conNew As New SqlConnection(strDBConnection)
                conNew.Open()
                ' Step one marks every transferred row as provisionally deleted.
                strSQL = "UPDATE NVInterface "
                strSQL &= "set Status = 'D' "
                strSQL &= "where Status = '0' "
                Using comNew As New SqlCommand(strSQL, conNew)
                    comNew.ExecuteNonQuery()
                End Using

                ' Step two restores to '0' each row still present in the collection. Only rows now
                ' at 'D' are touched, so pending '1' rows stay as they are, and with an empty
                ' collection every transferred row ends up removed.
                For I = 0 To InterfaceItem.Count - 1
                    Application.DoEvents()
                    strSQL = "UPDATE NVInterface "
                    strSQL &= "set Status = '0' "
                    strSQL &= "where InterfaceID = @InterfaceID "
                    strSQL &= "and Status = 'D' "
                    Using comNew As New SqlCommand(strSQL, conNew)
                        comNew.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = CStr(InterfaceItem.Item(I).InterfaceID)
                        comNew.ExecuteNonQuery()
                    End Using
                Next

                ' What is still 'D' is the set of transferred rows missing from the collection.
                ' For example, with A and B at '0', C at '1' and only A in the collection, A goes
                ' 0 to D to 0, B stays D and is deleted, C is left alone, and the method returns
                ' True.
                strSQL = "select InterfaceID, RoomID  "
                strSQL &= "from NVInterface "
                strSQL &= "where status = 'D' "

                Using comNew As New SqlCommand(strSQL, conNew)
                    Using rdrNew As SqlDataReader = comNew.ExecuteReader
                        TotalDeleted = 0
                        While rdrNew.Read
                            Application.DoEvents()
                            viewMAXUpdate.DeleteInfoBoard(rdrNew.Item("InterfaceID").ToString, CInt(rdrNew.Item("RoomID")))
                            ' Delete uses its own connection while rdrNew still holds conNew.
                            ' Because Delete rethrows, a failure ends this loop and the outer
                            ' Catch logs it.
                            Delete(rdrNew.Item("InterfaceID").ToString)
                            TotalDeleted = TotalDeleted + 1
                        End While
                        rdrNew.Close()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
        ' TotalDeleted is declared outside the Try, so after an error the rows removed so far
        ' still decide the result.
        If TotalDeleted > 0 Then
            frmMain.LogMessage("Total old Rows deleted = " & CStr(TotalDeleted))
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Removes the NVInterface row with the given ID. Errors are logged and then rethrown so that
    ''' DeleteOld stops at the first failure.
    ''' </summary>
    Private Shared Sub Delete(ByVal InterfaceID As String)
        Dim strSQL As String = ""
        Try
            Using conNew As New SqlConnection(strDBConnection)
                conNew.Open()
                strSQL = "delete "
                strSQL &= "from NVInterface "
                strSQL &= "where InterfaceID = @InterfaceID "
                Using comNew As New SqlCommand(strSQL, conNew)
                    comNew.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = InterfaceID
                    comNew.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the ID of the NVRoom row whose InterfaceID matches. It returns that ID, 0 when no
    ''' room matches (with a log entry), or -1 when the query throws.
    ''' </summary>
    Private Shared Function GetRoomID(ByVal strInterfaceID As String) As Integer
        Dim intRoomID As Integer = -1
        Dim strSQL As String = ""
        Try
            Using conNew As New SqlConnection(strDBConnection)
                conNew.Open()
                strSQL = "select "
                strSQL &= "ID "
                strSQL &= "from NVRoom "
                strSQL &= "where InterfaceID = @InterfaceID "
                Using comNew As New SqlCommand(strSQL, conNew)
                    comNew.Parameters.Add(New SqlParameter("@InterfaceID", SqlDbType.VarChar)).Value = strInterfaceID
                    Using rdrNew As SqlDataReader = comNew.ExecuteReader
                        If rdrNew.Read Then
                            ' Only the first matching row is read, so any further rooms with the
                            ' same InterfaceID are ignored.
                            intRoomID = CType(rdrNew("ID"), Int32)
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

End Class

End Namespace
