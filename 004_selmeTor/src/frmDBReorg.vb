Imports System.Data.SqlClient

''' <summary>
''' Clears schedule data older than a number of days typed by the user, and deletes movie files on
''' disk. Steps run in a fixed order: files are read before their movie rows go, and rows found
''' through NVFTPupload joins are deleted before the old NVFTPupload rows themselves, after which
''' orphan sweeps run.
''' </summary>
Public Class frmDBReorg

    ''' <summary>
    ''' The connection string is read from frmMain once, when this form is created.
    ''' </summary>
    Dim strDBConnection As String = frmMain.strDBConnection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        ' The controls are disabled for the run. Only the zero-rows and error paths turn them back
        ' on.
        btnStart.Enabled = False
        txtDays.Enabled = False
        labDelete.Enabled = False
        ReorgDatabase()

    End Sub

    ''' <summary>
    ''' No transaction wraps these statements, so each delete stands on its own. If a later step
    ''' fails, rows already deleted stay deleted.
    ''' </summary>
    Private Sub ReorgDatabase()

        Dim db As New frmPleaseWait
        Dim iRows As Integer

        Try

            db.Show("Starting Database Reorganisation")

            Dim strSQL As String
            Dim dataConn As New SqlConnection(strDBConnection)

            Using (dataConn)

                dataConn.Open()

                '***********************************************************************
                'Delete scheduled movies with image files
                '***********************************************************************
                db.Show("Deleting old Movies")

                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "select PhysicalPath "
                strSQL &= "from NVMovies inner join NVFTPupload "
                strSQL &= "on NVMovies.ID = NVFTPupload.NVMovieID "
                ' Style 112 turns the date into eight digits in year, month, day order with the
                ' time dropped, and it is compared with an unquoted number. Digit order matches
                ' date order, so the test is by whole days. With 30 days the cutoff is today minus
                ' 30, and rows dated on the cutoff day itself are kept because the test is
                ' strictly less than.
                strSQL &= "where Convert(varchar(8), DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    ' The reader must be closed before the next command runs on the same
                    ' connection, because a SqlConnection allows only one open reader unless
                    ' multiple active result sets are enabled.
                    Using reader As SqlClient.SqlDataReader = comm.ExecuteReader

                        'loop through all scheduled deliveries            

                        While reader.Read

                            ' The file delete has its own Try so that one failed file does not
                            ' stop the loop or the database deletes. The error only goes to the
                            ' console.
                            Try
                                System.IO.File.Delete(reader.Item("PhysicalPath").ToString)
                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                            End Try

                        End While

                    End Using
                End Using
                '***********************************************************************
                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVMovies "
                strSQL &= "from NVMovies inner join NVFTPupload "
                strSQL &= "on NVMovies.ID = NVFTPupload.NVMovieID "
                ' This uses the same join and cutoff as the file query above, so the rows removed
                ' are the ones whose files were just deleted.
                strSQL &= "where Convert(varchar(8), DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using com As New SqlClient.SqlCommand(strSQL, dataConn)

                    ' 300 seconds, ten times the SqlCommand default of 30. Each later step sets
                    ' the same value.
                    com.CommandTimeout = 300
                    ' iRows totals the rows affected by every delete. Files removed from disk are
                    ' not counted.
                    iRows += com.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete 'midnight' Public Displays images for items that
                'will be deleted from the database.
                '***********************************************************************
                db.Show("Deleting Public Displays Midnight Images")

                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages inner join NVFTPupload "
                strSQL &= "on NVImages.ID = NVFTPupload.NVImageID "
                strSQL &= "where Convert(varchar(8), DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "
                ' Only upload rows with NVInfoBoardID 0 are matched here.
                strSQL &= "and NVFTPupload.NVInfoBoardID = 0 "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete Public Displays Images associated with sequences
                're. items that will be deleted from the database:
                '***********************************************************************
                db.Show("Deleting Public Displays Sequence Images")

                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages inner join NVSequences "
                strSQL &= "on NVImages.NVSequenceID = NVSequences.ID "
                strSQL &= "inner join NVFTPUpload "
                strSQL &= "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                ' DateTime_From is qualified because three tables are joined.
                strSQL &= "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "
                strSQL &= "and NVFTPupload.NVInfoBoardID = 0 "


                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete Public Displays Sequences that will be removed from the database 
                '***********************************************************************
                db.Show("Deleting Public Displays Sequences")

                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVSequences "
                strSQL &= "from NVSequences inner join NVFTPUpload "
                strSQL &= "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL &= "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete Room Display Screens that will be removed from the database 
                '***********************************************************************
                db.Show("Deleting Room Displays Screens")

                'Empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages inner join NVFTPUpload "
                strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL &= "where Convert(varchar(8), NVFTPUpload.DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete External InterfaceData that 
                'has an end datetime prior to the date selected.
                '***********************************************************************
                db.Show("Deleting Interface Data")
                'blank strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete "
                strSQL &= "from NVInterface "
                ' Interface data and events are aged by their end date, while the upload-based
                ' steps above use the start date DateTime_From.
                strSQL &= "where Convert(varchar(8), DateTimeTo, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete events that have an end datetime prior
                'to the date selected.
                '***********************************************************************
                db.Show("Deleting old Events")
                'blank strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete "
                strSQL &= "from NVInfoBoard "
                strSQL &= "where Convert(varchar(8), DateTime_To, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete scheduled Interactive Terminals events that have an 
                'end datetime prior to the date selected.
                '***********************************************************************
                db.Show("Deleting old records from Terminal Scheduler")
                'blank strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVTerminalSchedule "
                strSQL &= "from NVTerminalSchedule "
                strSQL &= "where Convert(varchar(8), DateTime_To, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'Delete FTP Jobs with a date prior to the date selected. There should
                'not be any but did see a couple on one site - never got to the bottom
                'of it.
                '***********************************************************************
                db.Show("Deleting FTP Jobs")
                'blank strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVFTPUpload "
                ' This runs after every step that joins to NVFTPupload by date. Once these rows
                ' are gone, those joins can no longer find the old items.
                strSQL &= "from NVFTPUpload "
                strSQL &= "where Convert(varchar(8), DateTime_From, 112) < " _
                    & Format(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today), "yyyyMMdd") & " "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'And now delete  any old unknow images - apart from those that have a 
                'record in the NVFTPupload table as they should be recreated by the Service
                ' - this could be just transfer type= image - so you might expect there to 
                'be some! 

                '***********************************************************************
                db.Show("Deleting old unknown Images")
                'empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages "
                ' Only images whose NVInfoboardID has no NVInfoBoard row, and that no upload row
                ' references, are removed.
                strSQL &= "where NVInfoboardID not in "
                strSQL &= "(select ID from NVInfoBoard) "
                strSQL &= "and ID not in "
                strSQL &= "(select NVImageID from NVFTPupload) "
                strSQL &= "and ("
                ' "type is null" is listed because type=0 and type=1 never match a null type.
                strSQL &= "type=0 or type=1 or type is null "
                strSQL &= ") "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '***********************************************************************
                'And now delete  any old unknow images - apart from those that have a 
                'record in the NVFTPupload table as they should be recreated by the Service
                ' - this could be just transfer type= image - so you might expect there to 
                'be some! 

                '***********************************************************************
                db.Show("Deleting old unknown Images")
                'empty strSQL
                strSQL = ""

                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages "
                ' This pass also includes type 2 and does not check NVInfoBoard. It removes any
                ' unreferenced image of types 0 to 2 or of null type.
                strSQL &= "where ID not in "
                strSQL &= "(select NVImageID from NVFTPupload) "
                strSQL &= "and ("
                strSQL &= "type=0 or type=1 or type=2 or type is null "
                strSQL &= ") "

                'execute command
                Using comm As New SqlCommand(strSQL, dataConn)

                    comm.CommandTimeout = 300
                    iRows += comm.ExecuteNonQuery()

                End Using
                '******************************************************************************

                'Delete Public Display images that are not associated with an Info Board 
                'Item where the NVImages record was not previously removed as it was referenced 
                'by an FTP Job but the Sequences assoctaited with the FTP Jobs have been removed as 
                'they were older than the cut-off date. These images were previously virtually 
                'impossible to identify in any standard query without this sort of join script.

                '******************************************************************************
                'strSQL to remove all NVImage records that although still referenced by an 
                'NVFTPuload record, have no NVSequence record.
                'Make strSQL empty
                strSQL = ""
                'Add sql command text!
                strSQL &= "delete "
                strSQL &= "NVImages "
                strSQL &= "from NVImages "
                ' An image goes only if its sequence has no upload row and the image itself has no
                ' upload row. A null NVSequenceID makes NOT IN unknown, so such images are kept
                ' here.
                strSQL &= "where NVSequenceID not in "
                strSQL &= "("
                strSQL &= "select NVSequences.ID from NVSequences "
                strSQL &= "inner join NVFTPUpload "
                strSQL &= "on NVSequences.ID = NVFTPUpload.NVSequenceID "
                strSQL &= ")"
                strSQL &= "and NVImages.ID not in "
                strSQL &= "("
                strSQL &= "select NVImages.ID from NVImages "
                strSQL &= "inner join NVFTPUpload "
                strSQL &= "on NVImages.ID = NVFTPUpload.NVImageID "
                strSQL &= ")"

                'execute command
                Using com As New SqlClient.SqlCommand(strSQL, dataConn)

                    com.CommandTimeout = 300
                    iRows += com.ExecuteNonQuery()

                End Using

                '******************************************************************************
                'strSQL to remove NVSequence records that are not now referenced by any 
                'NVFTPuload record 
                db.Show("Deleting old unknown Sequences")
                'Make strSQL empty
                strSQL = ""
                'Add sql command text
                strSQL &= "delete NVSequences "
                strSQL &= "from NVSequences "
                strSQL &= "where ID not in "
                ' Running after the NVFTPupload delete, this also takes the sequences whose upload
                ' rows were removed by date.
                strSQL &= "(select NVSequenceID from NVFTPupload) "

                'execute command
                Using com As New SqlClient.SqlCommand(strSQL, dataConn)

                    com.CommandTimeout = 300
                    iRows += com.ExecuteNonQuery()

                End Using
                '******************************************************************************
                'strSQL to remove all NVImage records that although still referenced by an 
                'NVFTPuload record, have no associated NVSequence record. They have a 
                'non-null NVSequence record but the NVSequence has been deleted.
                db.Show("Deleting Images from old unknown Sequences")
                'Make strSQL empty
                strSQL = ""
                'Add sql command text
                strSQL &= "delete NVImages "
                strSQL &= "from NVImages "
                strSQL &= "where ID not in "
                strSQL &= "(select NVImageID from NVFTPupload) "
                ' Images with a null NVSequenceID are left alone by this step.
                strSQL &= "and NVSequenceID is not null "

                'execute command
                Using com As New SqlClient.SqlCommand(strSQL, dataConn)

                    com.CommandTimeout = 300
                    iRows += com.ExecuteNonQuery()

                End Using

                db.Close()

                Me.Show()

                ' With nothing deleted, the controls are re-enabled so another day count can be
                ' tried. Otherwise Start is hidden and Exit, which sits at the same position, is
                ' shown, so the form runs only once.
                If iRows = 0 Then
                    ' This shows the same cutoff date used in the queries, in the local date
                    ' format.
                    MsgBox("Nothing to delete before " _
                           & CStr(DateAdd(DateInterval.Day, -CDbl(txtDays.Text), Date.Today)), _
                           vbInformation, "Database Reorganisation")
                    btnStart.Enabled = True
                    txtDays.Enabled = True
                    labDelete.Enabled = True
                    labDays.Enabled = True
                Else
                    MsgBox(iRows & " rows deleted. ", vbInformation, "Database Reorganisation")
                    btnStart.Visible = False
                    btnExit.Visible = True
                End If

            End Using

        Catch ex As Exception
            ' This also catches a non-numeric or empty day count, since CDbl throws on the first
            ' query build. The controls return to their starting state so the run can be retried.
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
            btnStart.Enabled = True
            txtDays.Enabled = True
            labDelete.Enabled = True
            labDays.Enabled = True
            btnStart.Visible = True
            btnExit.Visible = False

        End Try

        db.Dispose()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
