Imports System.Data.SqlClient

Public Class vmLog
    ''' <summary>
    ''' Shared: one connection string serves the whole process, even though it is set through an
    ''' instance property.
    ''' </summary>
    Private Shared mConnectString As String

    Public Property ConnectString As String
        Get
            Return mConnectString
        End Get
        Set(value As String)
            mConnectString = value
        End Set
    End Property

    ''' <summary>
    ''' Its callers write the same line to the form log themselves (frmMain.UpdateLog). Opens a new
    ''' connection on each call and has no handler, so
    ''' a failed connection or insert throws to the caller, including from inside its Catch
    ''' blocks.
    ''' </summary>
    Public Shared Sub WriteToDBLog(ByVal LogModule As String, ByVal LogText As String)
        Dim cnString As SqlConnection = New SqlConnection(mConnectString)
        Using cnString
            cnString.Open()
            Dim strQuery As String = ""
            strQuery = "insert into "
            strQuery &= "NVLog ("
            strQuery &= "LogDateTime, LogModule, LogDetails "
            strQuery &= ") values ("
            ' Timestamps come from the database server's clock.
            strQuery &= "getdate(), "
            strQuery &= "@LogModule, "
            strQuery &= "@LogText "
            strQuery &= ")"
            Using sqlCmd As New SqlCommand(strQuery, cnString)
                ' Nothing is replaced by an empty string, because a parameter whose value is
                ' Nothing counts as not supplied.
                sqlCmd.Parameters.AddWithValue("@LogModule", If(LogModule, ""))
                sqlCmd.Parameters.AddWithValue("@LogText", If(LogText, ""))
                sqlCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
