' Windows form that maintains scheduled info texts. Each text has up to five lines and a remark in
' NVInfoText, plus one NVInfoTextSchedule row per target terminal holding the shared from/to range
' and a published flag. The date picker drives FillInfoTextSchedule, which lists the texts whose
' range covers that day and resolves each text's terminal names through GetDisplays; picking a row
' loads it into the editor through PopulateForm and PopulateDisplayList. Saving goes through
' IsValidForm and DBInsertInfoText (an edit also calls DeleteInfoText), and each save or delete
' marks the displays as stale through PDupdated until BuildDisplays regenerates them. The fields
' strMode and intInfoTextID carry the editor state between these handlers, and ClearForm resets
' it.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports talvaTix

Public Class frmInfoText

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' True when NVConfig reports the displays as rebuilt; only PDupdated assigns it, keeping it in
    ''' step with the Commit button's look.
    ''' </summary>
    Private bolBDUpdated As Boolean
    ''' <summary>
    ''' Editor mode: "Add" after New, "update" after picking a list row; btnSave treats any value
    ''' other than "Add" as an edit.
    ''' </summary>
    Private strMode As String
    Private intSelectedTerminalID As Integer
    ''' <summary>
    ''' ID of the text loaded into the editor, taken from the selected row's first column; ClearForm
    ''' sets it back to 0.
    ''' </summary>
    Private intInfoTextID As Integer
    Private intInfoTextScheduleID As Integer
    ''' <summary>
    ''' Set from NVConfig.AutoUpdateBigDisp by ReadConfig: True for any non-zero value, False for
    ''' zero or null.
    ''' </summary>
    Private bolAutoBD As Boolean
    ''' <summary>
    ''' Day count handed to the public, group and cluster display builders in BuildDisplays.
    ''' </summary>
    Private intDaysInAdvance As Integer = 5
    ''' <summary>
    ''' Field initializers run when the form is constructed, so frmMain.strDBConnection must already
    ''' hold the connection string before this form is created; a later reassignment in frmMain does
    ''' not reach this copy.
    ''' </summary>
    Private strDBConnection As String = frmMain.strDBConnection

    Private Sub frmInfoText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ReadConfig runs first so the Commit button shows the stored rebuilt state before the
        ' lists are filled.
        ReadConfig()
        ' Save and Delete flag the rebuild through talvaTix's shared settings, so they are set here.
        Dim objDisplays As New belvaRaScreen.Displays(frmMain.bolLicenseValid, frmMain.strDoNotShow, frmMain.bolShowNextEvent, frmMain.intPreStart, frmMain.intPostEnd, frmMain.intQuality, frmMain.intBrightness, frmMain.viewMAXModule, frmMain.dblDefaultStartTime, frmMain.dblDefaultEndTime, strDBConnection)
        FillDisplayList()
        FillInfoTextSchedule(dtpSelectDate.Value)
        btnSave.Enabled = False
        btnCancel.Enabled = False
        btnDelete.Enabled = False
        ' When this changes the check state it raises radToday_CheckedChanged, which locks the
        ' range pickers to the whole selected day, so a new text defaults to that range.
        radToday.Checked = True
    End Sub

    ''' <summary>
    ''' Reads NVConfig and applies only the first row returned: AutoUpdateBigDisp fills bolAutoBD
    ''' and BigDisplayUpdated is passed to PDupdated, with null treated as 0. With no row, both stay
    ''' untouched. Only SqlException is caught here.
    ''' </summary>
    Private Function ReadConfig() As Boolean
        ' read database and its settings
        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlConn As SqlConnection
        Dim sqlRead As SqlDataReader = Nothing
        Dim strSQL As String

        Try
            strSQL = "select "
            strSQL &= "AutoUpdateBigDisp, BigDisplayUpdated, BigDispAllRoom "
            strSQL &= "from NVConfig "
            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlRead = sqlCmd.ExecuteReader()
            If sqlRead.Read() Then
                If Not IsDBNull(sqlRead("AutoUpdateBigDisp")) Then
                    If CInt(sqlRead("AutoUpdateBigDisp")) = 0 Then bolAutoBD = False Else bolAutoBD = True
                Else
                    bolAutoBD = False
                End If
                If Not IsDBNull(sqlRead("BigDisplayUpdated")) Then
                    If CInt(sqlRead("BigDisplayUpdated")) = 0 Then PDupdated(False) Else PDupdated(True)
                Else
                    PDupdated(False)
                End If
            End If

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

        Catch ex As SqlException
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Function

    ''' <summary>
    ''' Fills the checked list box with DisplayItem entries (name shown, terminal ID kept) for
    ''' top-level terminals that allow info text: SubDisplay null or 0 and AllowInfoText = 1,
    ''' ordered by name. Terminals outside this filter can never be checked, so PopulateDisplayList
    ''' passes over their schedule rows and a save writes none for them.
    ''' </summary>
    Private Sub FillDisplayList()

        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlConn As SqlConnection
        Dim sqlRead As SqlDataReader = Nothing
        Dim strSQL As String
        Dim objItem As DisplayItem

        Try
            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            strSQL = "select "
            strSQL &= "ID, Name "
            strSQL &= "from NVTerminal "
            strSQL &= "where ("
            strSQL &= "NVTerminal.SubDisplay is null "
            strSQL &= "or NVTerminal.SubDisplay = 0)"
            strSQL &= "and AllowInfoText = 1 "
            strSQL &= "order by Name "

            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlRead = sqlCmd.ExecuteReader
            clbDisplays.Items.Clear()
            While sqlRead.Read
                objItem = New DisplayItem(sqlRead("Name").ToString, CInt(sqlRead("ID")))
                clbDisplays.Items.Add(objItem)
            End While
            ' Selecting the first item only moves the highlight; it does not check it, so
            ' IsValidForm still demands an explicit check.
            If clbDisplays.Items.Count > 0 Then clbDisplays.SelectedIndex = 0

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Lists every info text whose schedule covers datSelected. CONVERT style 112 cuts both
    ''' schedule bounds to yyyyMMdd strings, which are compared with the same-format parameter; that
    ''' format sorts as text in date order, so only the day counts: a range from the 1st 22:00 to
    ''' the 3rd 01:00 appears for the 1st, 2nd and 3rd. Because a text has one schedule row per
    ''' terminal, DISTINCT folds those into one list row as long as Published and both times agree
    ''' across terminals.
    ''' </summary>
    Private Sub FillInfoTextSchedule(ByVal datSelected As Date)
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlRead As SqlDataReader = Nothing
        Dim objItem As ListViewItem
        Dim strSQL As String

        Try
            sqlConn.ConnectionString = strDBConnection
            sqlConn.Open()
            strSQL = "select distinct "
            strSQL &= "InfoText1, Published, "
            strSQL &= "NVInfoText.ID as InfoTextID, "
            strSQL &= "DateTime_From as StartTime, DateTime_To as EndTime "
            strSQL &= "from NVInfoText, NVInfoTextSchedule "
            strSQL &= "where NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
            strSQL &= "and CONVERT(varchar,NVInfoTextSchedule.DateTime_From,112) <= @SelectedDate "
            strSQL &= "and CONVERT(varchar,NVInfoTextSchedule.DateTime_To,112) >= @SelectedDate "
            strSQL &= "order by NVInfoTextSchedule.DateTime_From "

            sqlCmd = New SqlCommand(strSQL, sqlConn)
            ' Formatted with the same yyyyMMdd pattern as style 112 so the string comparisons in
            ' the query line up; the 8-character size fits it exactly.
            sqlCmd.Parameters.Add(New SqlParameter("@SelectedDate", SqlDbType.VarChar, 8)).Value = Format(datSelected, "yyyyMMdd")
            sqlRead = sqlCmd.ExecuteReader
            lsvInfoTextTasks.Items.Clear()
            While sqlRead.Read
                objItem = New ListViewItem
                ' Published rows show in the normal text colour and unpublished ones in red; a
                ' null flag keeps the ListView default.
                If Not IsDBNull(sqlRead("Published")) Then
                    If CBool(sqlRead("Published")) = True Then
                        objItem.ForeColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                    Else
                        objItem.ForeColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Red)
                    End If
                End If
                ' Setting .Text already fills subitem 0, and each Add appends an empty subitem so
                ' the index set on the next line exists. The result is 0 ID, 1 short start, 2
                ' display names, 3 first text line, 4 full start, 5 full end, plus trailing empty
                ' ones. lsvInfoTextTasks_SelectedIndexChanged reads indices 0, 4 and 5 back, so
                ' this order must be kept.
                With objItem
                    .Text = sqlRead("InfoTextID").ToString
                    .SubItems.Add("")
                    .SubItems(0).Text = sqlRead("InfoTextID").ToString
                    .SubItems.Add("")
                    ' Keeps the first five characters of the culture's short date, e.g. "dd.MM"
                    ' out of "dd.MM.yyyy", followed by the short time.
                    .SubItems(1).Text = Strings.Left(CDate(sqlRead("StartTime")).ToShortDateString, 5) + " " + CDate(sqlRead("StartTime")).ToShortTimeString
                    .SubItems.Add("")
                    ' GetDisplays opens its own connection because this reader is still open on
                    ' sqlConn; it adds one query per listed row.
                    .SubItems(2).Text = GetDisplays(CInt(sqlRead("InfoTextID")))
                    .SubItems.Add("")
                    .SubItems(3).Text = sqlRead("InfoText1").ToString
                    .SubItems.Add("")
                    ' Full date and time strings kept for the editor, which parses them back with
                    ' CDate in the same culture.
                    .SubItems(4).Text = CDate(sqlRead("StartTime")).ToString
                    .SubItems.Add("")
                    .SubItems(5).Text = CDate(sqlRead("EndTime")).ToString
                    .SubItems.Add("")
                End With
                lsvInfoTextTasks.Items.Add(objItem)
            End While

            sqlRead.Close()
            sqlCmd.Dispose()

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' The Finally block closes whatever is still open, which covers the exception path
            ' where the closes above were skipped.
            If Not sqlRead Is Nothing Then If Not sqlRead.IsClosed Then sqlRead.Close()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the names of all terminals scheduled for the text, joined with ", " in reader order:
    ''' rows A and B give "A, B", and no rows give an empty string. On error the message box shows
    ''' the full exception text, and the names collected so far are returned without the final trim.
    ''' </summary>
    Private Function GetDisplays(ByVal intInfoTextID As Integer) As String
        Dim strOutput As String = ""
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlRead As SqlDataReader = Nothing
        Dim strSQL As String

        Try
            sqlConn.ConnectionString = strDBConnection
            sqlConn.Open()
            strSQL = "select "
            strSQL &= "Name, NVInfoText.ID InfoTextID "
            strSQL &= "from NVTerminal, NVInfoTextSchedule, NVInfoText "
            strSQL &= "where NVTerminal.ID = NVInfoTextSchedule.NVTerminalID "
            strSQL &= "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
            strSQL &= "and NVInfoText.ID = @InfoTextID "
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.Add(New SqlParameter("@InfoTextID", SqlDbType.Int)).Value = intInfoTextID
            sqlRead = sqlCmd.ExecuteReader
            While sqlRead.Read
                strOutput &= sqlRead("Name").ToString & ", "
            End While
            sqlRead.Close()
            sqlCmd.Dispose()
            ' TrimEnd removes every trailing comma and space character, not just the last
            ' separator, so a final name that itself ends in either character loses it.
            Dim ch As Char() = ", ".ToCharArray
            strOutput = strOutput.TrimEnd(ch)

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not sqlRead Is Nothing Then If Not sqlRead.IsClosed Then sqlRead.Close()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
        Return strOutput
    End Function


    ''' <summary>
    ''' Changing the picker value raises dtpSelectDate_ValueChanged, which resets the editor and
    ''' reloads the list.
    ''' </summary>
    Private Sub btnDateUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateUp.Click
        dtpSelectDate.Value = dtpSelectDate.Value.AddDays(1)
    End Sub

    Private Sub btnDateDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateDown.Click
        dtpSelectDate.Value = dtpSelectDate.Value.AddDays(-1)
    End Sub

    ''' <summary>
    ''' Starts a new text. The editor keeps whatever range and checks it currently holds, and Delete
    ''' stays off because nothing stored is selected.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        strMode = "Add"
        panInfoText.Enabled = True
        btnSave.Enabled = True
        btnCancel.Enabled = True
        btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Discards the edits and reloads the list, which also removes the list selection.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearForm()
        btnCancel.Enabled = False
        btnSave.Enabled = False
        btnDelete.Enabled = False
        FillInfoTextSchedule(dtpSelectDate.Value)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim datStartDate As Date
        Dim datEndDate As Date

        ' Validation runs before any control is disabled, so a rejected save leaves the editor
        ' open for correction.
        If Not IsValidForm() Then Exit Sub

        panInfoText.Enabled = False
        btnCancel.Enabled = False
        btnSave.Enabled = False
        btnDelete.Enabled = False
        ' Start and end are rebuilt by joining each date picker's text with its time picker's text
        ' and parsing the result with CDate under the current culture.
        datStartDate = CDate(dtpDateFrom.Text + " " + cdtTimeFrom.Text)
        datEndDate = CDate(dtpDateTo.Text + " " + cdtTimeTo.Text)
        If strMode = "Add" Then
            DBInsertInfoText(datStartDate, datEndDate)
        Else
            ' An edit is a fresh insert followed by a delete of the old text, so the saved text
            ' gets a new ID, and the old text stays when the insert fails. Only the displays
            ' checked now receive schedule rows; terminals hidden from clbDisplays lose theirs.
            Dim intOldInfoTextID As Integer = intInfoTextID
            ' The old ID is copied before the insert because DBInsertInfoText's Finally calls
            ' ClearForm, which sets intInfoTextID to 0.
            If DBInsertInfoText(datStartDate, datEndDate) Then
                DeleteInfoText(intOldInfoTextID)
                FillInfoTextSchedule(dtpSelectDate.Value)
            End If
        End If
        ' Both paths mark the displays as stale: UpdateConfig receives 0 here and 1 only after a
        ' successful BuildDisplays, and PDupdated(False) turns the Commit button crimson. These
        ' lines run even when the insert failed.
        belvaRaScreen.Displays.UpdateConfig(0)
        PDupdated(False)
    End Sub

    ''' <summary>
    ''' Resets the editor to a one-hour custom range starting at the selected date and unchecks all
    ''' displays. Checking radCustom may raise radCustom_CheckedChanged, which writes the same
    ''' values and enables the pickers. Both IDs go back to 0.
    ''' </summary>
    Private Sub ClearForm()
        Try
            dtpDateFrom.Value = dtpSelectDate.Value
            dtpDateTo.Value = dtpSelectDate.Value.AddHours(1)
            cdtTimeFrom.Value = dtpSelectDate.Value
            cdtTimeTo.Value = dtpSelectDate.Value.AddHours(1)
            radCustom.Checked = True
            panInfoText.Enabled = False
            btnSave.Enabled = False
            btnDelete.Enabled = False
            btnCancel.Enabled = False
            txtInfoText1.Text = ""
            txtInfoText2.Text = ""
            txtInfoText3.Text = ""
            txtInfoText4.Text = ""
            txtInfoText5.Text = ""
            txtRemark.Text = ""
            intInfoTextID = 0
            intInfoTextScheduleID = 0
            ClearDisplayList()
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the five text lines and the remark of one text into the editor, then re-checks its
    ''' displays. The first connection is fully closed before PopulateDisplayList opens its own. If
    ''' no row matches, the text boxes stay as they were, which after the caller's ClearForm means
    ''' empty.
    ''' </summary>
    Private Sub PopulateForm(ByVal intInfoTextID As Integer)
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlRead As SqlDataReader = Nothing
        Dim strSQL As String

        Try
            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            strSQL = "select "
            strSQL &= "InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Remark "
            strSQL &= "from NVInfoText "
            strSQL &= "where ID = @InfoTextID "

            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.Add(New SqlParameter("@InfoTextID", SqlDbType.Int)).Value = intInfoTextID
            sqlRead = sqlCmd.ExecuteReader
            If sqlRead.Read Then
                txtInfoText1.Text = sqlRead("InfoText1").ToString
                txtInfoText2.Text = sqlRead("InfoText2").ToString
                txtInfoText3.Text = sqlRead("InfoText3").ToString
                txtInfoText4.Text = sqlRead("InfoText4").ToString
                txtInfoText5.Text = sqlRead("InfoText5").ToString
                txtRemark.Text = sqlRead("Remark").ToString
            End If

            sqlRead.Close()
            sqlConn.Close()
            sqlCmd.Dispose()
            sqlConn.Dispose()

            ' Unchecking first makes the checks match only this text's terminals and not those of
            ' a text loaded earlier.
            ClearDisplayList()
            PopulateDisplayList(intInfoTextID)

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not sqlRead Is Nothing Then If Not sqlRead.IsClosed Then sqlRead.Close()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every display without removing any, so indices stay aligned with the DisplayItem
    ''' entries.
    ''' </summary>
    Private Sub ClearDisplayList()
        Dim iCount As Integer
        For iCount = 0 To clbDisplays.Items.Count - 1
            clbDisplays.SetItemChecked(iCount, False)
        Next
    End Sub

    ''' <summary>
    ''' Checks each list entry whose terminal has a schedule row for the text. Every returned
    ''' terminal ID is compared against all list items, so the cost is rows times items; IDs with no
    ''' matching item, such as sub-displays, are passed over.
    ''' </summary>
    Private Sub PopulateDisplayList(ByVal intInfoTextID As Integer)
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim sqlReader As SqlDataReader = Nothing
        Dim strSql As String
        Dim iCount As Integer

        Try
            sqlConn.ConnectionString = strDBConnection
            sqlConn.Open()

            strSql = "select "
            strSql &= "NVTerminal.ID TerminalID "
            strSql &= "from NVTerminal, NVInfoTextSchedule, NVInfoText "
            strSql &= "where NVTerminal.ID = NVInfoTextSchedule.NVTerminalID "
            strSql &= "and NVInfoTextSchedule.NVInfoTextID = NVInfoText.ID "
            strSql &= "and NVInfoText.ID = @InfoTextID "

            sqlCmd = New SqlCommand(strSql, sqlConn)
            sqlCmd.Parameters.Add(New SqlParameter("@InfoTextID", SqlDbType.Int)).Value = intInfoTextID
            sqlReader = sqlCmd.ExecuteReader()

            While sqlReader.Read
                For iCount = 0 To clbDisplays.Items.Count - 1
                    If CInt(sqlReader("TerminalID")) = CType(clbDisplays.Items(iCount), DisplayItem).ID Then clbDisplays.SetItemChecked(iCount, True)
                Next
            End While

            sqlReader.Close()
            sqlCmd.Dispose()

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not sqlReader Is Nothing Then If Not sqlReader.IsClosed Then sqlReader.Close()
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Sub

    Private Function DBInsertInfoText(ByVal datStartDate As Date, ByVal datEndDate As Date) As Boolean
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim intiCount As Integer
        ' Local ID for the new row; it hides the form field of the same name, which this method
        ' does not change directly.
        Dim intInfoTextID As Integer
        Dim intTerminalID As Integer
        Dim strSQL As String

        Try
            sqlConn.ConnectionString = strDBConnection
            sqlConn.Open()

            strSQL = "insert "
            strSQL &= "into NVInfoText "
            strSQL &= "(InfoText1, InfoText2, InfoText3, InfoText4, InfoText5, Remark) "
            strSQL &= "values "
            strSQL &= "(@InfoText1, @InfoText2, @InfoText3, @InfoText4, @InfoText5, @Remark); "
            strSQL &= "select ID from NVInfoText where ID = @@IDENTITY"

            sqlCmd = New SqlCommand(strSQL, sqlConn)
            With sqlCmd
                .Parameters.Add(New SqlParameter("@InfoText1", SqlDbType.NVarChar)).Value = txtInfoText1.Text
                .Parameters.Add(New SqlParameter("@InfoText2", SqlDbType.NVarChar)).Value = txtInfoText2.Text
                .Parameters.Add(New SqlParameter("@InfoText3", SqlDbType.NVarChar)).Value = txtInfoText3.Text
                .Parameters.Add(New SqlParameter("@InfoText4", SqlDbType.NVarChar)).Value = txtInfoText4.Text
                .Parameters.Add(New SqlParameter("@InfoText5", SqlDbType.NVarChar)).Value = txtInfoText5.Text
                .Parameters.Add(New SqlParameter("@Remark", SqlDbType.NVarChar)).Value = txtRemark.Text
            End With
            intInfoTextID = CInt(sqlCmd.ExecuteScalar)
            sqlCmd.Dispose()

            strSQL = "insert "
            strSQL &= "into NVInfoTextSchedule "
            strSQL &= "(NVTerminalID, NVInfoTextID, "
            strSQL &= "DateTime_From, DateTime_To, Published) "
            strSQL &= "values "
            strSQL &= "(@NVTerminalID, @NVInfoTextID, "
            strSQL &= "@DateTime_From, @DateTime_To, @Published) "

            ' CheckedIndices yields positions in clbDisplays.Items, which are mapped back to
            ' terminal IDs through the DisplayItem entries; three checked displays give three
            ' schedule rows.
            For Each intiCount In clbDisplays.CheckedIndices
                intTerminalID = CType(clbDisplays.Items(intiCount), DisplayItem).ID
                sqlCmd = New SqlCommand(strSQL, sqlConn)
                With sqlCmd
                    .Parameters.Add(New SqlParameter("@NVInfoTextID", SqlDbType.Int)).Value = intInfoTextID
                    .Parameters.Add(New SqlParameter("@NVTerminalID", SqlDbType.Int)).Value = intTerminalID
                    .Parameters.Add(New SqlParameter("@DateTime_From", SqlDbType.DateTime, 8)).Value = datStartDate
                    .Parameters.Add(New SqlParameter("@DateTime_To", SqlDbType.DateTime, 8)).Value = datEndDate
                    .Parameters.Add(New SqlParameter("@Published", SqlDbType.Bit)).Value = True
                End With
                sqlCmd.ExecuteScalar()
                sqlCmd.Dispose()
            Next

            ' Reached only after every row was written, and called before the return value is set.
            belvaRaScreen.Displays.UpdateInfoText(1)
            DBInsertInfoText = True

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            ' The Finally always clears the editor and reloads the list, whether or not the insert
            ' succeeded, so btnSave does not refresh the list in Add mode.
            ClearForm()
            FillInfoTextSchedule(dtpSelectDate.Value)
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Removes a text's schedule rows first and then the text itself, so no schedule row is left
    ''' pointing at a deleted text. The row counts are read but not checked; an ID with no rows
    ''' deletes nothing and raises no error.
    ''' </summary>
    Private Sub DeleteInfoText(ByVal intInfoTextID As Integer)
        Dim sqlConn As New SqlConnection
        Dim sqlCmd As SqlCommand = Nothing
        Dim intRowsAffected As Integer
        Dim strSQL As String

        Try
            sqlConn = New SqlConnection(strDBConnection)
            sqlConn.Open()
            strSQL = "delete "
            strSQL &= "from NVInfoTextSchedule "
            strSQL &= "where NVInfoTextID = @InfoTextID "
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.Add(New SqlParameter("@InfoTextID", SqlDbType.Int)).Value = intInfoTextID
            intRowsAffected = sqlCmd.ExecuteNonQuery
            sqlCmd.Dispose()

            strSQL = "delete "
            strSQL &= "from NVInfoText "
            strSQL &= "where ID = @InfoTextID "
            sqlCmd = New SqlCommand(strSQL, sqlConn)
            sqlCmd.Parameters.Add(New SqlParameter("@InfoTextID", SqlDbType.Int)).Value = intInfoTextID
            intRowsAffected = sqlCmd.ExecuteNonQuery
            sqlCmd.Dispose()

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not sqlCmd Is Nothing Then sqlCmd.Dispose()
            If Not sqlConn Is Nothing Then
                If sqlConn.State <> ConnectionState.Closed Then sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records whether the displays are rebuilt and styles the Commit button to match. True gives
    ''' black on the control colour at 8 pt; False moves the focus to the button and shows bold
    ''' white on crimson at 9 pt.
    ''' </summary>
    Private Sub PDupdated(ByVal bolValue As Boolean)
        bolBDUpdated = bolValue
        With btnCommit
            If bolValue Then
                .ForeColor = System.Drawing.Color.Black
                .BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                .Font = New Font("Tahoma", 8, FontStyle.Regular)
            Else
                .Focus()
                .ForeColor = System.Drawing.Color.White
                .BackColor = System.Drawing.Color.Crimson
                .Font = New Font("Tahoma", 9, FontStyle.Bold)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The editor range moves to the new day before ClearForm, which switches to radCustom;
    ''' checking radToday afterwards sets the whole day from 00:00 to 23:59.
    ''' </summary>
    Private Sub dtpSelectDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpSelectDate.ValueChanged
        dtpDateFrom.Value = dtpSelectDate.Value
        dtpDateTo.Value = dtpSelectDate.Value
        ClearForm()
        radToday.Checked = True
        FillInfoTextSchedule(dtpSelectDate.Value)
    End Sub

    ''' <summary>
    ''' Loads the highlighted row into the editor in update mode. The ID and both bounds are parsed
    ''' back from subitems 0, 4 and 5, as written by FillInfoTextSchedule, so the range fields
    ''' change here before PopulateForm fills the text and the display checks. An empty selection,
    ''' as during a list reload, only disables Delete.
    ''' </summary>
    Private Sub lsvInfoTextTasks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvInfoTextTasks.SelectedIndexChanged
        Try
            If lsvInfoTextTasks.SelectedItems.Count > 0 Then
                strMode = "update"
                ClearForm()
                intInfoTextID = CInt(lsvInfoTextTasks.SelectedItems(0).SubItems(0).Text)
                dtpDateFrom.Value = CDate(lsvInfoTextTasks.SelectedItems(0).SubItems(4).Text)
                dtpDateTo.Value = CDate(lsvInfoTextTasks.SelectedItems(0).SubItems(5).Text)
                cdtTimeFrom.Value = CDate(lsvInfoTextTasks.SelectedItems(0).SubItems(4).Text)
                cdtTimeTo.Value = CDate(lsvInfoTextTasks.SelectedItems(0).SubItems(5).Text)
                btnDelete.Enabled = True
                btnCancel.Enabled = True
                PopulateForm(intInfoTextID)
                panInfoText.Enabled = True
                btnSave.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the text last loaded into the editor, then resets the editor, reloads the list and
    ''' marks the displays stale in the same way as a save.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        btnDelete.Enabled = False
        DeleteInfoText(intInfoTextID)
        ClearForm()
        FillInfoTextSchedule(dtpSelectDate.Value)
        belvaRaScreen.Displays.UpdateConfig(0)
        PDupdated(False)
    End Sub

    Private Sub radCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCustom.CheckedChanged
        If radCustom.Checked = True Then
            dtpDateFrom.Enabled = True
            dtpDateTo.Enabled = True
            cdtTimeFrom.Enabled = True
            cdtTimeTo.Enabled = True
            dtpDateFrom.Value = dtpSelectDate.Value
            dtpDateTo.Value = dtpSelectDate.Value.AddHours(1)
            cdtTimeFrom.Value = dtpSelectDate.Value
            cdtTimeTo.Value = dtpSelectDate.Value.AddHours(1)
        End If
    End Sub

    Private Sub radToday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radToday.CheckedChanged
        If radToday.Checked = True Then
            dtpDateFrom.Enabled = False
            dtpDateTo.Enabled = False
            cdtTimeFrom.Enabled = False
            cdtTimeTo.Enabled = False
            dtpDateFrom.Value = dtpSelectDate.Value
            dtpDateTo.Value = dtpSelectDate.Value
            cdtTimeFrom.Value = dtpSelectDate.Value.Date
            ' 1439 minutes is 23 h 59 min, so the range runs from midnight to 23:59 of the
            ' selected day.
            cdtTimeTo.Value = dtpSelectDate.Value.Date.AddMinutes(1439)
        End If
    End Sub

    Private Sub radTomorrow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radTomorrow.CheckedChanged
        If radTomorrow.Checked = True Then
            dtpDateFrom.Enabled = False
            dtpDateTo.Enabled = False
            cdtTimeFrom.Enabled = False
            cdtTimeTo.Enabled = False
            ' Only the date pickers move to the next day; the time pickers hold 00:00 and 23:59 on
            ' the selected day, and btnSave joins the date pickers' text with the time pickers'
            ' text.
            dtpDateFrom.Value = dtpSelectDate.Value.Date.AddDays(1)
            dtpDateTo.Value = dtpSelectDate.Value.Date.AddDays(1)
            cdtTimeFrom.Value = dtpSelectDate.Value.Date
            cdtTimeTo.Value = dtpSelectDate.Value.Date.AddMinutes(1439)
        End If
    End Sub

    ''' <summary>
    ''' The whole form is disabled during the rebuild so no other handler runs in between;
    ''' BuildDisplays catches its own exceptions, so the form is re-enabled after a failed build as
    ''' well.
    ''' </summary>
    Private Sub btnCommit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommit.Click
        Me.Enabled = False
        BuildDisplays()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Only the first text line and at least one checked display are required; the other lines, the
    ''' remark and the range are not checked here.
    ''' </summary>
    Private Function IsValidForm() As Boolean
        If txtInfoText1.Text = "" Then
            MsgBox("The First InfoText is required.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If clbDisplays.CheckedItems.Count = 0 Then
            MsgBox("Please select at least one displays.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Regenerates the display outputs in a fixed order: room boards, then public, group and
    ''' cluster displays, the last three looking intDaysInAdvance days ahead. An instance is
    ''' constructed from frmMain's settings and the connection string before the shared calls on the
    ''' Displays type. UpdateConfig(1) and PDupdated(True) are reached only when all four steps
    ''' succeed, so after a failure the Commit button stays crimson and the error also goes to
    ''' frmMain's log.
    ''' </summary>
    Private Sub BuildDisplays()
        ' creates public display
        Dim frmPleaseWait As frmPleaseWait = Nothing
        Dim objViewMAXDisplay As belvaRaScreen.Displays
        Try
            frmPleaseWait = New frmPleaseWait
            frmPleaseWait.StartPosition = FormStartPosition.CenterScreen
            objViewMAXDisplay = New belvaRaScreen.Displays( _
                                        frmMain.bolLicenseValid, _
                                        frmMain.strDoNotShow, _
                                        frmMain.bolShowNextEvent, _
                                        frmMain.intPreStart, _
                                        frmMain.intPostEnd, _
                                        frmMain.intQuality, _
                                        frmMain.intBrightness, _
                                        frmMain.viewMAXModule, _
                                        frmMain.dblDefaultStartTime, _
                                        frmMain.dblDefaultEndTime, _
                                        strDBConnection)
            ' Each Show passes the caption of the step about to run to the waiting form.
            frmPleaseWait.Show("Creating Room Boards")
            belvaRaScreen.Displays.UpdateRoomBoards()
            frmPleaseWait.Show("Creating Public Display")
            belvaRaScreen.Displays.UpdatePublicDisplays(intDaysInAdvance)
            frmPleaseWait.Show("Creating Group Display")
            belvaRaScreen.Displays.UpdateGroupDisplays(intDaysInAdvance)
            frmPleaseWait.Show("Creating Display Cluster")
            belvaRaScreen.Displays.UpdateClusterDisplays(intDaysInAdvance)
            belvaRaScreen.Displays.UpdateConfig(1)
            PDupdated(True)
            belvaRaScreen.Displays.ResetRooms()
            frmPleaseWait.Close()
            Me.Show()
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            If Not frmPleaseWait Is Nothing Then frmPleaseWait.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

End Class
