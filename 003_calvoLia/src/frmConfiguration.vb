''' <summary>
''' Edits the application's saved settings through a dialog. On load the current My.Settings values
''' are copied into text boxes and check boxes. Save converts the numeric boxes with CInt, writes
''' everything back and persists it, while Cancel only closes.
''' </summary>
Public Class frmConfiguration

    'Font of Clock
    Private fntClock As Drawing.Font

    ''' <summary>
    ''' Puts the form on top and fills the controls from My.Settings. Any exception is only written
    ''' to the console, so the form still opens with whatever fields were filled before it.
    ''' </summary>
    Private Sub frmConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Show Cursor
        System.Windows.Forms.Cursor.Show()

        'Form front
        Me.TopMost = True

        Try

            'Connection String
            Me.txtDBConnection.Text = My.Settings.ConnectionString

            With My.Settings

                Me.txtThreads.Text = .Threads.ToString
                Me.txtFailCount.Text = .FailCount.ToString
                Me.txtUploadInterval.Text = .UploadInterval.ToString
                Me.txtTimeOut.Text = .TimeOut.ToString
                Me.txtPingInterval.Text = .PingInterval.ToString

                'Use a proxy
                Me.chkUseProxy.Checked = .NotUseProxy

                Me.chkFTPPassiveMode.Checked = .FTPPassiveMode

                'Ignore status
                Me.chkIgnoreStatus.Checked = .IgnoreStatus

                'Ignore FTP
                Me.chkIgnoreFTP.Checked = .IgnoreFTP

            End With

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The outer Finally closes the form even after a failed save, so entries typed into the dialog
    ''' are lost then.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            Try

                With My.Settings

                    .ConnectionString = Me.txtDBConnection.Text
                    ' A non-numeric or empty box makes CInt throw; the settings are then
                    ' reloaded from the last saved values and the error is shown.
                    .Threads = CInt(Me.txtThreads.Text)
                    .FailCount = CInt(Me.txtFailCount.Text)
                    .UploadInterval = CInt(Me.txtUploadInterval.Text)
                    .TimeOut = CInt(Me.txtTimeOut.Text)
                    .PingInterval = CInt(Me.txtPingInterval.Text)

                    .IgnoreStatus = Me.chkIgnoreStatus.Checked
                    ' The check box goes straight into NotUseProxy, the same way Load reads it, so
                    ' the value round-trips unchanged.
                    .NotUseProxy = Me.chkUseProxy.Checked
                    .FTPPassiveMode = Me.chkFTPPassiveMode.Checked
                    .IgnoreFTP = Me.chkIgnoreFTP.Checked

                    .Save()

                End With

            Catch ex As Exception
                ' Reload discards the values already assigned above before the failure, so no
                ' partial set stays in memory.
                My.Settings.Reload()
                MessageBox.Show(Me, "Settings could not be saved: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Finally
            'Close form
            Me.Close()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without touching My.Settings, leaving the stored values as they were.
        Me.Close()
    End Sub
End Class
