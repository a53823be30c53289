' Designer-managed part of a display setup form: it declares the form's controls, connected
' through WithEvents, and its per-instance state, which includes ID fields that start at zero,
' change and limit flags, a mode string and a reload interval. The constructor builds the
' controls, and Dispose releases the designer's component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDisplaySetup
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit dispose, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so the base form is still disposed if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents labSelectType As System.Windows.Forms.Label
    Friend WithEvents chkInfoText As System.Windows.Forms.CheckBox
    Friend WithEvents btnCopyDeviceName As System.Windows.Forms.Button
    Friend WithEvents panTemplate As System.Windows.Forms.Panel
    Friend WithEvents labSelectTemplate As System.Windows.Forms.Label
    Friend WithEvents cboSelectTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents labHTMLreloadSeconds As System.Windows.Forms.Label
    Friend WithEvents labHTMLreload As System.Windows.Forms.Label
    Friend WithEvents txtHTMLReload As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabStatusLED As System.Windows.Forms.Label
    Friend WithEvents chkEnableStatusLED As System.Windows.Forms.CheckBox
    Friend WithEvents txtVirtualID As System.Windows.Forms.TextBox

    Private bolChanged As Boolean = False
    Private bolLicenseLimit As Boolean = False
    Private HasConnected As Boolean = False
    ''' <summary>
    ''' Starts as "Update", so a new instance assumes update mode until this value is reassigned.
    ''' </summary>
    Private Mode As String = "Update"
    Private viewMAX As String
    Private intRoomID As Integer = 0
    Private intTerminalID As Integer = 0
    Private intClusterID As Integer = 0
    Private intParentTerminalID As Integer = 0
    Private intConnectorID As Integer = 0
    Private intOldConnectorID As Integer = 0
    Private intTemplateID As Integer = 0
    Private intDefaultScreenID As Integer = 0
    Private intDisplayCount As Integer = 0
    Private intMoDiConfiguration As Integer = 0
    Private intMoDiBatteryLow As Integer = 0
    ''' <summary>
    ''' Defaults to 60 unless it is changed elsewhere.
    ''' </summary>
    Private intHTMLReload As Integer = 60
    Private strOldAddress As String = ""
    Private strOldHost As String = ""
    ''' <summary>
    ''' Captured from frmMain when the instance is created, so a later reassignment of
    ''' frmMain.strDBConnection does not reach this form.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The field initializers above run right after this base call and before
        ' InitializeComponent.
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region

End Class
