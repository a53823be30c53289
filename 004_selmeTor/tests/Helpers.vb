Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports SqlStub

''' <summary>One SQL Server stand-in per test class; NewDatabase gives a viewMAX database made by update.sql.</summary>
Public Class DbFixture
    Implements IDisposable
    ''' <summary>
    ''' One server is started per fixture instance; every database that EmptyDatabase or NewDatabase
    ''' names lives on it until Dispose stops it.
    ''' </summary>
    Public ReadOnly Srv As SqlStubServer = SqlStubServer.Start()
    ''' <summary>
    ''' Counter for database names, so each call gives a name not used before on this server:
    ''' viewMAX1, then viewMAX2, and so on.
    ''' </summary>
    Private intNext As Integer

    ''' <summary>An empty database's connection string, written as frmStart writes it.</summary>
    Public Function EmptyDatabase() As String
        ' The counter is raised before the string is built, so the first name is viewMAX1.
        ' NewDatabase reads intNext again afterwards and relies on it still holding this value.
        intNext += 1
        Return "Server=127.0.0.1," & Srv.Port & ";Database=viewMAX" & intNext & ";User ID=sa;Password=x;"
    End Function

    Public Function NewDatabase() As String
        Dim cs As String = EmptyDatabase()
        ' The script runs against the name just handed out ("viewMAX" & intNext), so nothing may
        ' call EmptyDatabase between these two lines. update.sql is found through the solution
        ' root.
        Srv.RunScript(Path.Combine(Helpers.Root, "004_selmeTor", "src", "update.sql"), "viewMAX" & intNext)
        Return cs
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Srv.Dispose()
    End Sub
End Class

Public Module Helpers
    Public Const RegPath As String = "SOFTWARE\synoBex GmbH\viewMAX"

    ''' <summary>
    ''' Walks up from the test binaries' directory until it finds the directory holding
    ''' Signage.slnx; that file must exist in some ancestor directory.
    ''' </summary>
    Public Function Root() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(strDir, "Signage.slnx"))
            ' BaseDirectory ends with a separator, and GetDirectoryName of "x\y\" is "x\y".
            ' Without the trim the loop would stay on the same directory instead of moving up.
            strDir = Path.GetDirectoryName(strDir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return strDir
    End Function

    Public Sub SetConnectString(ByVal cs As String)
        ' CreateSubKey also opens a key that already exists, so this works on a first run and on
        ' later ones.
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(RegPath)
            k.SetValue("ConnectString", cs)
        End Using
    End Sub

    Public Function GetConnectString() As String
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath)
            ' OpenSubKey gives Nothing when the key is absent, so this expects SetConnectString to
            ' have run first.
            Return k.GetValue("ConnectString").ToString
        End Using
    End Function

    ''' <summary>frmMain as frmStart leaves it: connection string in the registry, the default instance shown.</summary>
    Public Function ShowMain(ByVal cs As String) As frmMain
        ' The registry value is written before frmMain is shown, so its load code finds the test
        ' database.
        SetConnectString(cs)
        ' The forms that copy the connection string into a Shared field did so once per process.
        For Each t As Type In {GetType(frmDesigner), GetType(frmPictureSelect), GetType(frmGroupSetup)}
            ' Every call overwrites the cached static field, so a later test's database replaces
            ' the one an earlier test in the same process left there.
            t.GetField("strDBConnection", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, cs)
        Next
        Global.selmeTor.My.MyProject.Forms.frmMain.Show()
        Return Global.selmeTor.My.MyProject.Forms.frmMain
    End Function

    ''' <summary>Pumps messages until cond holds or seconds pass.</summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal intSeconds As Integer = 40) As Boolean
        Dim datEnd As Date = Now.AddSeconds(intSeconds)
        ' The condition is checked before the deadline, so a condition that already holds returns
        ' True without pumping. A timeout returns False instead of throwing.
        While Not cond()
            If Now > datEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>Closes the message boxes and modal dialogs that are open and returns their texts.</summary>
    Public Function CloseDialogs() As List(Of String)
        Dim lst As New List(Of String)
        ' Works on a copy of the open forms, because Close removes entries from
        ' Application.OpenForms while the loop runs.
        For Each f As Form In OpenForms()
            If f.Modal OrElse f.GetType.Name = "MessageBoxForm" Then
                Dim strText As String = f.Text
                ' The box text sits in private string fields, so every non-public String field is
                ' appended after the caption, giving e.g. "MessageBoxForm: caption text".
                For Each fi In f.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String))
                    strText &= " " & CStr(fi.GetValue(f))
                Next
                lst.Add(f.GetType.Name & ": " & strText)
                f.Close()
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Depth-first order: each child comes right before its own descendants.
    ''' </summary>
    Public Function Descendants(ByVal c As Control) As List(Of Control)
        Dim lst As New List(Of Control)
        For Each k As Control In c.Controls
            lst.Add(k)
            lst.AddRange(Descendants(k))
        Next
        Return lst
    End Function

    Public Function OpenForms() As List(Of Form)
        Dim lst As New List(Of Form)
        Dim c As FormCollection = Application.OpenForms
        For i As Integer = 0 To c.Count - 1
            lst.Add(c(i))
        Next
        Return lst
    End Function

    Public Function Sql(ByVal cs As String, ByVal strSQL As String, ByVal ParamArray values() As Object) As Object
        Return SqlStubServer.Scalar(cs, strSQL, values)
    End Function
End Module
