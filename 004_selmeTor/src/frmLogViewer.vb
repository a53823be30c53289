' Reads rows from the NVLog table into a rich text box, and lets the user search them or delete
' old entries. Each button hides the panel and the text box, runs ReadLog (after ClearLog for the
' clear button), then shows them again. ReadLog replaces the box's text with one line per row.
' Both database routines open their own connection, using the string taken from frmMain when this
' form is created. Errors go to the console, and only ClearLog also shows a message.
Imports System.Data.SqlClient

Public Class frmLogViewer
    ''' <summary>
    ''' Lets only the first Activated event load the log, so switching back to the form keeps the
    ''' current text.
    ''' </summary>
    Private bolLoading As Boolean = True
    ''' <summary>
    ''' Read once when the form is constructed, so a later reassignment of frmMain's string is not
    ''' picked up here.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    Private Sub frmLogViewer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If bolLoading Then ReadLog("")
        bolLoading = False
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        panLog.Visible = False
        rtbDBLog.Visible = False
        panLog.Refresh()
        ReadLog("")
        panLog.Visible = True
        rtbDBLog.Visible = True
    End Sub

    Private Sub ReadLog(ByVal strSearch As String)
        Try
            Dim strSQL As String

            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()

                ' A blank or whitespace-only search returns the 200 newest rows, while any other
                ' text returns every matching row with no limit.
                strSearch = Trim(strSearch)
                If strSearch = "" Then
                    strSQL = "select top 200 "
                    strSQL += "LogDateTime, LogModule, LogDetails "
                    strSQL += "from NVLog "
                    strSQL += "order by LogDateTime desc "
                Else
                    strSQL = "select "
                    strSQL += "LogDateTime, LogModule, LogDetails "
                    strSQL += "from NVLog "
                    strSQL += "where LogDetails like '%' + @Search + '%' "
                    strSQL += "order by LogDateTime desc "
                End If

                Using dbCommand As New SqlCommand(strSQL, dbConn)
                    ' The parameter is added only when the query text uses @Search.
                    If strSearch <> "" Then dbCommand.Parameters.AddWithValue("@Search", strSearch)

                    Using dbRead As SqlDataReader = dbCommand.ExecuteReader
                        ' The box is cleared only once the reader is open, so a failed connection
                        ' or query leaves the previous text in place.
                        rtbDBLog.Clear()

                        Do While dbRead.Read()
                            rtbDBLog.AppendText(CStr(dbRead.Item("LogDateTime").ToString) & " [")
                            rtbDBLog.AppendText(CStr(dbRead.Item("LogModule").ToString) & "] : ")
                            rtbDBLog.AppendText(CStr(dbRead.Item("LogDetails").ToString))
                            rtbDBLog.AppendText(Chr(13) & Chr(10))
                            Application.DoEvents()
                        Loop

                        dbRead.Close()
                    End Using

                End Using

            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        panLog.Visible = False
        rtbDBLog.Visible = False
        panLog.Refresh()
        ReadLog(txtSearch.Text)
        panLog.Visible = True
        rtbDBLog.Visible = True
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        panLog.Visible = False
        rtbDBLog.Visible = False
        ClearLog(30)
        ReadLog("")
        panLog.Visible = True
        rtbDBLog.Visible = True
    End Sub

    Private Sub ClearLog(ByVal intDays As Integer)
        Try
            Dim strSQL As String

            Using dbConn As New SqlConnection(strDBConnection)
                dbConn.Open()

                strSQL = "delete "
                strSQL += "from NVLog "
                strSQL += "where LogModule = 'viewMAX Connector' "
                ' Style 112 turns both sides into yyyymmdd text, so rows are compared by day and
                ' not by time. For example, with @Days = 30 on 31 March, rows dated 1 March or
                ' earlier are deleted. Only rows of this one module are removed.
                strSQL += "and CONVERT(varchar, LogDateTime, 112) <= CONVERT(varchar,dateadd(day, -@Days, getdate()), 112) "

                Using dbCommand As New SqlCommand(strSQL, dbConn)
                    dbCommand.Parameters.AddWithValue("@Days", intDays)
                    dbCommand.ExecuteNonQuery()

                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' A failed delete is reported, but the caller still goes on to reload the log.
            MessageBox.Show("The old log entries could not be deleted." & Chr(13) & Chr(10) & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmLogViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
