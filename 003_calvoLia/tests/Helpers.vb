Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports SqlStub

''' <summary>One SQL Server stand-in per test class; each test gets its own viewMAX database from 004's update.sql.</summary>
Public Class DbFixture
    Implements IDisposable
    Public ReadOnly Srv As SqlStubServer = SqlStubServer.Start()
    Private intNext As Integer

    Public Function NewDatabase() As String
        intNext += 1
        Dim strName As String = "viewMAX" & intNext
        Srv.RunScript(Path.Combine(H.Root, "004_selmeTor", "src", "update.sql"), strName)
        Return Srv.ConnectionString(strName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Srv.Dispose()
    End Sub
End Class

Public Module H
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function Root() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(strDir, "Signage.slnx"))
            strDir = Path.GetDirectoryName(strDir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return strDir
    End Function

    ''' <summary>calvoLia's My.Settings (a Friend class).</summary>
    Public Function Settings() As ApplicationSettingsBase
        Return GetType(calvoLia.frmMain).Assembly.GetType("calvoLia.My.MySettings").GetProperty("Default").GetValue(Nothing)
    End Function

    ''' <summary>Shows the connector window as the program does at start-up (Load), with its settings pointed at cs.</summary>
    Public Function StartForm(ByVal cs As String) As calvoLia.frmMain
        Settings()("ConnectionString") = cs
        Settings()("HeartBeatAddress") = "127.0.0.1"
        ' A fresh process: the database counts as offline until the first tick (a Shared field).
        GetType(calvoLia.frmMain).GetField("bolDBStatus", Any).SetValue(Nothing, False)
        Dim f As New calvoLia.frmMain
        f.Show()
        ' No command-line argument: the default connector row.
        f.strComLine = New String() {"calvoLia.exe"}
        Return f
    End Function

    Public Function GetF(ByVal o As Object, ByVal strName As String) As Object
        Dim t As Type = If(TypeOf o Is Type, o, o.GetType)
        Dim fi As FieldInfo = t.GetField(strName, Any)
        If fi IsNot Nothing Then Return fi.GetValue(If(TypeOf o Is Type, Nothing, o))
        Return t.GetProperty(strName, Any).GetValue(If(TypeOf o Is Type, Nothing, o))
    End Function

    Public Function CallM(ByVal o As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(strName, Any).Invoke(o, args)
    End Function

    ''' <summary>One upload timer tick (OnUploadTimer) on this thread.</summary>
    Public Sub Tick(ByVal f As calvoLia.frmMain)
        CallM(f, "OnUploadTimer", Nothing, Nothing)
    End Sub

    Public Function Sql(ByVal cs As String, ByVal strSQL As String) As Object
        Using c As New SqlConnection(cs)
            c.Open()
            Using cmd As New SqlCommand(strSQL, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function Text(ByVal f As Object, ByVal strControl As String) As String
        Return CType(GetF(f, strControl), System.Windows.Forms.Control).Text
    End Function
End Module
