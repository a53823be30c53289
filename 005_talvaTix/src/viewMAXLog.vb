' Each call inserts one row into the NVLog table, timestamped by the database server's getdate().
' Module and details are passed as parameters after truncation, and any failure, from opening the
' connection to running the insert, is only printed to the console, so callers never see an
' exception.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient

Public Class viewMAXLog

    Public Shared Sub WriteToLog(ByVal strModule As String, ByVal strDBConnection As String, ByVal strLog As String)
        Try
            Dim strSQL As String

            Using cn As New SqlConnection(strDBConnection)
                cn.Open()

                strSQL = "insert into "
                strSQL += "NVLog ("
                strSQL += "LogDateTime, LogModule, LogDetails "
                strSQL += ") values ("
                strSQL += "getdate(), "
                strSQL += "@LogModule, "
                strSQL += "@LogDetails "
                strSQL += ")"

                Using cm As New SqlCommand(strSQL, cn)
                    Dim strModuleValue As String = Left(strModule, 500)
                    ' Details are cut to 2000 characters before apostrophes become acute accents,
                    ' so the stored text keeps that length limit.
                    Dim strDetailsValue As String = Replace(Left(strLog, 2000), "'", "´")
                    cm.Parameters.AddWithValue("@LogModule", If(strModuleValue, String.Empty))
                    cm.Parameters.AddWithValue("@LogDetails", If(strDetailsValue, String.Empty))
                    cm.ExecuteReader()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Class
