Imports System.Diagnostics
Imports System.IO
Imports System.Text

''' <summary>
''' Programs run as the README starts them: on a display of their own (Xvfb, with openbox as window manager, which
''' activates the window), with a home folder of their own, where a normal exit saves the user settings, and in a network
''' namespace of their own (loopback only, also the default route), so that the settings' default addresses
''' (localhost\NETMAX, the heartbeat's 255.255.255.255) reach only what the test starts there. Needs root and Debian's
''' xvfb, openbox and xdotool.
''' </summary>
Public Class DesktopRun
    Implements IDisposable
    Private ReadOnly strHome As String = Path.Combine(Path.GetTempPath(), "desktop-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly strFolder As String
    Private ReadOnly strDisplay As String
    Private ReadOnly intNetwork As Integer
    Private ReadOnly lstProcesses As New List(Of Process)
    ''' <summary>What the processes started here wrote to stdout and stderr.</summary>
    Public ReadOnly Output As New StringBuilder

    ''' <summary>Starts the display, its window manager and the network; programs run in strFolder.</summary>
    Public Sub New(ByVal strFolder As String)
        Me.strFolder = strFolder
        Directory.CreateDirectory(strHome)
        ' Xvfb writes the number of the display it took to the -displayfd descriptor.
        Dim xvfb As Process = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1280x1024x24") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        lstProcesses.Add(xvfb)
        strDisplay = ":" & xvfb.StandardOutput.ReadLine().Trim()
        Start("openbox", "")
        Dim network As Process = Start("unshare", "-n sh -c ""ip link set lo up && ip route add default dev lo && echo network up && exec sleep 3600""")
        intNetwork = network.Id
        Dim datEnd As Date = Now.AddSeconds(20)
        While (Xdo("get_desktop") Is Nothing OrElse Not Output.ToString.Contains("network up")) AndAlso Now < datEnd
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Starts a process in the run's network namespace; each "NAME=value" is set in its environment.</summary>
    Public Function Run(ByVal strFile As String, ByVal strArgs As String, ByVal ParamArray environment() As String) As Process
        Return Start("nsenter", "-t " & intNetwork & " -n -- " & strFile & " " & strArgs, environment)
    End Function

    ''' <summary>Clicks File, then Exit, in the window whose title matches strTitle, presses Enter on the question and
    ''' waits for the program to end; False if it did not.</summary>
    Public Function ExitByMenu(ByVal p As Process, ByVal strTitle As String, ByVal pntFile As Drawing.Point, ByVal pntExit As Drawing.Point) As Boolean
        Click(Window(strTitle), pntFile, pntExit)
        Xdo("key Return")
        Return p.WaitForExit(30000)
    End Function

    ''' <summary>The first visible window whose title matches strTitle, waited for up to 30 seconds.</summary>
    Public Function Window(ByVal strTitle As String) As String
        Dim strWindow As String = Nothing
        Dim datEnd As Date = Now.AddSeconds(30)
        While strWindow Is Nothing AndAlso Now < datEnd
            strWindow = Xdo("search --onlyvisible --name """ & strTitle & """")
            Threading.Thread.Sleep(200)
        End While
        Return strWindow.Split(ChrW(10))(0)
    End Function

    ''' <summary>Clicks each point of the window in turn, a second apart.</summary>
    Public Sub Click(ByVal strWindow As String, ByVal ParamArray points() As Drawing.Point)
        For Each pnt As Drawing.Point In points
            Xdo("mousemove --window " & strWindow & " " & pnt.X & " " & pnt.Y & " click 1")
            Threading.Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>Runs xdotool on the display; its output, or Nothing when it failed.</summary>
    Public Function Xdo(ByVal strArgs As String) As String
        Dim p As Process = Process.Start(Info("xdotool", strArgs))
        Dim strOut As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return If(p.ExitCode = 0, strOut, Nothing)
    End Function

    Private Function Start(ByVal strFile As String, ByVal strArgs As String, ByVal ParamArray environment() As String) As Process
        Dim psi As ProcessStartInfo = Info(strFile, strArgs)
        For Each strVar As String In environment
            psi.EnvironmentVariables(strVar.Split("="c)(0)) = strVar.Substring(strVar.IndexOf("="c) + 1)
        Next
        Dim p As Process = Process.Start(psi)
        lstProcesses.Add(p)
        AddHandler p.OutputDataReceived, Sub(s, e) Append(e.Data)
        AddHandler p.ErrorDataReceived, Sub(s, e) Append(e.Data)
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Return p
    End Function

    Private Function Info(ByVal strFile As String, ByVal strArgs As String) As ProcessStartInfo
        Dim psi As New ProcessStartInfo(strFile, strArgs) With {.UseShellExecute = False, .WorkingDirectory = strFolder,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("DISPLAY") = strDisplay
        psi.EnvironmentVariables("HOME") = strHome
        Return psi
    End Function

    Private Sub Append(ByVal strLine As String)
        If strLine Is Nothing Then Return
        SyncLock Output
            Output.Append(strLine).Append(ChrW(10))
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Enumerable.Reverse(lstProcesses)
            If Not p.HasExited Then p.Kill()
        Next
        Directory.Delete(strHome, True)
    End Sub
End Class
