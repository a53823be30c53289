' Fills the About dialog when it loads, using assembly metadata, license flags and the display
' count from frmMain's shared fields, the version stored in the database, and the current Windows
' user. Load calls GetCurrentDBVersion and GetUserName. An exception during load is shown in a
' message box. Database errors are caught inside GetCurrentDBVersion and leave the version blank.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Security.Principal

Public Class frmAbout

    ''' <summary>
    ''' This is copied from frmMain when the form instance is constructed, so frmMain's connection
    ''' string must already be set by then.
    ''' </summary>
    Dim strDBConnection As String = frmMain.strDBConnection

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Instantiate the Assemblyinfo object
            Dim objAsmInfo As New AssemblyInfo

            'Set the text properties of the labels to values from the AssemblyInfo object
            lblTitle.Text = objAsmInfo.Title
            lblVersion.Text = String.Format("Application Version {0}", objAsmInfo.Version)
            labDBVersion.Text = "Database Version: " + GetCurrentDBVersion()
            lblCopyright.Text = objAsmInfo.Copyright
            lblDescription.Text = objAsmInfo.Description + " - license for " & CStr(frmMain.intMaxDisplays) & " displays"
            ' The enterprise flag takes precedence, and the interface license is checked only when
            ' it is false.
            If frmMain.bolLicenseEnterprise Then
                lblLicenseDetails.Text = "ENTERPRISE version for " & frmMain.strName
            Else
                If frmMain.bolLicenseInterface Then
                    lblLicenseDetails.Text = "Interface license valid"
                Else
                    lblLicenseDetails.Text = "No Interface license"
                End If
            End If

            lblUser.Text = "Current User: " + GetUserName()

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/")
    End Sub

    Private Function GetCurrentDBVersion() As String
        Dim strVersion As String = ""
        Try
            Dim strCmdText As String
            Using conn As New SqlConnection(strDBConnection)
                conn.Open()
                strCmdText = "select "
                strCmdText += "Version "
                strCmdText += "from NVConfig "
                Using cmd As New SqlCommand(strCmdText, conn)
                    Using dr As SqlDataReader = cmd.ExecuteReader
                        ' Only the first row of NVConfig is read. No row or a NULL Version leaves
                        ' the result as an empty string.
                        If dr.Read Then
                            If Not IsDBNull(dr("Version")) Then
                                strVersion = dr("Version").ToString
                            End If
                        Else
                            strVersion = ""
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The error is written to the console only, so the dialog still opens with a blank
            ' database version.
            Console.WriteLine(ex.ToString)
            strVersion = ""
        End Try
        Return strVersion
    End Function

    Public Function GetUserName() As String
        Dim wi As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim wp As New WindowsPrincipal(wi)
        Dim ident As String = wp.Identity.Name
        Return ident.Substring(ident.IndexOf("\") + 1)
    End Function

End Class
