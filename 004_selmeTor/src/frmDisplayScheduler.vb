Option Strict Off
Option Explicit On 

Public Class frmDisplayScheduler

    Public Mode As String = "Add"
    Public intScheduleID As Integer = 0
    Public intTerminalID As Integer

    Public datFromDate As Date = Date.Now
    Public datToDate As Date = Date.Now
    Public datFromTime As Date = Date.Now
    ''' <summary>
    ''' End time starts one hour after the start time, each read when the form is created.
    ''' </summary>
    Public datToTime As Date = Date.Now.AddHours(1)

    Private Sub frmDisplayScheduler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
