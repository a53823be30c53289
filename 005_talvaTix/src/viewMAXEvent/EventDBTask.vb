' Keeps upload tasks (NVFTPUpload rows) for display terminals in step with the SQL Server
' database: it deletes them, recomputes their status codes, ends manual screens and builds
' follow-up rows. Each routine opens its own connection from the connection string it is given, so
' routines can call one another while a reader is still open. Each routine catches its own
' exceptions. Most write them to the console and to viewMAXLog, while GetPreviousEventTask,
' CheckTasksForSameEnding and CreateAlias show a message box, so callers get default results
' (False, 0, "N") instead of an exception. ManualTaskEnding drives a chain: GetPreviousEventTask,
' which relies on CheckTasksForSameEnding, then either CreateAlias or a DefaultScreen.
Option Strict Off
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports talvaTix.viewMAXScreen

Namespace viewMAXEvent

    ''' <summary>
    ''' All members are Shared, and every method takes the module name and connection string as
    ''' arguments, so callers pass them on each call.
    ''' </summary>
    Public Class EventDBTask

        Private Shared strDBConnection As String

        '   Used to delete an event image
        Public Shared Sub DeleteEvent(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intInfoID As Integer)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    '   Sets the NVRoom as Changed
                    strSQL = "update "
                    strSQL = strSQL & "NVRoom "
                    strSQL = strSQL & "set Changed = 1 "
                    strSQL = strSQL & "from NVRoom "
                    strSQL = strSQL & "inner join NVInfoboard "
                    strSQL = strSQL & "on NVRoom.ID = NVInfoBoard.NVRoomID "
                    strSQL = strSQL & "where NVInfoboard.ID = " & intInfoID & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        ' This connection is disposed before DeleteUploadTasks opens its own.
                        ' Errors raised in there are caught and logged inside DeleteUploadTasks,
                        ' so this method still returns normally.
                        command.ExecuteNonQuery()
                    End Using
                End Using

                ' deletes the interface, upload tasks, images and the info board
                Call DeleteUploadTasks(viewMAXModule, strDBConnection, intInfoID)


            Catch excp As Exception
                ' Errors are only printed and logged; the caller gets no signal that the update or
                ' deletions failed.
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Clears an info board's upload tasks and images but leaves its NVInfoBoard row and its
        ''' NVInterface row in place, unlike the full removal in DeleteUploadTasks.
        ''' </summary>
        Public Shared Sub DeleteOldScreens(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intinfoID As Integer)
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "delete from NVFTPUpload where NVInfoBoardID = " & intinfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using

                    strSQL = "delete from NVImages where NVInfoBoardID = " & intinfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Removes everything attached to one info board and then the board itself, as four
        ''' separate statements with no transaction, so a failure partway through keeps the
        ''' deletions that already ran.
        ''' </summary>
        Private Shared Sub DeleteUploadTasks(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intInfoID As Integer)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    ' NVInterface goes first because its rows are found through
                    ' NVInfoBoard.InterfaceID; once the info board row is deleted at the end, this
                    ' join would match nothing.
                    strSQL = "delete NVInterface "
                    strSQL = strSQL & "from NVInterface, NVInfoBoard "
                    strSQL = strSQL & "where NVInterface.InterfaceID = NVInfoBoard.InterfaceID "
                    strSQL = strSQL & "and NVInfoboard.ID = " & intInfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using

                    strSQL = "DELETE FROM NVFTPUpload WHERE NVInfoBoardID = " & intInfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using

                    strSQL = "DELETE FROM NVImages WHERE NVInfoBoardID = " & intInfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using

                    ' The info board row is deleted last, after every row that was located through
                    ' its ID.
                    strSQL = "DELETE FROM NVInfoBoard WHERE ID = " & intInfoID
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        Public Shared Function CheckTaskForPause(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intUploadID As Integer) As Boolean
            ' Starts as False, so an exception, a missing row or a non-matching type all give
            ' False.
            CheckTaskForPause = False
            Try
                Dim strSQL As String

                '   Access to viewMAX database 
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    ' Returns the upload's ID only when it is one of the five screen types listed
                    ' below and the terminal schedule window that contains its start time has
                    ' Status 0.
                    strSQL = "select t1.ID UploadID "
                    strSQL = strSQL & "from NVFTPUpload t1 "
                    strSQL = strSQL & "where t1.ID = " & intUploadID & " "
                    strSQL = strSQL & "and ("
                    strSQL = strSQL & "Type = " & viewMAXDrawing.ImageType.vmScreen & " "
                    strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmDefaultScreen & " "
                    strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicScreen & " "
                    strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicMultiScreen & " "
                    strSQL = strSQL & "or Type = " & viewMAXDrawing.ImageType.vmPublicDefaultScreen & ""
                    strSQL = strSQL & ") "
                    ' The subquery must yield one row. If no schedule window covers the start, it
                    ' yields NULL, the comparison is not true and no row comes back (False). If
                    ' two windows overlap the start, SQL Server raises an error, which is caught,
                    ' and the result is also False.
                    strSQL = strSQL & "and (select Status from NVTerminalSchedule where t1.DateTime_from between NVTerminalSchedule.DateTime_from and NVTerminalSchedule.DateTime_To) = 0"

                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        ' ExecuteScalar gives Nothing when the query returns no row. For example,
                        ' upload 42 of a screen type starting at 10:30 inside a 10:00–11:00 window
                        ' with Status 0 returns 42, giving True; the same window with Status 1
                        ' returns no row, giving False.
                        If command.ExecuteScalar IsNot Nothing Then
                            CheckTaskForPause = True
                        End If
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Sets 'PA' on this terminal's tasks whose start is not after now, except those in 'EX' or
        ''' 'S'.
        ''' </summary>
        Public Shared Sub PauseAllTasks(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "select ID "
                    strSQL = strSQL & "from NVFTPUpload "
                    strSQL = strSQL & "where NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and DateTime_From <= getdate() "
                    strSQL = strSQL & "and Status <> 'EX' "
                    ' SQL Server ignores trailing spaces when comparing strings, so 'S ' here also
                    ' excludes rows stored as 'S'.
                    strSQL = strSQL & "and Status <> 'S ' "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = command.ExecuteReader()
                            Do While dr.Read
                                ' Each row is updated by SetStatus on a separate connection, which
                                ' keeps the update from clashing with this open reader.
                                Call SetStatus(viewMAXModule, strDBConnection, dr("ID"), "PA")
                            Loop
                        End Using
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Recomputes statuses for one terminal in two passes: tasks that have already started, and
        ''' then tasks that start later.
        ''' </summary>
        Public Shared Sub TaskStatus(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    'sets status 'N' for the last started task, 'EX' for the earlier ones
                    strSQL = "select ID, CONVERT(varchar,DateTime_From,108) StartTime "
                    strSQL = strSQL & "from NVFTPUpload "
                    strSQL = strSQL & "where NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and DateTime_From <= getdate() "
                    ' Newest start first, so the first row read is the most recently started task.
                    ' For example, with starts at 08:00, 09:00 and 10:00 and the time now 10:15,
                    ' the 10:00 task gets "N " and the other two get the status set in the loop
                    ' below.
                    strSQL = strSQL & "order by DateTime_From desc "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = command.ExecuteReader()
                            ' If the terminal has no started task, nothing is read and this pass
                            ' changes nothing.
                            If dr.Read Then
                                Call SetStatus(viewMAXModule, strDBConnection, dr("ID"), "N ")
                            End If

                            Do While dr.Read
                                Call SetStatus(viewMAXModule, strDBConnection, dr("ID"), "EX ")
                            Loop
                        End Using
                    End Using

                    'sets status 'PA' for future tasks that have to be paused, 'N' for the others
                    strSQL = "select ID "
                    strSQL = strSQL & "from NVFTPUpload "
                    strSQL = strSQL & "where NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and DateTime_From > getdate() "
                    strSQL = strSQL & "order by DateTime_From desc "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = command.ExecuteReader()
                            Do While dr.Read
                                ' CheckTaskForPause returns False for any type outside its five
                                ' screen types, so those future tasks always get "N ". It opens
                                ' its own connection for each row.
                                If CheckTaskForPause(viewMAXModule, strDBConnection, dr("ID")) Then
                                    Call SetStatus(viewMAXModule, strDBConnection, dr("ID"), "PA ")
                                Else
                                    Call SetStatus(viewMAXModule, strDBConnection, dr("ID"), "N ")
                                End If
                            Loop
                        End Using
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Overwrites the status of one upload row. An ID that matches no row updates nothing and
        ''' raises no error.
        ''' </summary>
        Public Shared Sub SetStatus(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intUploadID As Integer, ByVal strStatus As String)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    '   Sets NVFTPUpload status
                    strSQL = "update NVFTPUpload set "
                    strSQL = strSQL & "status = @Status "
                    strSQL = strSQL & "where ID = " & intUploadID & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        ' If() turns a Nothing status into an empty string, so the parameter never
                        ' carries a null value.
                        command.Parameters.Add(New SqlParameter("@Status", SqlDbType.VarChar)).Value = If(strStatus, "")
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        Private Shared Sub xCheckTerminalSchedule(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intUploadID As Integer)
            Try

                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    '   Sets NVFTPUpload status
                    strSQL = "update t1 "
                    strSQL = strSQL & "set "
                    strSQL = strSQL & "t1.Status = @Status "
                    strSQL = strSQL & "from NVFTPUpload as t1 "

                    '    Updates Uploads depending on the Monitor's Status setting
                    strSQL = strSQL & "inner join NVTerminalSchedule as t2 "
                    strSQL = strSQL & "on Convert(varchar,t1.DateTime_From,113) between Convert(varchar,t2.DateTime_From,113) and Convert(varchar,t2.DateTime_To,113)"

                    strSQL = strSQL & "where t1.ID = " & intUploadID & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        With command
                            .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "PA"
                        End With
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' The statement has no WHERE clause, so BigDisplayUpdated is set on every NVConfig row.
        ''' </summary>
        Public Shared Sub SetPDUdateFlag(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intValue As Integer)
            Try
                Dim strSQL As String

                '   Access to the viewMAX database
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "update "
                    strSQL = strSQL & "NVConfig set "
                    strSQL = strSQL & "BigDisplayUpdated = " & intValue & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' For each manual screen task (single or multi) on the terminal that has an end time,
        ''' decides what follows it: an alias of the task that ran before it, a default screen, or
        ''' nothing.
        ''' </summary>
        Public Shared Sub ManualTaskEnding(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal bolLicenseValid As Boolean, ByVal intTerminalID As Integer, ByVal intQuality As Integer, ByVal intBrightness As Integer, ByVal dblDefaultStartTime As Double, ByVal dblDefaultEndTime As Double)
            ' -1 is the "do nothing" value that GetPreviousEventTask also returns. Each row
            ' overwrites it.
            Dim intPreviousTaskID As Integer = -1
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "select  "
                    strSQL = strSQL & "NVFTPUpload.ID UploadID, DateTime_To, RecurrentDay, StatusLEDColor, StatusLEDLevel, "
                    strSQL = strSQL & "NVTerminal.ID TerminalID, Protocol, Rotate "
                    strSQL = strSQL & "from NVFTPUpload  "
                    strSQL = strSQL & "inner join  NVTerminal  "
                    strSQL = strSQL & "on NVFTPUpload.NVTerminalID = NVTerminal.ID "
                    strSQL = strSQL & "where NVFTPUpload.NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and (NVFTPUpload.Type = " & viewMAXDrawing.ImageType.vmManualScreen & " "
                    strSQL = strSQL & "or NVFTPUpload.Type = " & viewMAXDrawing.ImageType.vmManualMultiScreen & ") "
                    Using Command As New SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = Command.ExecuteReader()
                            Do While dr.Read
                                ' Tasks without an end time are skipped, because both follow-up
                                ' paths are placed at DateTime_To.
                                If Not IsDBNull(dr("DateTime_To")) Then
                                    '   Get previous event
                                    intPreviousTaskID = GetPreviousEventTask(viewMAXModule, strDBConnection, dr("UploadID"))
                                    ' -1 means an earlier task was found but it started before
                                    ' today or shares its end time with another task, so no
                                    ' follow-up is created.
                                    If Not intPreviousTaskID = -1 Then
                                        ' A positive ID is the earlier task to resume: CreateAlias
                                        ' copies it and schedules the copy at this manual task's
                                        ' end.
                                        If Not intPreviousTaskID = 0 Then
                                            '   Create Alias
                                            Call CreateAlias(viewMAXModule, strDBConnection, intPreviousTaskID, dr("UploadID"), dr("RecurrentDay").ToString)
                                        Else
                                            ' Zero means no earlier task exists, or the lookup
                                            ' failed and left its default of 0. A default screen
                                            ' is then built from this manual row's terminal
                                            ' columns and the passed quality, brightness and
                                            ' default times.
                                            Dim p As New viewMAXScreen.DefaultScreen(bolLicenseValid, dr("UploadID"), intTerminalID, viewMAXDrawing.ImageType.vmManualDefaultScreen, dr("Protocol"), 0, dr("DateTime_To"), dr("RecurrentDay").ToString, dr("Rotate"), intQuality, intBrightness, dblDefaultStartTime, dblDefaultEndTime, dr("StatusLEDColor"), dr("StatusLEDLevel"), viewMAXModule, strDBConnection)
                                            viewMAXScreen.DefaultScreen.Create(viewMAXModule)
                                            p = Nothing
                                        End If
                                    End If
                                End If
                            Loop
                        End Using
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Finds, on the same terminal, the other task with the latest start that begins before
        ''' this task's end. Example: task 7 runs from 14:00 to 15:00 today, task 5 starts at 13:00
        ''' today and task 3 at 09:00. Task 5 is picked; it is returned if no other task shares the
        ''' end time, or -1 if it had started on an earlier day.
        ''' </summary>
        Public Shared Function GetPreviousEventTask(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intUploadID As Integer) As Integer
            GetPreviousEventTask = 0
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "select "
                    strSQL = strSQL & "NVFTPUpload.ID UploadID, NVFTPUpload.DateTime_From UploadStartTime, NVFTPUpload.DateTime_To UploadEndTime "
                    strSQL = strSQL & "from NVFTPUpload  "
                    strSQL = strSQL & "where NVFTPUpload.NVTerminalID = "
                    strSQL = strSQL & "("
                    strSQL = strSQL & "select NVTerminalID from NVFTPUpload where ID = " & intUploadID
                    strSQL = strSQL & ") "
                    strSQL = strSQL & "and NVFTPUpload.DateTime_From < "
                    strSQL = strSQL & "("
                    strSQL = strSQL & "select DateTime_To from NVFTPUpload where ID = " & intUploadID
                    strSQL = strSQL & ") "
                    strSQL = strSQL & "and NVFTPUpload.ID <> " & intUploadID & " "
                    strSQL = strSQL & "order by NVFTPUpload.DateTime_From desc "
                    Using Command As New SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = Command.ExecuteReader()
                            If dr.Read Then
                                ' VB's Or evaluates both sides, so CheckTasksForSameEnding runs
                                ' even when the date test is already true.
                                If CDate(dr("UploadStartTime")).Date < Now.Date Or _
                                CheckTasksForSameEnding(viewMAXModule, strDBConnection, intUploadID, dr("UploadID")) Then
                                    GetPreviousEventTask = -1
                                Else
                                    GetPreviousEventTask = dr("UploadID")
                                End If
                            Else
                                ' No earlier task on the terminal, so the caller builds a default
                                ' screen.
                                GetPreviousEventTask = 0
                            End If
                        End Using
                    End Using
                End Using
            Catch excp As Exception
                Console.WriteLine(excp.ToString)
                ' Errors are shown in a message box rather than logged, and the result stays 0.
                MsgBox(excp.Message, MsgBoxStyle.Critical, "General Error")
            End Try
        End Function

        ''' <summary>
        ''' Returns "EX" when the terminal has a task that started today, before now and after
        ''' datStart; otherwise "N".
        ''' </summary>
        Public Shared Function CheckForExpiration(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer, ByVal datStart As DateTime) As String
            Dim strSQL As String = ""
            Try
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    strSQL = "select "
                    strSQL = strSQL & "ID "
                    strSQL = strSQL & "from NVFTPUpload "
                    strSQL = strSQL & "where NVTerminalID = " & intTerminalID.ToString & " "
                    ' Style 104 renders only the date as dd.mm.yyyy, so this line compares
                    ' calendar days.
                    strSQL = strSQL & "and CONVERT(varchar,NVFTPUpload.DateTime_From,104) = CONVERT(varchar,getdate(),104) "
                    ' Style 120 renders yyyy-mm-dd hh:mi:ss, whose text order matches time order,
                    ' so these string comparisons act as datetime comparisons to the second.
                    strSQL = strSQL & "and CONVERT(varchar,DateTime_From,120) < CONVERT(varchar,getdate(),120) "
                    ' datStart is formatted in the same layout so the text comparison lines up.
                    ' With datStart at 09:00, a task started at 09:30 today and the time now
                    ' 10:00, the result is "EX". A task that started at 08:30 does not qualify.
                    strSQL = strSQL & "and CONVERT(varchar,DateTime_From,120) > '" & Format(datStart, "yyyy-MM-dd HH:mm:ss") & "' "

                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        Using dr As SqlClient.SqlDataReader = command.ExecuteReader()
                            If dr.Read Then
                                Return "EX"
                            Else
                                dr.Close()
                            End If
                        End Using
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
            ' Reached when no row matched or an error was caught.
            Return "N"
        End Function

        ''' <summary>
        ''' True when any upload other than intPreviousTaskID belongs to an info board whose
        ''' DateTime_To equals the DateTime_To of upload intUploadID.
        ''' </summary>
        Public Shared Function CheckTasksForSameEnding(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intUploadID As Integer, ByVal intPreviousTaskID As Integer) As Boolean
            CheckTasksForSameEnding = False
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()
                    strSQL = "select "
                    strSQL = strSQL & "NVFTPUpload.ID "
                    strSQL = strSQL & "from NVFTPUpload  "
                    strSQL = strSQL & "inner join NVInfoboard  "
                    strSQL = strSQL & "on NVFTPUpload.NVInfoboardID = NVInfoboard.ID  "
                    strSQL = strSQL & "where NVFTPUpload.ID <> " & intPreviousTaskID & " "
                    strSQL = strSQL & "and NVInfoBoard.DateTime_To = "
                    strSQL = strSQL & "("
                    strSQL = strSQL & "select DateTime_To from NVFTPUpload where ID = " & intUploadID
                    strSQL = strSQL & ") "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        ' Any returned row counts as a match; on an exception the result stays
                        ' False.
                        If command.ExecuteScalar IsNot Nothing Then
                            CheckTasksForSameEnding = True
                        End If
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)
                MsgBox(excp.Message, MsgBoxStyle.Critical, "General Error")
            End Try
        End Function

        ''' <summary>
        ''' Copies task intOriginalTaskID into a new NVFTPUpload row, then rewrites the copy into a
        ''' paused follow-up of intParentID. Returns the new ID, or 0 if the copy or the lookup
        ''' fails.
        ''' </summary>
        Public Shared Function CreateAlias(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intOriginalTaskID As Integer, ByVal intParentID As Integer, ByVal strRecurrentDays As String) As Integer
            CreateAlias = 0
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()
                    strSQL = "insert into NVFTPUpload ("
                    strSQL = strSQL & "DateTime_From, NVTerminalID, TerminalType, NVRoomID, NVInfoBoardID, Status, Note, "
                    strSQL = strSQL & "Counter, Type, NVSequenceID, NVImageID, NVRemoteControlID, ParameterXML, ParentID, "
                    strSQL = strSQL & "RecurrentDay, NVMovieID, Exported, LastExecuted, URLs, NVTerminalScheduleID, DateTime_To "
                    strSQL = strSQL & ") "
                    strSQL = strSQL & "select  "
                    strSQL = strSQL & "DateTime_From, NVTerminalID, TerminalType, NVRoomID, NVInfoBoardID, Status, Note, "
                    strSQL = strSQL & "Counter, Type, NVSequenceID, NVImageID, NVRemoteControlID, ParameterXML, ParentID, "
                    strSQL = strSQL & "RecurrentDay, NVMovieID, Exported, LastExecuted, URLs, NVTerminalScheduleID, DateTime_To "
                    strSQL = strSQL & "from NVFTPUpload where ID = " & intOriginalTaskID & "; "
                    ' @@IDENTITY returns the last identity value made in this session, including
                    ' any made by triggers that run on the insert. If the original ID does not
                    ' exist, no row is inserted and nothing is returned, which Option Strict Off
                    ' turns into 0.
                    strSQL = strSQL & "select ID from NVFTPUpload where ID = @@IDENTITY "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        CreateAlias = command.ExecuteScalar
                    End Using

                    strSQL = "update NVFTPUpload set "
                    strSQL = strSQL & "Type = 99, "
                    strSQL = strSQL & "Status = 'PA', "
                    strSQL = strSQL & "Counter = 0, "
                    strSQL = strSQL & "ParentID = " & intParentID & ", "
                    strSQL = strSQL & "RecurrentDay = @RecurrentDay, "
                    strSQL = strSQL & "DateTime_From = "
                    strSQL = strSQL & "("
                    ' The copy starts when the parent ends. For example, with parent manual task 7
                    ' ending at 15:00 and original task 5, the new row is task 5's data with
                    ' DateTime_From 15:00, Type 99, Status 'PA', Counter 0 and ParentID 7.
                    strSQL = strSQL & "select DateTime_To from NVFTPUpload where ID = " & intParentID
                    strSQL = strSQL & ") "
                    strSQL = strSQL & "where ID = " & CreateAlias & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        ' The recurring days come from the parent row and are passed as a
                        ' parameter; Nothing becomes an empty string.
                        command.Parameters.Add(New SqlParameter("@RecurrentDay", SqlDbType.VarChar)).Value = If(strRecurrentDays, "")
                        command.ExecuteScalar()
                    End Using
                End Using

            Catch excp As Exception
                Console.WriteLine(excp.ToString)
                MsgBox(excp.Message, MsgBoxStyle.Critical, "General Error")
            End Try
        End Function

        ''' <summary>
        ''' Removes a terminal's generated follow-ups: the images of its manual default screens
        ''' first, then the alias and manual default screen upload rows.
        ''' </summary>
        Public Shared Sub DeleteEndScreens(ByVal viewMAXModule As String, ByVal strDBConnection As String, ByVal intTerminalID As Integer)
            Try
                Dim strSQL As String

                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()

                    ' Images are deleted before the upload rows because they are found through
                    ' NVFTPUpload.NVImageID, and the second statement deletes those rows.
                    strSQL = "delete NVImages "
                    strSQL = strSQL & "from NVImages "
                    strSQL = strSQL & "inner join NVFTPUpload "
                    strSQL = strSQL & "on NVImages.ID = NVFTPUpload.NVImageID "
                    strSQL = strSQL & "where NVFTPUpload.NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and NVFTPUpload.Type = " & viewMAXDrawing.ImageType.vmManualDefaultScreen & " "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using

                    strSQL = "delete "
                    strSQL = strSQL & "from NVFTPUpload "
                    strSQL = strSQL & "where NVTerminalID = " & intTerminalID & " "
                    strSQL = strSQL & "and (NVFTPUpload.Type = " & viewMAXDrawing.ImageType.vmAlias & " "
                    strSQL = strSQL & "or NVFTPUpload.Type = " & viewMAXDrawing.ImageType.vmManualDefaultScreen & ") "
                    Using command As New SqlClient.SqlCommand(strSQL, cn)
                        command.ExecuteNonQuery()
                    End Using
                End Using

            Catch excp As Exception
                ' As elsewhere, a failure in either statement is only logged. The image deletion
                ' is not rolled back if the second statement fails.
                Console.WriteLine(excp.ToString)

                '   Save the error message to log table
                viewMAXLog.WriteToLog(viewMAXModule, strDBConnection, "ERROR > " & excp.ToString)
            End Try
        End Sub
    End Class
End Namespace
