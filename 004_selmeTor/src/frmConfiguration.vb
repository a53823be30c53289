' Holds the state and controls of a configuration form: fields captured when the form is built,
' text boxes and labels under panels, and save and close buttons. The constructor builds the
' controls, and Dispose releases the component container before the base form.
Imports System.Data.SqlClient

Partial Public Class frmConfiguration
    Inherits System.Windows.Forms.Form

    Private HasConnected As Boolean = False

    ''' <summary>
    ''' Read once when the form is constructed, so a later change to frmMain.strDBConnection does
    ''' not reach an open form.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Starts as "Add" on every new instance.
    ''' </summary>
    Private Mode As String = "Add"
    ''' <summary>
    ''' These integers stay 0 until code assigns them.
    ''' </summary>
    Private intIFCTypeID As Integer
    Private intIFCEncoding As Integer
    Private intIFCExchangeVersion As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls with Handles clauses.
    ''' </summary>
    Friend WithEvents panFields As System.Windows.Forms.Panel
    Friend WithEvents txtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents txtHotelName As System.Windows.Forms.TextBox
    Friend WithEvents labLicenseKey As System.Windows.Forms.Label
    Friend WithEvents labLicenseName As System.Windows.Forms.Label
    Friend WithEvents txtDBReorgHistory As System.Windows.Forms.TextBox
    Friend WithEvents txtIFCAddress As System.Windows.Forms.TextBox
    Friend WithEvents labIFCAddress As System.Windows.Forms.Label
    Friend WithEvents labIFCPolling As System.Windows.Forms.Label
    Friend WithEvents txtIFCPolling As System.Windows.Forms.TextBox
    Friend WithEvents chkIFCLogging As System.Windows.Forms.CheckBox
    Friend WithEvents labIFCseconds As System.Windows.Forms.Label
    Friend WithEvents cboIFCTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtPreStart As System.Windows.Forms.TextBox
    Friend WithEvents labPreStart As System.Windows.Forms.Label
    Friend WithEvents labPreStat As System.Windows.Forms.Label
    Friend WithEvents labPostMin As System.Windows.Forms.Label
    Friend WithEvents txtPostEnd As System.Windows.Forms.TextBox
    Friend WithEvents labPostEnd As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPIN1 As System.Windows.Forms.TextBox
    Friend WithEvents labPinCode As System.Windows.Forms.Label
    Friend WithEvents labPINrepeat As System.Windows.Forms.Label
    Friend WithEvents txtPIN2 As System.Windows.Forms.TextBox
    Friend WithEvents panFunction As System.Windows.Forms.Panel
    Friend WithEvents labIFCHide As System.Windows.Forms.Label

    ''' <summary>
    ''' Field initializers such as strDBConnection run before this body, so they are already set
    ''' when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call, with a container present, frees the components;
        ' finalization skips this step.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
