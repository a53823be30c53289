' Declares part of a Windows Forms class for direct display access: the control references, the
' private state, the constructor and the disposal override. The constructor calls
' InitializeComponent, and the WithEvents control fields hold Nothing until that call has run.
' Field initialisers run first, so the values copied from frmMain and the new sequence collection
' already exist before InitializeComponent starts. Dispose releases the components container and
' then hands off to the base form.
Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb
Imports viewMAX.Windows
Imports selmeTor.viewMAXSequence
Imports System.Math
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDirectDisplayAccess
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's own resources are still released.
        Try
            ' The container is only touched when disposing is True, meaning an explicit Dispose
            ' call. The Nothing check covers a form whose designer code never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes the same flag on so the base form follows the same explicit-or-finalizer
            ' path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to the
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents btnClearSequence As System.Windows.Forms.Button
    Friend WithEvents btnInsertSequence As System.Windows.Forms.Button
    Friend WithEvents btnAddSequence As System.Windows.Forms.Button
    Friend WithEvents tpgMovie As System.Windows.Forms.TabPage
    Friend WithEvents panMovie As System.Windows.Forms.Panel
    Friend WithEvents grpMovie As System.Windows.Forms.GroupBox
    Friend WithEvents radMovieTemplate As System.Windows.Forms.RadioButton
    Friend WithEvents radMovieFullScreen As System.Windows.Forms.RadioButton
    Friend WithEvents panMovieAllignment As System.Windows.Forms.Panel
    Friend WithEvents panShowMovie As System.Windows.Forms.Panel
    Friend WithEvents panMoviePosition As System.Windows.Forms.Panel
    Friend WithEvents labMoviePreview As System.Windows.Forms.Label
    Friend WithEvents picMovie As System.Windows.Forms.PictureBox
    Friend WithEvents tlpMovieValues As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents labResVertical As System.Windows.Forms.Label
    Friend WithEvents labMoviePositionY As System.Windows.Forms.Label
    Friend WithEvents labResHorizontal As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents labMoviePxText As System.Windows.Forms.Label
    Friend WithEvents labMovieW As System.Windows.Forms.Label
    Friend WithEvents labMovieH As System.Windows.Forms.Label
    Friend WithEvents labMoviePyText As System.Windows.Forms.Label
    Friend WithEvents labMovieWidth As System.Windows.Forms.Label
    Friend WithEvents labMovieHeight As System.Windows.Forms.Label
    Friend WithEvents labMoviePositionX As System.Windows.Forms.Label
    Friend WithEvents chkMovieSound As System.Windows.Forms.CheckBox
    Friend WithEvents chkStreaming As System.Windows.Forms.CheckBox
    Friend WithEvents chkMovieLoop As System.Windows.Forms.CheckBox
    Friend WithEvents txtMovieFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtHTTPMovieURL As System.Windows.Forms.TextBox
    Friend WithEvents chkNetSource As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelectMovie As System.Windows.Forms.Button
    Friend WithEvents labMovieBuffer As System.Windows.Forms.Label
    Friend WithEvents labMovieBufferBytes As System.Windows.Forms.Label
    Friend WithEvents txtMovieBuffer As System.Windows.Forms.TextBox
    Friend WithEvents colEndTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTerminalScheduleID As System.Windows.Forms.ColumnHeader
    Friend WithEvents imlPreview As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnStopMovie As System.Windows.Forms.Button
    Friend WithEvents colRetry As System.Windows.Forms.ColumnHeader
    Friend WithEvents panStatusLEDColor As System.Windows.Forms.Panel
    Friend WithEvents colStatusLEDColor As System.Windows.Forms.ColumnHeader

    ''' <summary>
    ''' The form starts in the "Update" mode string until something assigns another value.
    ''' </summary>
    Private Mode As String = "Update"
    Private bolRecalculateMovieRatio As Boolean = False
    Private bolOldNetSource As Boolean = False
    ''' <summary>
    ''' Starts True, so all movie parameters count as changed before any comparison has been made.
    ''' </summary>
    Private bolAllMovieParameterChanged As Boolean = True
    Private bolOldDateTo As Boolean
    Private intPreSelectedTerminalID As Integer = 0 'ID of selected Terminal before opening a new Terminal
    Private intSelectedTerminalID As Integer = 0
    Private intSelectedUploadID As Integer = 0 'Slides: ID in table wibFTPupload ; Movie: ID in table wibMovie ; Infoboard: ID in table wibInfoboardSchedule
    ''' <summary>
    ''' Starts at -1, while the other selection IDs start at 0.
    ''' </summary>
    Private intSelectedTerminalScheduleID As Integer = -1 'ID in table wibTerminalSchedule
    Private intSelectedMovieID As Integer = 0
    Private intResHorizontal As Integer
    Private intResVertical As Integer
    Private intProtocol As Integer
    Private intRotate As Integer
    Private intSequenceID As Integer
    Private intOldSelectedSequenceIndex As Integer
    Private intBlendingTypeID As Integer = 1  'When no Blending is used, standard value "1" ("None") will be inserted
    ''' <summary>
    ''' -1 lies outside both listed image types, so it marks that no type has been set yet.
    ''' </summary>
    Private intImageType As Integer = -1           'ImageType Jpg: 0 ; Bmp: 1
    Private intMovieHeight As Integer
    Private intMovieWidth As Integer
    Private intMovieX As Integer
    Private intMovieY As Integer
    ''' <summary>
    ''' Stays 0 until a frame rate is assigned.
    ''' </summary>
    Private intMovieFPS As Integer = 0
    Private dblMovieRatio As Double
    Private strRecurrentDays As String
    Private strMovieSource As String
    Private strMovieFileName As String
    Private strMovieExtension As String
    Private strMoviePhysicalPath As String
    Private strMD5MovieFileHash As String
    Private strOldMoviePhysicalPath As String
    Private strOldHTTPMovieURL As String
    Private datStartDate As Date
    Private datEndDate As Date
    Private decScale As Decimal
    Private poiStart As Point
    Private itmListItem As ListViewItem ' Reference of several ListItems
    ''' <summary>
    ''' Initialisers are evaluated once per form instance, so this field keeps the frmMain value
    ''' present at construction and does not follow later changes there.
    ''' </summary>
    Private strModule As String = frmMain.viewMAXModule
    ''' <summary>
    ''' Read once when the form is created, the same as the module value above.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection
    ''' <summary>
    ''' Each form instance gets its own new SequenceCollection, so sequences are not shared between
    ''' open copies of the form.
    ''' </summary>
    Private seqSequence As New SequenceCollection

    ''' <summary>
    ''' The field initialisers above have already run when this body starts, so InitializeComponent
    ''' can rely on the copied frmMain values and the sequence collection.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
