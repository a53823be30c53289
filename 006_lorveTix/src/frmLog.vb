Imports System.Data.SqlClient

''' <summary>
''' "Show log" (Alt+S): the newest NVLog entries that this interface wrote through LogMessage and
''' WriteToLog, newest first. The menu entry is enabled only while IFCLogging is on.
''' </summary>
Public Class frmLog

    ''' <summary>
    ''' Fills txtLog with up to 500 NVLog rows for this module, one line "[time] details" each. If
    ''' anything fails, the box shows the error text instead.
    ''' </summary>
    Private Sub frmLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSQL As String = ""

        Try
            Using SqlConnection As New SqlConnection(frmMain.strDBConnection)
                SqlConnection.Open()

                ' "top 500" combined with the descending order keeps the newest 500 entries, and
                ' the newest appears first.
                strSQL = "select top 500 "
                strSQL = strSQL & "LogDateTime, LogDetails "
                strSQL = strSQL & "from NVLog "
                strSQL = strSQL & "where LogModule = @LogModule "
                strSQL = strSQL & "order by LogDateTime desc"

                Using SqlCommand As New SqlCommand(strSQL, SqlConnection)
                    ' Filtering on frmMain.viewMAXModule leaves out entries written by other
                    ' modules that share NVLog.
                    SqlCommand.Parameters.AddWithValue("@LogModule", frmMain.viewMAXModule)
                    Using SqlDataReader As SqlDataReader = SqlCommand.ExecuteReader
                        Dim sbLog As New System.Text.StringBuilder

                        While SqlDataReader.Read
                            ' LogDateTime is turned into text in the current culture's date
                            ' format.
                            sbLog.Append("[" & SqlDataReader.Item("LogDateTime").ToString & "] " & SqlDataReader.Item("LogDetails").ToString & vbNewLine)
                        End While
                        SqlDataReader.Close()

                        txtLog.Text = sbLog.ToString
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Only the message goes into the box. The full exception, with its stack trace, goes
            ' to the console.
            txtLog.Text = "ERROR > " & ex.Message
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
