' Gives the designer form a class-wide copy of the main form's database connection string.
Imports System.Drawing.Drawing2D
Imports selmeTor.frmMain
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports dk.cyviVio.viewMAX_RTP


Partial Public Class frmDesigner
Inherits System.Windows.Forms.Form


#Region " Moved from Designer Window "

#End Region


    ''' <summary>
    ''' Read once when the class is first initialized, so later changes on frmMain aren't seen here.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection


End Class
