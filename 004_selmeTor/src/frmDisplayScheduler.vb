Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient

Public Class frmDisplayScheduler

    ''' <summary>
    ''' Only the exact string "Update" selects the update path, and any other value is treated as
    ''' Add.
    ''' </summary>
    Public Mode As String = "Add"
    ''' <summary>
    ''' This is the NVTerminalSchedule row key. It is used in the WHERE clause of the load, update
    ''' and delete statements, and it stays 0 for a new period.
    ''' </summary>
    Public intScheduleID As Integer = 0
    ''' <summary>
    ''' In Update mode this is overwritten from the loaded row. In Add mode the caller must set it
    ''' before Save, because the insert writes it as NVTerminalID.
    ''' </summary>
    Public intTerminalID As Integer

    Public datFromDate As Date = Date.Now
    Public datToDate As Date = Date.Now
    Public datFromTime As Date = Date.Now
    ''' <summary>
    ''' End time starts one hour after the start time, each read when the form is created.
    ''' </summary>
    Public datToTime As Date = Date.Now.AddHours(1)

    ''' <summary>
    ''' The connection string is copied from frmMain once, when the form instance is created.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' In Update mode the period is read from NVTerminalSchedule; in Add mode the values set by
    ''' frmDisplayOverview are shown. Only an existing period can be deleted.
    ''' </summary>
    Private Sub frmDisplayScheduler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Add mode has no stored row to remove, so Delete is available only when editing.
        btnDelete.Enabled = (Mode = "Update")
        Try
            If Mode = "Update" Then
                Using cn As New SqlConnection(strDBConnection)
                    cn.Open()
                    Using cm As New SqlCommand("select NVTerminalID, DateTime_From, DateTime_To from NVTerminalSchedule where ID = @ID", cn)
                        cm.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intScheduleID
                        Using dr As SqlDataReader = cm.ExecuteReader
                            ' If no row matches the ID, the fields keep their creation-time
                            ' defaults and the form opens showing the current time.
                            If dr.Read Then
                                intTerminalID = CInt(dr("NVTerminalID"))
                                datFromDate = CDate(dr("DateTime_From"))
                                ' The same stored value feeds both the date and the time control.
                                ' Save later takes only the date part from one and only the time
                                ' of day from the other.
                                datFromTime = datFromDate
                                datToDate = CDate(dr("DateTime_To"))
                                datToTime = datToDate
                            End If
                        End Using
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' A failed read is logged rather than shown, and the form still opens with whatever
            ' values were set before the failure.
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
        ' The controls are filled after the Try block so they get values even when the database
        ' read failed.
        dtpEventDateFrom.Value = datFromDate
        dtpEventDateTo.Value = datToDate
        cdeEventTimeFrom.Value = datFromTime
        cdeEventTimeTo.Value = datToTime
    End Sub

    ''' <summary>
    ''' Writes the period the display's event signage is disabled (NVTerminalSchedule, Status 0),
    ''' as frmDirectDisplayAccess does for a task.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strSQL As String
        Try
            ' The value combines the date picker's date with the time control's time of day. For
            ' example, a date picker holding 09:15 and a time control at 14:30 give that day at
            ' 14:30.
            Dim datStart As Date = dtpEventDateFrom.Value.Date.Add(CDate(cdeEventTimeFrom.Value).TimeOfDay)
            Dim datEnd As Date = dtpEventDateTo.Value.Date.Add(CDate(cdeEventTimeTo.Value).TimeOfDay)
            If Mode = "Update" Then
                strSQL = "update NVTerminalSchedule set DateTime_From = @DateTime_From, DateTime_To = @DateTime_To, Status = @Status where ID = @ID"
            Else
                strSQL = "insert into NVTerminalSchedule (NVTerminalID, DateTime_From, DateTime_To, Status) values (@NVTerminalID, @DateTime_From, @DateTime_To, @Status)"
            End If
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()
                Using cm As New SqlCommand(strSQL, cn)
                    ' Both statements share one parameter list, so the insert leaves @ID
                    ' unreferenced and the update leaves @NVTerminalID unreferenced.
                    cm.Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                    cm.Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStart
                    cm.Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEnd
                    cm.Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = 0
                    cm.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intScheduleID
                    cm.ExecuteNonQuery()
                End Using
            End Using
            ' The dialog result is set only after the write succeeds. On an error the form stays
            ' open and a message box reports it.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the row named by intScheduleID. Errors are written to the log, not shown to the
    ''' user.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Using cn As New SqlConnection(strDBConnection)
                cn.Open()
                Using cm As New SqlCommand("delete from NVTerminalSchedule where ID = @ID", cn)
                    cm.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int)).Value = intScheduleID
                    cm.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        End Try
    End Sub

End Class
