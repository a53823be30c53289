' Lets the user pick an image, a terminal and a start date and time, and stores them as an upload
' task in SQL Server. On load, the terminal list is read into the combo first. The controls are
' then either cleared (Add mode) or filled from FTPTaskList. The DisplayID, Note, DateTime_From
' and Image fields of FTPTaskList carry state between the load, the combo handler and the save.
' Saving copies the controls back into FTPTaskList and validates it; in Add mode it then writes a
' photo row followed by an upload row that points at that photo. Database errors are shown in a
' message box or logged, and are not rethrown to the caller.
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Public Class frmPictureSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The load and save handlers compare this with the literal "Add". Any other value, including
    ''' the default, loads FTPTaskList into the controls and makes Save skip the insert.
    ''' </summary>
    Public Mode As String = "Update"
    ''' <summary>
    ''' Shared task record. fillData reads it, Filldetails and the combo handler write DisplayID,
    ''' Note and DateTime_From, and ButSave_Click passes those values to InsertFTPTask.
    ''' </summary>
    Public FTPTaskList As BelvaRaProgClass.FTPClass = New BelvaRaProgClass.FTPClass
    ''' <summary>
    ''' Read once, when the class is first initialized, and used for every connection the form
    ''' opens, including those in the Shared methods.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Loads every NVTerminal row into cbTerminal as a DisplayItem holding the name and ID, in the
    ''' order the server returns them. On an error it writes to the console and to
    ''' frmMain.LogMessage, and keeps whatever items were added before the failure.
    ''' </summary>
    Private Sub FillTerminalCombo()
        Dim cmd As SqlCommand = Nothing
        Dim conn As SqlConnection = New SqlConnection
        Dim rdr As SqlDataReader = Nothing

        Dim strSQL As String

        Try

            conn.ConnectionString = strDBConnection
            conn.Open()

            ' fill combo
            strSQL = "SELECT ID ,Name " & _
            "FROM NVTerminal"

            cmd = New SqlCommand(strSQL, conn)
            rdr = cmd.ExecuteReader()
            Dim item As DisplayItem

            ' Clear do I need this I dont think so 
            cbTerminal.Items.Clear()
            While rdr.Read


                item = New DisplayItem(rdr("Name").ToString(), CInt(rdr("ID")))
                cbTerminal.Items.Add(item)
            End While
            rdr.Close()
            cmd.Dispose()

            Exit Try

        Catch e As Exception
            Console.WriteLine(e.ToString)
            frmMain.LogMessage("ERROR > " & e.ToString)
        Finally
            ' This cleanup runs after an exception as well. The connection is closed only if it is
            ' still open, and then disposed.
            If Not (rdr Is Nothing) Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
            End If
            If Not (cmd Is Nothing) Then
                cmd.Dispose()
            End If
            If Not (conn Is Nothing) Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
        End Try


    End Sub

    Private Sub ButSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSave.Click
        ' Update to the database
        Dim bmpMemStr As New System.IO.MemoryStream
        Dim strFileName As String
        Dim byBitmap() As Byte = Nothing      ' byte array 

        Try
            ' The preview is always re-encoded as JPEG, whatever format the chosen file had. With
            ' no picture loaded, Save throws and the error box appears, leaving byBitmap as
            ' Nothing. ValidateData then fails too, so the user sees two messages.
            PictBPrev.Invalidate()
            PictBPrev.Image.Save(bmpMemStr, ImageFormat.Jpeg)
            byBitmap = bmpMemStr.ToArray()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, " Error")
        Finally
            bmpMemStr.Close()
            bmpMemStr = Nothing
        End Try
        ' Filldetails must run before ValidateData, because validation checks
        ' FTPTaskList.DisplayID, which Filldetails refreshes from the combo.
        Filldetails()
        If ValidateData() Then
            ' Only Add mode writes to the database here. The room ID is passed as "0", and the
            ' task's Note, taken from the path text box, becomes the image name.
            If Mode = "Add" Then
                ' Add Row to DB
                InsertFTPTask(FTPTaskList.ID, byBitmap, FTPTaskList.Note, FTPTaskList.DisplayID, "0", FTPTaskList.DateTime_From)
            End If
        Else
            MsgBox("Details Missing, Enter all the details", MsgBoxStyle.Information, "Note")
        End If

    End Sub

    ''' <summary>
    ''' Runs two statements on one connection: first the photo row, then the upload row that
    ''' references it. They share no transaction, so if the second insert fails, the photo row stays
    ''' in the table. Either failure is shown in a message box and not rethrown.
    ''' </summary>
    Private Shared Sub InsertFTPTask(ByVal FTPID As String, ByVal TmpBitmap() As Byte, ByVal ImageName As String, ByVal TerminalID As String, ByVal RoomID As String, ByVal DateTFrom As Date)
        Dim cmd As SqlCommand = Nothing
        Dim conn As SqlConnection = New SqlConnection
        Dim bmpStr As New System.IO.MemoryStream

        Try
            Dim strSQL As String

            conn.ConnectionString = strDBConnection
            conn.Open()

            ' Save Image Here Big image , insert statement for big picture so that I can get the
            ' return value as the big picture ID and then insert into  Info board
            strSQL = "insert  " + _
                 "into NVBigDPhoto (NVInfoBoardID,NVRoomID,NVTerminalID,Photo) " + _
                 "values (@NVInfoBoardID,@NVRoomID,@NVTerminalID,@Photo); " + _
                 "select ID from NVBigDPhoto where ID = @@IDENTITY"

            ' The batch inserts the photo and then selects its ID through @@IDENTITY, so
            ' ExecuteScalar returns the new photo ID from the trailing SELECT. The board and room
            ' columns are fixed at 0; only the terminal ID and the image bytes come from the
            ' caller.
            cmd = New SqlCommand(strSQL, conn)

            ' add parameters
            With cmd
                .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = CInt(TerminalID)
                .Parameters.Add(New SqlParameter("@Photo", SqlDbType.Image)).Value = TmpBitmap
            End With

            ' The integer ID is converted to String here, then back to Int through the
            ' @NVBigDPhotoID parameter of the second insert.
            Dim ImageID As String = CType(cmd.ExecuteScalar(), String)
            cmd.Dispose()


            ' INSERT into FTPTask
            strSQL = "insert  " + _
            "into NVFTPUpload (DateTime_From, NVTerminalID, TerminalType, " + _
            "NVRoomID, NVPhotoID, NVInfoBoardID, Status, Note, Counter, NVBigDPhotoID) " + _
            "VALUES (@DateTime_From, @NVTerminalID, @TerminalType, " + _
            "@NVRoomID, @NVPhotoID, @NVInfoBoardID, @Status, @Note, @Counter, @NVBigDPhotoID)"

            ' The new task starts with Status "N" and Counter 0. TerminalType and the room, small
            ' photo and board IDs are all 0, and the photo ID from the first insert links the two
            ' rows.
            cmd = New SqlCommand(strSQL, conn)
            With cmd
                .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = DateTFrom
                .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = CInt(TerminalID)
                .Parameters.Add(New SqlParameter("@TerminalType", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVPhotoID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = ImageName
                .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVBigDPhotoID", SqlDbType.Int)).Value = ImageID
            End With

            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch e As Exception
            Console.WriteLine(e.ToString)
            MsgBox(e.Message, MsgBoxStyle.Critical, "General Error")
        Finally

            If Not (cmd Is Nothing) Then
                cmd.Dispose()
            End If
            If Not (conn Is Nothing) Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Rewrites an existing photo row and its upload row, selected by BImageID and FTPID. Status is
    ''' reset to "N" and Counter to 0, while TerminalType keeps its stored value.
    ''' </summary>
    Private Shared Sub UpdateFTPTask(ByVal FTPID As String, ByVal TmpBitmap() As Byte, ByVal ImageName As String, ByVal TerminalID As String, ByVal RoomID As String, ByVal DateTFrom As Date, ByVal BImageID As Integer, ByVal SImageID As Integer)
        Dim cmd As SqlCommand = Nothing
        Dim conn As SqlConnection = New SqlConnection
        Dim bmpStr As New System.IO.MemoryStream

        Try
            Dim strSQL As String

            conn.ConnectionString = strDBConnection
            conn.Open()

            ' Save Image Here Big image 1st
            strSQL = "update NVBigDPhoto set " +
                 "NVInfoBoardID = @NVInfoBoardID, " +
                 "NVRoomID = @NVRoomID, " +
                 "NVTerminalID = @NVTerminalID, " +
                 "Photo = @Photo "
            ' BImageID is an Integer, so concatenating it gives plain digits; for example, 42
            ' yields "where ID = 42".
            strSQL &= "where ID = " & BImageID

            cmd = New SqlCommand(strSQL, conn)

            ' add parameters
            With cmd
                .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = CInt("0")
                .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = CInt(RoomID)
                .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = CInt(TerminalID)
                .Parameters.Add(New SqlParameter("@Photo", SqlDbType.Image)).Value = TmpBitmap
            End With

            cmd.ExecuteNonQuery()
            cmd.Dispose()


            ' Update FTPTask
            strSQL = "update NVFTPUpload SET " +
                "DateTime_From = @DateTime_From, " +
                "NVTerminalID = @NVTerminalID, " +
                "NVRoomID = @NVRoomID, " +
                "NVPhotoID = @NVPhotoID, " +
                "NVInfoBoardID = @NVInfoBoardID, " +
                "Status = @Status, " +
                "Note = @Note, " +
                "Counter = @Counter, " +
                "NVBigDPhotoID = @NVBigDPhotoID "
            ' CInt(FTPID) runs only after the photo update has executed. A non-numeric FTPID
            ' therefore throws with the photo row already changed, and the error is shown in the
            ' message box.
            strSQL &= "where ID = " & CInt(FTPID)

            cmd = New SqlCommand(strSQL, conn)
            With cmd
                .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = DateTFrom
                .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = CInt(TerminalID)
                .Parameters.Add(New SqlParameter("@NVRoomID", SqlDbType.Int)).Value = CInt(RoomID)
                .Parameters.Add(New SqlParameter("@NVPhotoID", SqlDbType.Int)).Value = SImageID
                .Parameters.Add(New SqlParameter("@NVInfoBoardID", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@Status", SqlDbType.Char)).Value = "N"
                .Parameters.Add(New SqlParameter("@Note", SqlDbType.VarChar, 100)).Value = ImageName
                .Parameters.Add(New SqlParameter("@Counter", SqlDbType.Int)).Value = 0
                .Parameters.Add(New SqlParameter("@NVBigDPhotoID", SqlDbType.Int)).Value = BImageID
            End With

            cmd.ExecuteNonQuery()
            cmd.Dispose()

        Catch e As Exception
            Console.WriteLine(e.ToString)
            MsgBox(e.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not (cmd Is Nothing) Then
                cmd.Dispose()
            End If
            If Not (conn Is Nothing) Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
        End Try


    End Sub

    Private Sub PicUPload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The combo must be filled first, because fillData selects the task's terminal by
        ' searching the combo items.
        FillTerminalCombo()
        If Mode = "Add" Then
            ClearForm()
        Else
            fillData()
        End If

    End Sub

    ''' <summary>
    ''' Resets the form for a new task: both pickers start at the current moment and the path and
    ''' preview are emptied.
    ''' </summary>
    Private Sub ClearForm()
        Dt_Date.Value = Now
        Dt_time.Value = Now
        TxtBoxPictPath.Text = ""
        PictBPrev.Image = Nothing
    End Sub

    ''' <summary>
    ''' Shows the stored task. FTPTaskList.Image must not be Nothing, because the stream is built
    ''' before the Try. Bytes that do not decode as an image are ignored and leave the preview as it
    ''' was.
    ''' </summary>
    Private Sub fillData()
        Dt_Date.Value = FTPTaskList.DateTime_From
        Dt_time.Value = FTPTaskList.DateTime_From
        TxtBoxPictPath.Text = FTPTaskList.Note
        FindItemByID(cbTerminal, FTPTaskList.DisplayID)
        Dim bRet() As Byte       ' byte array to put it back in
        Dim bmpMemStr As System.IO.MemoryStream

        bRet = FTPTaskList.Image
        bmpMemStr = New System.IO.MemoryStream(bRet)
        Try
            PictBPrev.Image = Image.FromStream(bmpMemStr)
        Catch ex As Exception
            ' do nothing for now
        Finally
            bmpMemStr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the preview encoded in its own format (RawFormat), unlike the JPEG encoding in
    ''' ButSave_Click. On failure it shows the error and returns Nothing.
    ''' </summary>
    Private Function getImage() As Byte()
        Dim bmpMemStr As New System.IO.MemoryStream
        Dim byBitmap() As Byte = Nothing      ' byte array

        Try
            PictBPrev.Image.Save(bmpMemStr, PictBPrev.Image.RawFormat)
            byBitmap = bmpMemStr.ToArray()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, " Error")
        Finally
            bmpMemStr.Close()
            bmpMemStr = Nothing
        End Try
        Return byBitmap
    End Function
    

    ''' <summary>
    ''' Copies the controls into FTPTaskList. CDate parses with the current culture, so the joined
    ''' text must be a date that culture can read. With no terminal selected, DisplayID keeps its
    ''' previous value.
    ''' </summary>
    Private Sub Filldetails()
        ' Date and time text are joined with a space. The time picker shows HH:mm, so seconds are
        ' dropped.
        FTPTaskList.DateTime_From = CDate(Dt_Date.Text & " " & Dt_time.Text)
        If cbTerminal.SelectedIndex >= 0 Then
            FTPTaskList.DisplayID = CType(cbTerminal.Items(cbTerminal.SelectedIndex), DisplayItem).ID
        End If
        FTPTaskList.Note = TxtBoxPictPath.Text
    End Sub

    ' find a item in a combo selector based on Id and not the value..
    Private Sub FindItemByID(ByVal cbCombo As System.Windows.Forms.ComboBox, ByVal strID As String)
        ' Linear scan that stops at the first item whose ID equals strID. For example, items with
        ' IDs 3, 7 and 9 and strID "7" select index 1 and end the loop with i = 2. Every item must
        ' be a DisplayItem and strID must be numeric, or the cast or CInt throws. When called on
        ' cbTerminal, selecting an item also raises cbTerminal_SelectedIndexChanged.
        Dim bGotit As Boolean
        Dim i As Integer
        Dim li As New DisplayItem

        Do While Not bGotit And i <= (cbCombo.Items.Count - 1)
            li = CType(cbCombo.Items(i), DisplayItem)
            If li.ID = CInt(strID) Then
                cbCombo.SelectedIndex = i
                bGotit = True
            End If
            i += 1
        Loop
        ' DisplayName is read before the no-match reset below, so it holds whatever text the combo
        ' showed at that moment.
        FTPTaskList.DisplayName = cbCombo.Text
        If Not bGotit Then
            cbCombo.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Keeps FTPTaskList.DisplayID in step with the user's choice. Clearing the selection (index
    ''' -1) leaves the last ID in place.
    ''' </summary>
    Private Sub cbTerminal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTerminal.SelectedIndexChanged
        If cbTerminal.SelectedIndex >= 0 Then
            FTPTaskList.DisplayID = CType(cbTerminal.Items(cbTerminal.SelectedIndex), DisplayItem).ID
        End If
    End Sub


    Private Function ValidateData() As Boolean
        ' All four tests are evaluated, because the code uses And rather than AndAlso. A terminal
        ' ID of 0 or below counts as missing, and so does an empty preview.
        If FTPTaskList.DisplayID > 0 And Dt_Date.Text <> "" And Dt_time.Text <> "" And Not PictBPrev.Image Is Nothing Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' FilterIndex is 1-based, so 3 preselects the JPEG filter. Only the preview changes here; the
    ''' path text box, which is saved as the task note, keeps whatever the user typed.
    ''' </summary>
    Private Sub BtnSelPict_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelPict.Click
        With OpenFileDialog1
            .RestoreDirectory = False
            'Set the file filter on the OpenFileDialog Box.
            .Filter = "Bitmaps|*.bmp|GIFs|*.gif|JPEGs|*.jpg"
            'Set the File filter index on the OpenFileDialog Box
            .FilterIndex = 3
        End With
        'Use the ShowDialog method to show the dialog box.
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            PictBPrev.Image = Image.FromFile(OpenFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Trims the value and returns the literal NULL for empty or blank input. Otherwise it wraps
    ''' the trimmed text in single quotes; for example, "  abc " becomes 'abc'.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As String
        If strValue.Trim = "" Then
            Return "NULL"
        Else
            Return "'" & strValue.Trim & "'"
        End If
    End Function


End Class
