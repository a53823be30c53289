' Holds the designer-side half of a form: it disposes the form's component container and declares
' the form's controls along with its private working state. The controls are declared WithEvents,
' so handlers elsewhere in this partial class can attach to them with Handles clauses. Disposal
' cleans up the container only on an explicit dispose, and the base class is disposed in every
' case. The fields in the declarations region hold the grid, zoom, surface and template state that
' the rest of the class works on.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDesigner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws,
        ' so the form's own handle is released either way.
        Try
            ' On the finalizer path disposing is False, and managed objects such as the container
            ' must not be touched then; the Nothing test covers a form whose container was never
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from anywhere in the assembly, not only from this class,
    ''' so outside code can change these controls directly.
    ''' </summary>
    Friend WithEvents txtGroupSectionHeight As System.Windows.Forms.TextBox
    Friend WithEvents labGroupSpacing As System.Windows.Forms.Label
    Friend WithEvents txtGroupSpacing As System.Windows.Forms.TextBox
    ''' <summary>
    ''' labColumsWidth and labColumnsWidth are two distinct Label fields whose names differ by a
    ''' single letter, so check which one is meant before editing either.
    ''' </summary>
    Friend WithEvents labColumsWidth As System.Windows.Forms.Label
    Friend WithEvents txtColumnsWidth As System.Windows.Forms.TextBox
    Friend WithEvents labColumnsWidth As System.Windows.Forms.Label
    Friend WithEvents txtColumnsPerRow As System.Windows.Forms.TextBox
    Friend WithEvents labLowOccupancy As System.Windows.Forms.Label
    Friend WithEvents labLCOThreshold As System.Windows.Forms.Label
    Friend WithEvents cboLowOccupancyTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents txtLowOccupancyRowsThreshold As System.Windows.Forms.TextBox
    Friend WithEvents chkGroupShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupAllowSplit As System.Windows.Forms.CheckBox
    Friend WithEvents labNextEventTemplate As System.Windows.Forms.Label
    Friend WithEvents cboNextEventTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents PictureEditor As System.Windows.Forms.PictureBox
    Friend WithEvents labOrderBy As System.Windows.Forms.Label
    Friend WithEvents cboSortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents btnCopyObject As System.Windows.Forms.Button
    Friend WithEvents tabGeneral As System.Windows.Forms.TabControl
    Friend WithEvents tabRoom As System.Windows.Forms.TabPage
    Friend WithEvents tabPublic As System.Windows.Forms.TabPage
    Friend WithEvents tabGroup As System.Windows.Forms.TabPage
    Friend WithEvents panSelectScreenTexture As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveScreenTexture As System.Windows.Forms.Button
    Friend WithEvents tapPicture As System.Windows.Forms.TabPage
    Friend WithEvents panPictureList As System.Windows.Forms.Panel
    Friend WithEvents lstPictures As System.Windows.Forms.ListBox
    Friend WithEvents panPictureButton As System.Windows.Forms.Panel
    Friend WithEvents btnPictureDelete As System.Windows.Forms.Button
    Friend WithEvents btnPictureAdd As System.Windows.Forms.Button
    Friend WithEvents panPictureSelect As System.Windows.Forms.Panel
    Friend WithEvents PictureShowSelPic As System.Windows.Forms.PictureBox
    Friend WithEvents btnPictureSelect As System.Windows.Forms.Button
    Friend WithEvents labPictureSelect As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cboPictureSizeMode As System.Windows.Forms.ComboBox
    Friend WithEvents panScreen As System.Windows.Forms.Panel
    Friend WithEvents panScreenGradient As System.Windows.Forms.Panel
    Friend WithEvents panGradient2 As System.Windows.Forms.Panel
    Friend WithEvents LabCol2 As System.Windows.Forms.Label
    Friend WithEvents txtColor2 As System.Windows.Forms.TextBox
    Friend WithEvents cboGradient As System.Windows.Forms.ComboBox
    Friend WithEvents btnSecondColor As System.Windows.Forms.Button
    Friend WithEvents LabGradient As System.Windows.Forms.Label
    Friend WithEvents panGradient1 As System.Windows.Forms.Panel
    Friend WithEvents txtColor1 As System.Windows.Forms.TextBox
    Friend WithEvents btnFirstColor As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents panScreenTexture As System.Windows.Forms.Panel
    Friend WithEvents panScreenImage As System.Windows.Forms.Panel
    Friend WithEvents picScreenPicture As System.Windows.Forms.PictureBox
    Friend WithEvents panScreenSelectPicture As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveScreenPicture As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSelectBGPicture As System.Windows.Forms.Button
    Friend WithEvents panScreenTypeSelect As System.Windows.Forms.Panel
    Friend WithEvents radScreenGradient As System.Windows.Forms.RadioButton
    Friend WithEvents radScreenTexture As System.Windows.Forms.RadioButton
    Friend WithEvents radScreenImage As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The type of this field is declared in the program's own selmeTor namespace, not in the
    ''' Windows Forms library.
    ''' </summary>
    Friend WithEvents FormChangedComponent1 As selmeTor.FormChangedComponent
    Friend WithEvents picTransparent As System.Windows.Forms.PictureBox
    Friend WithEvents pamGradient As System.Windows.Forms.Panel
    Friend WithEvents radScreenTransparent As System.Windows.Forms.RadioButton
    Friend WithEvents radColor1 As System.Windows.Forms.RadioButton
    Friend WithEvents radColor2 As System.Windows.Forms.RadioButton
    Friend WithEvents panStatusLED As System.Windows.Forms.Panel
    Friend WithEvents txtStatusLEDLevel As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnStatusLEDColor As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents panStatusLEDColor As System.Windows.Forms.Panel

#Region "Public and Private Declarations"
    ''' <summary>
    ''' mGridSize is a Single and mZoom is a Double, so arithmetic that mixes the two is done in
    ''' Double and must be narrowed back before it is stored in a Single field.
    ''' </summary>
    Private mGridSize As Single
    Private mZoom As Double
    ''' <summary>
    ''' mSurfaceBounds is a Rectangle structure, so assigning it to another variable copies the
    ''' value, and changes to the copy do not reach this field.
    ''' </summary>
    Private mSurfaceBounds As System.Drawing.Rectangle
    Private mGridColor As System.Drawing.Color
    ''' <summary>
    ''' intTemplateID and Mode are Public fields rather than properties, so other code can set them
    ''' at any time without validation or notification.
    ''' </summary>
    Public intTemplateID As Integer
    Public Mode As String
    Private intTemplateVersion As Integer
    ''' <summary>
    ''' The array is declared without bounds, so it stays Nothing until code assigns it, and any
    ''' indexing before then throws.
    ''' </summary>
    Private intCustomColors() As Integer
    Private doaTemplate As DesignObjectArray
    Private dpaTemplate As DesignPictureArray
    Private objBitmap As Bitmap
    Private Rect As Rectangle
    ''' <summary>
    ''' A Dim at class level in a class is Private by default, so this field is visible only inside
    ''' the form, like its Private neighbours.
    ''' </summary>
    Dim cseFocus As PicBoxSelecter.ControlSelect    ' Object selector object
    Private intSelectedIndex As Integer
    ''' <summary>
    ''' Being a Single constant, MinimumGridSize compares with mGridSize without conversion, and its
    ''' value is fixed when the code is compiled.
    ''' </summary>
    Const MinimumGridSize As Single = 30

    Private tepTemplate As TemplateParameter        ' structure holding the template parameters
    Private strModule As String
#End Region

End Class
