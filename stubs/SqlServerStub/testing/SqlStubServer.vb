' Test helper for the SQL Server stand-in (stubs/SqlServerStub): starts the stand-in on a free port with a fresh data
' folder, gives connection strings, runs T-SQL script files split on "go" lines, and stops it on Dispose.
' Test projects include this file: <Compile Include="../../stubs/SqlServerStub/testing/SqlStubServer.vb" Link="SqlStubServer.vb" />
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Global.SqlStub
    Public NotInheritable Class SqlStubServer
        Implements IDisposable

        Private proc As Process
        Public Property Port As Integer
        Public Property DataDir As String

        ''' <summary>The stand-in's program (stubs/SqlServerStub/bin/Debug/net10.0/SqlServerStub.dll above the tests' folder).</summary>
        Public Shared Function Dll() As String
            Dim root As String = AppDomain.CurrentDomain.BaseDirectory
            While root IsNot Nothing AndAlso Not File.Exists(Path.Combine(root, "Signage.slnx"))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
            End While
            If root Is Nothing Then Throw New InvalidOperationException("Signage.slnx not found above " & AppDomain.CurrentDomain.BaseDirectory)
            Return Path.Combine(root, "stubs", "SqlServerStub", "bin", "Debug", "net10.0", "SqlServerStub.dll")
        End Function

        ''' <summary>Starts the stand-in (building it first if its dll is missing) and waits until its port accepts.</summary>
        Public Shared Function Start() As SqlStubServer
            Dim dll As String = SqlStubServer.Dll()
            If Not File.Exists(dll) Then
                Run("dotnet", "build """ & Path.Combine(Path.GetDirectoryName(dll), "..", "..", "..", "SqlServerStub.csproj") & """ -c Debug", True)
            End If
            Dim s As New SqlStubServer()
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start() : s.Port = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
            s.DataDir = Path.Combine(Path.GetTempPath(), "sqlstub-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(s.DataDir)
            s.proc = Run("dotnet", """" & dll & """ --port " & s.Port & " --data """ & s.DataDir & """ --parent " & Process.GetCurrentProcess().Id, False)
            For i As Integer = 1 To 300
                Try
                    Using c As New TcpClient()
                        c.Connect(IPAddress.Loopback, s.Port)
                        Return s
                    End Using
                Catch ex As SocketException
                    If s.proc.HasExited Then Exit For
                    Thread.Sleep(100)
                End Try
            Next
            s.Dispose()
            Throw New InvalidOperationException("SQL Server stand-in did not start on port " & s.Port)
        End Function

        Private Shared Function Run(file As String, args As String, wait As Boolean) As Process
            Dim p As New Process()
            p.StartInfo = New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            AddHandler p.ErrorDataReceived, Sub(o, e)
                                                If e.Data IsNot Nothing Then Console.Error.WriteLine(e.Data)
                                            End Sub
            p.Start() : p.BeginOutputReadLine() : p.BeginErrorReadLine()
            If wait Then p.WaitForExit()
            Return p
        End Function

        ''' <summary>SQL authentication, host,port form.</summary>
        Public Function ConnectionString(Optional database As String = "viewMAX") As String
            Return "Data Source=127.0.0.1," & Port & ";Initial Catalog=" & database & ";User ID=sa;Password=x"
        End Function

        ''' <summary>Runs a T-SQL script file batch by batch, split on lines that hold only "go" (any case).</summary>
        Public Sub RunScript(path As String, Optional database As String = "viewMAX")
            Using con As New SqlConnection(ConnectionString(database))
                con.Open()
                Dim batch As New StringBuilder()
                Dim lines As New List(Of String)(File.ReadAllLines(path))
                lines.Add("go")
                For Each line As String In lines
                    If line.Trim().Equals("go", StringComparison.OrdinalIgnoreCase) Then
                        If batch.ToString().Trim().Length > 0 Then
                            Using cmd As New SqlCommand(batch.ToString(), con)
                                cmd.ExecuteNonQuery()
                            End Using
                        End If
                        batch.Clear()
                    Else
                        batch.AppendLine(line)
                    End If
                Next
            End Using
        End Sub

        ''' <summary>Runs one T-SQL batch and gives the rows affected.</summary>
        Public Function Execute(sql As String, Optional database As String = "viewMAX") As Integer
            Using con As New SqlConnection(ConnectionString(database))
                Using cmd As New SqlCommand(sql, con)
                    con.Open()
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>Runs one statement on a connection string; values go in as @p0, @p1, ...</summary>
        Public Shared Sub Exec(cs As String, sql As String, ParamArray args() As Object)
            Using con As New SqlConnection(cs), cmd As New SqlCommand(sql, con)
                con.Open()
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>The first value of the first row of one statement (Nothing without a row); values go in as @p0, @p1, ...</summary>
        Public Shared Function Scalar(cs As String, sql As String, ParamArray args() As Object) As Object
            Dim result As List(Of Object()) = Rows(cs, sql, args)
            Return If(result.Count = 0, Nothing, result(0)(0))
        End Function

        ''' <summary>The rows of one statement; values go in as @p0, @p1, ...</summary>
        Public Shared Function Rows(cs As String, sql As String, ParamArray args() As Object) As List(Of Object())
            Dim result As New List(Of Object())
            Using con As New SqlConnection(cs), cmd As New SqlCommand(sql, con)
                con.Open()
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        Dim row(dr.FieldCount - 1) As Object
                        dr.GetValues(row)
                        result.Add(row)
                    End While
                End Using
            End Using
            Return result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                If proc IsNot Nothing AndAlso Not proc.HasExited Then proc.Kill() : proc.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            SqlConnection.ClearAllPools()
            Try
                If DataDir IsNot Nothing Then Directory.Delete(DataDir, True)
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        End Sub
    End Class
End Namespace
