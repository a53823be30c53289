' Maintains clusters stored in NVClusters. Each cluster has a name, a remark, a template, an
' ordered list of terminals in NVClusterTerminals, and rooms in NVClusterRooms that carry a marker
' character and three direction texts, plus an allocation string edited in the flxCluster grid.
' Selecting a cluster in lsvClusters sets intClusterID, and PopulateForm then loads the record,
' the terminal list, the room ticks and, last, the allocation grid, which is built from the
' terminal list. Saving turns the grid into strAllocation, and AddCluster or UpdateCluster writes
' the cluster row and then calls WriteSelectedDisplays and WriteSelectedRooms, which delete and
' re-insert the link rows. The fields intClusterID, intTemplateID, strAllocation, Mode and
' bolChanged carry state between these steps, and bolChanged drives the save prompts in New,
' Refresh, list selection and Close.
Imports System.Data.SqlClient

Public Class frmClusterSetup

#Region " Declarations "

    ''' <summary>
    ''' Copied from frmMain once, when this class is first used. Every method builds its own
    ''' SqlConnection from this value.
    ''' </summary>
    Private Shared strDBConnection As String = frmMain.strDBConnection

    ''' <summary>
    ''' Dirty flag. DataChanged, the grid CellChanged handlers and the template combo handler set
    ''' it, and loads and successful saves clear it. btnClose_Click and SaveDataFirst read it after
    ''' calling btnSave_Click, so a value that stays True there means the save did not complete.
    ''' </summary>
    Private bolChanged As Boolean = False
    Private HasConnected As Boolean = False
    ''' <summary>
    ''' btnSave_Click calls AddCluster only when this is exactly "Add", and UpdateCluster for any
    ''' other value. ClearForm sets "Add" and PopulateForm sets "update".
    ''' </summary>
    Private Mode As String = "Update"
    ''' <summary>
    ''' Cleared by btnSave_Click before each save and set only by the Catch blocks of AddCluster and
    ''' UpdateCluster. Errors raised inside WriteSelectedDisplays or WriteSelectedRooms are logged
    ''' there and do not set it.
    ''' </summary>
    Private bolSaveFailed As Boolean = False

    'Dialog attributes
    Private intRoomID As Integer = 0                'Selected viewMAX room
    ''' <summary>
    ''' ID of the cluster being edited. It is set by list selection, or by AddCluster from the new
    ''' identity, and every link-table query and write is keyed on it.
    ''' </summary>
    Private intClusterID As Integer = 0
    ''' <summary>
    ''' Written as a bare number into the insert and update SQL. It is 0 when the stored template is
    ''' NULL.
    ''' </summary>
    Private intTemplateID As Integer = 0
    ''' <summary>
    ''' Allocation text, with one group per grid row separated by ":" and terminal IDs within a
    ''' group separated by ",". Row i holds i+1 entries, and 0 means an empty cell. For example,
    ''' "9:7,0" puts terminal 9 in row 0, and terminal 7 plus an empty cell in row 1.
    ''' </summary>
    Private strAllocation As String

#End Region

#Region " Form Handlers "

    ''' <summary>
    ''' Sets up in this order: the right panel is disabled, the room grid and the empty cluster grid
    ''' are drawn, the cluster list is loaded (its ClearForm call also fills both combos), and then
    ''' the room grid is reloaded.
    ''' </summary>
    Private Sub frmClusterSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Blank the form
        EnableFields(False)

        'Prepare grids
        FillRoomGrid()
        DrawClusterGrid()

        'Fill lists
        FillClusterListview()

        FillRoomGrid()

        ' Cleared last, because filling the template combo selects an item and its handler sets
        ' bolChanged.
        bolChanged = False
    End Sub

#End Region

#Region " Load & Populate "

    ''' <summary>
    ''' Reloads every cluster ordered by name and resets the form to a blank Add state with only New
    ''' enabled. Save and Delete become available again through selection or New.
    ''' </summary>
    Private Sub FillClusterListview()
        Dim Command As SqlCommand
        Dim Connection As New SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader = Nothing
        Dim lvItem As ListViewItem
        Dim strSQL As String

        ' ClearForm runs before the query, so the form is blank even if the query fails.
        ClearForm()
        EnableFields(False)

        btnNew.Enabled = True
        btnSave.Enabled = False
        btnDelete.Enabled = False

        Command = Nothing

        Try
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, "
            strSQL = strSQL & "Name, "
            strSQL = strSQL & "Remark "
            strSQL = strSQL & "from NVClusters "
            strSQL = strSQL & "order by Name "

            Command = New SqlClient.SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            lsvClusters.Items.Clear()

            While Reader.Read()
                lvItem = New ListViewItem()
                ' Text and SubItems(0) are the same slot. Each SubItems.Add opens the next slot
                ' while the line after it fills the previous one, so the item ends up holding ID,
                ' Name, Remark and one trailing empty subitem. lsvClusters_SelectedIndexChanged
                ' reads the ID back from Text.
                lvItem.Text = Reader.Item("ID").ToString
                lvItem.SubItems.Add("")
                lvItem.SubItems(0).Text = Reader.Item("ID").ToString          'Cluster ID
                lvItem.SubItems.Add("")
                lvItem.SubItems(1).Text = Reader.Item("Name").ToString        'Cluster name
                lvItem.SubItems.Add("")
                lvItem.SubItems(2).Text = Reader.Item("Remark").ToString      'Cluster remark
                lsvClusters.Items.Add(lvItem)
            End While

            If lsvClusters.Items.Count > 0 Then
                lsvClusters.Enabled = True
                ' Select() gives the list the focus but picks no item, so the form stays blank
                ' until the user clicks a cluster.
                lsvClusters.Select()
            End If

            Reader.Close()
            Command.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            ' Each object is checked for Nothing because the failure may happen before it was
            ' created. The reader is closed only if the normal path has not already closed it.
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then
                    Reader.Close()
                End If
            End If
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads every template as a DisplayItem of name and ID, with no ordering. FindItemByID and
    ''' cboSelectTemplate_SelectedIndexChanged both rely on the items being DisplayItem.
    ''' </summary>
    Private Sub FillTemplateCombo()
        'Populates template combo

        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection
        Dim Reader As SqlDataReader = Nothing
        Dim strSQL As String
        Dim Item As DisplayItem

        Try
            strSQL = "Select "
            strSQL = strSQL & "ID, "
            strSQL = strSQL & "Name "
            strSQL = strSQL & "from NVTemplate "

            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader

            'Load Combo
            cboSelectTemplate.Text = ""
            cboSelectTemplate.Items.Clear()

            'Fill combo list
            While Reader.Read()
                Item = New DisplayItem(Reader.Item("Name").ToString, CInt(Reader.Item("ID")))
                cboSelectTemplate.Items.Add(Item)
            End While

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            ' Setting SelectedIndex raises cboSelectTemplate_SelectedIndexChanged, which copies
            ' the first template's ID into intTemplateID and sets bolChanged. For that reason
            ' ClearForm clears bolChanged after calling this.
            If cboSelectTemplate.Items.Count > 0 Then
                cboSelectTemplate.SelectedIndex = 0
                cboSelectTemplate.Enabled = True
            Else
                cboSelectTemplate.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Offers only terminals whose TerminalType is 2, ordered by name. btnAddDisplay_Click takes
    ''' the ID from the selected TerminalDetails item.
    ''' </summary>
    Private Sub FillTerminalCombo()
        'Populates terminal combo
        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection
        Dim Reader As SqlDataReader = Nothing
        Dim strSQL As String
        Dim Terminal As TerminalDetails

        Try
            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, "
            strSQL = strSQL & "Name "
            strSQL = strSQL & "from NVTerminal "
            strSQL = strSQL & "where TerminalType = 2 "
            strSQL = strSQL & "order by Name "
            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            cboTerminals.Items.Clear()

            'Fill combo list
            While Reader.Read()
                Terminal = New TerminalDetails(Reader.Item("Name").ToString, CInt(Reader.Item("ID")))
                cboTerminals.Items.Add(Terminal)
            End While

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()

            If cboTerminals.Items.Count > 0 Then
                cboTerminals.SelectedIndex = 0
                cboTerminals.Enabled = True
            Else
                cboTerminals.Enabled = False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' ListView.Clear removes the columns as well as the items, so the three columns are added
    ''' again on every call.
    ''' </summary>
    Private Sub ClearTerminalListview()
        Dim chdID As ColumnHeader
        Dim chdPID As ColumnHeader
        Dim chdName As ColumnHeader

        Try
            'Terminal Listview
            lsvTerminals.Clear()

            chdID = New ColumnHeader
            chdPID = New ColumnHeader
            chdName = New ColumnHeader

            With chdID
                .Text = "ID"
                .TextAlign = HorizontalAlignment.Left
                ' A width of 0 hides the ID column. It is still SubItems(0), which btnSave_Click,
                ' FindPositionByID and WriteSelectedDisplays read.
                .Width = 0
            End With

            With chdPID
                .Text = "PID"
                .TextAlign = HorizontalAlignment.Left
                .Width = 30
            End With

            With chdName
                .Text = "Display"
                .TextAlign = HorizontalAlignment.Left
                .Width = 128
            End With

            lsvTerminals.Columns.Add(chdID)
            lsvTerminals.Columns.Add(chdPID)
            lsvTerminals.Columns.Add(chdName)

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the terminals linked to intClusterID in stored order and gives each a letter label.
    ''' The ID, letter and name slots are filled with the same shifted Add-then-set pattern as the
    ''' cluster list.
    ''' </summary>
    Private Sub FillTerminalListview()
        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection
        Dim Reader As SqlDataReader = Nothing
        Dim strSQL As String
        Dim lvItem As ListViewItem

        Try
            ClearTerminalListview()

            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "NVTerminal.ID as TerminalID, "
            strSQL = strSQL & "NVTerminal.Name as TerminalName, "
            strSQL = strSQL & "Position "
            strSQL = strSQL & "from NVClusterTerminals, NVTerminal "
            strSQL = strSQL & "where NVTerminal.ID = NVClusterTerminals.NVTerminalID "
            strSQL = strSQL & "and NVClusterID = " & intClusterID.ToString() & " "
            ' WriteSelectedDisplays stores each terminal's list index as Position, so ordering by
            ' Position restores the same order and therefore the same letters.
            strSQL = strSQL & "order by Position "

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            lsvTerminals.Items.Clear()

            'Fill list
            While Reader.Read()
                lvItem = New ListViewItem()
                lvItem.Text = Reader.Item("TerminalID").ToString
                lvItem.SubItems.Add("")
                lvItem.SubItems(0).Text = Reader.Item("TerminalID").ToString      'Terminal ID
                lvItem.SubItems.Add("")
                ' Items.Count is the number of rows already added, so the first terminal gets
                ' Chr(65) "A", the second "B", and so on. btnSave_Click depends on row index i
                ' always carrying Chr(65 + i).
                lvItem.SubItems(1).Text = Chr(lsvTerminals.Items.Count + 65)      'Logical ID
                lvItem.SubItems.Add("")
                lvItem.SubItems(2).Text = Reader.Item("TerminalName").ToString    'Terminal Name
                lsvTerminals.Items.Add(lvItem)
            End While

            If lsvTerminals.Items.Count > 0 Then
                lsvTerminals.Enabled = True
                lsvTerminals.Select()
            End If

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the cluster's Allocation and writes the letter of each stored terminal ID into the
    ''' grid. It needs lsvTerminals to be filled first, because the grid size and the ID-to-letter
    ''' lookup both come from it.
    ''' </summary>
    Private Sub PopulateClusterGrid()
        'Keep the list of items in each column up to date with the lsvTerminals items values

        Dim Reader As SqlDataReader = Nothing
        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection

        Dim intPos As Integer
        Dim intTerm As Integer
        Dim strValue As String
        Dim strSQL As String

        Dim arr() As String
        Dim arr2() As String

        Try
            btnSave.Enabled = False

            DrawClusterGrid()

            'Get allocation details
            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "Allocation "
            strSQL = strSQL & "from NVClusters "
            strSQL = strSQL & "where ID = " & intClusterID & " "

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            strAllocation = ""

            ' With no matching row the allocation stays empty, and the freshly drawn grid is left
            ' blank.
            If Reader.Read Then
                strAllocation = Reader.Item("Allocation").ToString
            End If

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()

            'Redraw Grid
            DrawClusterGrid()

            ' For "9:7,0" with terminal 7 as A and terminal 9 as B, row 0, column 1 gets "B", row
            ' 1, column 1 gets "A", and row 1, column 2 gets Nothing for the 0. An ID not in the
            ' list shows as "-". A non-numeric entry makes CInt throw, and the Catch leaves Save
            ' disabled.
            arr = Split(strAllocation, ":")
            For intPos = 0 To arr.GetUpperBound(0)
                If arr(intPos) <> "" Then
                    arr2 = Split(arr(intPos), ",")
                    For intTerm = 0 To arr2.GetUpperBound(0)
                        strValue = FindPositionByID(lsvTerminals, CInt(arr2(intTerm)), 1)     'Local value
                        ' The column is shifted by one because column 0 holds the row number. The
                        ' row index is the group's position in the allocation string.
                        Me.flxCluster.Cols(intTerm + 1)(intPos) = strValue
                    Next intTerm
                End If
            Next intPos

            ' Save is re-enabled only when the whole load has succeeded.
            btnSave.Enabled = True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the allocation grid from scratch for the current terminal list: column 0 shows the
    ''' row number, and there is one column and one row per terminal. Any letters already entered
    ''' are discarded, so adding or removing a display clears the allocation shown in the grid.
    ''' </summary>
    Private Sub DrawClusterGrid()
        Dim strList As String = ""
        Dim myStyle As C1.Win.C1FlexGrid.CellStyle = Nothing
        Dim intPos As Integer

        flxCluster.Clear()
        ' With all rows removed first, the rows added below start at index 0, which is the index
        ' PopulateClusterGrid and btnSave_Click use for the first terminal.
        flxCluster.Rows.Count = 0
        flxCluster.Cols.Count = lsvTerminals.Items.Count + 1

        Try
            'Create list
            For intPos = 1 To lsvTerminals.Items.Count
                ' With three terminals the list is "A|B|C|", so each cell's drop-down offers
                ' exactly the current letters.
                strList &= Chr(intPos + 64).ToString & "|"
            Next

            With flxCluster
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar
                .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Dotted
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

                'Column setup
                .Cols(0).Name = "NoD"
                .Cols(0).AllowEditing = False
                .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .Cols(0).Width = 30

                For intPos = 1 To lsvTerminals.Items.Count
                    ' The names run from T0 upward. The code elsewhere addresses these cells by
                    ' index, not by name.
                    .Cols(intPos).Name = "T" & (intPos - 1).ToString
                    .Cols(intPos).AllowEditing = True
                    .Cols(intPos).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    .Cols(intPos).ComboList = strList
                    .Cols(intPos).Width = 30
                Next

                ' Row i is labelled i + 1. btnSave_Click reads only columns 1 to i + 1 of row i,
                ' so cells to the right of that are never saved.
                For intPos = 1 To lsvTerminals.Items.Count
                    .Rows.Add()
                    .Rows(.Rows.Count - 1)("NoD") = intPos.ToString           'Add row number
                    .SetCellStyle(0, 1, myStyle)
                Next
            End With
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the seven-column room grid: a hidden ID, a checkbox, the room name, the marker
    ''' character, and three direction texts.
    ''' </summary>
    Private Sub DrawRoomGrid()
        'Set column properties.

        Dim myStyle As C1.Win.C1FlexGrid.CellStyle

        ' The "Marker" style uses a font named viewMAX at size 12, centred, and is applied to
        ' column 3.
        myStyle = flxRooms.Styles.Add("Marker")
        myStyle.Font = New Font("viewMAX", 12)
        myStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        flxRooms.Clear()
        flxRooms.Rows.Count = 0
        flxRooms.Cols.Count = 7

        With flxRooms
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.ButtonBar
            .Styles.Normal.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Dotted
            .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

            'Column setup
            .Cols(0).Name = "ID"                            'Room ID
            .Cols(0).AllowEditing = False
            ' Hidden room ID, which PopulateRoomGrid matches against and WriteSelectedRooms
            ' writes.
            .Cols(0).Visible = False

            .Cols(1).Name = "Check"                         'Checkbox
            .Cols(1).AllowEditing = True
            .Cols(1).Width = 20
            ' A Boolean data type makes the grid show this column as a checkbox.
            .Cols(1).DataType = Type.GetType("System.Boolean")
            .Cols(1).ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter

            .Cols(2).Name = "Rooms"                         'Name
            .Cols(2).AllowEditing = False
            .Cols(2).Width = 100

            .Cols(3).Name = "Marker"                         'Marker item name
            .Cols(3).AllowEditing = True
            .Cols(3).Style = Me.flxRooms.Styles("Marker")
            ' The choices are blank, "@" and A to Z. WriteSelectedRooms stores anything below "@"
            ' as code 32, so "@" (64) and the letters (65 to 90) keep their own codes.
            .Cols(3).ComboList = " |@|A|B|C|D|E|F|G|H|I|J|K|L|M|N|O|P|Q|R|S|T|U|V|W|X|Y|Z"
            .Cols(3).Width = 40

            .Cols(4).Name = "Direction1"                     'Marker direction 1
            .Cols(4).AllowEditing = True
            .Cols(4).AllowDragging = True
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).Width = 65

            .Cols(5).Name = "Direction2"                     'Marker direction 2
            .Cols(5).AllowEditing = True
            .Cols(5).AllowDragging = True
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).Width = 65

            .Cols(6).Name = "Direction3"                     'Marker direction 3
            .Cols(6).AllowEditing = True
            .Cols(6).AllowDragging = True
            .Cols(6).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(6).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(6).Width = 65

        End With
    End Sub

    ''' <summary>
    ''' Redraws the room grid and lists every room whose Hide is 0, with no ticks set. The ticks
    ''' come from PopulateRoomGrid.
    ''' </summary>
    Private Sub FillRoomGrid()
        'Populate with all possible rooms

        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection
        Dim Reader As SqlDataReader = Nothing
        Dim strSQL As String

        btnSave.Enabled = False

        Try
            'Draw grid
            DrawRoomGrid()

            'Read database
            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, "
            strSQL = strSQL & "Name "
            strSQL = strSQL & "from NVRoom "
            strSQL = strSQL & "where Hide = 0 "
            strSQL = strSQL & "order by DispOrder desc, Name desc "

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            While Reader.Read()
                ' Rows arrive in descending order and each one is inserted at the top, so the grid
                ' ends up ascending. For example, Z, M, A are read in that order and shown as A,
                ' M, Z. The next line fills the name of the row just inserted at index 0.
                flxRooms.Rows.Insert(0)("ID") = Reader.Item("ID")
                flxRooms.Cols("Rooms")(0) = Reader.Item("Name")
            End While

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the tick, marker and directions on every row but keeps the rows and their hidden IDs.
    ''' </summary>
    Private Sub ClearRoomGrid()
        'Clear selections only
        Dim intPos As Integer

        'Loop through grid rows
        For intPos = 0 To flxRooms.Rows.Count - 1
            flxRooms.Cols("Check")(intPos) = 0
            flxRooms.Cols("Marker")(intPos) = ""
            flxRooms.Cols("Direction1")(intPos) = ""
            flxRooms.Cols("Direction2")(intPos) = ""
            flxRooms.Cols("Direction3")(intPos) = ""
        Next
    End Sub

    ''' <summary>
    ''' Ticks and fills the grid rows for the rooms linked to intClusterID. It matches on room ID,
    ''' and a NULL column leaves its cell blank.
    ''' </summary>
    Private Sub PopulateRoomGrid()
        Dim bolFound As Boolean
        Dim Command As SqlCommand = Nothing
        Dim Connection As SqlConnection
        Dim Reader As SqlDataReader = Nothing
        Dim strSQL As String
        Dim intPos As Integer

        'Clear selections
        ClearRoomGrid()

        Try
            strSQL = "select "
            strSQL = strSQL & "NVRoom.ID RoomID, "
            strSQL = strSQL & "NVRoom.Name RoomName, "
            strSQL = strSQL & "MarkerCode, "
            strSQL = strSQL & "Direction, "
            strSQL = strSQL & "Direction_2, "
            strSQL = strSQL & "Direction_3 "
            strSQL = strSQL & "from NVRoom, NVClusterRooms "
            strSQL = strSQL & "where NVRoom.ID = NVClusterRooms.NVRoomID "
            strSQL = strSQL & "and NVClusterRooms.NVClusterID = " & intClusterID & " "
            strSQL = strSQL & "order by NVRoom.DispOrder desc, RoomName desc"

            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader()

            'Loop through database records
            While Reader.Read()
                bolFound = False
                'Loop through grid
                intPos = 0
                ' Linear search that stops at the first matching row. A linked room with no grid
                ' row, such as one with Hide not 0, is skipped. Since WriteSelectedRooms
                ' re-inserts only ticked grid rows, such a link is not written back on the next
                ' save.
                While Not bolFound And intPos <= flxRooms.Rows.Count - 1
                    If (CInt(flxRooms.Cols("ID")(intPos)) = CInt(Reader.Item("RoomID"))) Then
                        flxRooms.Cols("Check")(intPos) = True                                           'Check room?
                        If Not (IsDBNull(Reader.Item("MarkerCode"))) Then
                            ' Turns the stored code back into a character: 67 gives "C", and 32
                            ' gives a space, which is how an empty marker was saved.
                            flxRooms.Cols("Marker")(intPos) = ChrW(CInt(Reader.Item("MarkerCode")))     'Marker Code
                        End If
                        If Not (IsDBNull(Reader.Item("Direction"))) Then
                            flxRooms.Cols("Direction1")(intPos) = Reader.Item("Direction").ToString     'Direction 1
                        End If
                        If Not (IsDBNull(Reader.Item("Direction_2"))) Then
                            flxRooms.Cols("Direction2")(intPos) = Reader.Item("Direction_2").ToString   'Direction 2
                        End If
                        If Not (IsDBNull(Reader.Item("Direction_3"))) Then
                            flxRooms.Cols("Direction3")(intPos) = Reader.Item("Direction_3").ToString   'Direction 3
                        End If
                        bolFound = True
                    End If
                    intPos += 1
                End While
            End While

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            ' Save and the room grid are enabled only after the rooms have loaded without error.
            flxRooms.Enabled = True
            btnSave.Enabled = True

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

#End Region

#Region " Housekeeping & Screen Handling "

    ''' <summary>
    ''' Blanks the text boxes, the terminal list, the room ticks and the allocation grid, and
    ''' reloads both combos. intClusterID is not reset; AddCluster overwrites it on the next insert.
    ''' </summary>
    Private Sub ClearForm()
        txtClusterID.Text = ""
        txtClusterName.Text = ""
        txtClusterDescription.Text = ""

        intRoomID = 0
        strAllocation = ""

        ClearTerminalListview()

        ClearRoomGrid()

        ' Only the rows are removed; the columns from the last DrawClusterGrid call remain.
        flxCluster.Rows.RemoveRange(0, flxCluster.Rows.Count)

        FillTerminalCombo()
        FillTemplateCombo()

        ' bolChanged is cleared last, because the text resets above and the template combo reload
        ' raise handlers that set it.
        Mode = "Add"
        bolChanged = False
    End Sub

    ''' <summary>
    ''' All editing controls are in panRight, so this one switch enables or blanks out the whole
    ''' editor.
    ''' </summary>
    Private Sub EnableFields(ByVal State As Boolean)
        panRight.Enabled = State
    End Sub

    ''' <summary>
    ''' Inserts the cluster row, reads back its new ID, and then writes the terminal and room links
    ''' under that ID. Any exception marks the save as failed, so btnSave_Click keeps the form and
    ''' bolChanged as they are.
    ''' </summary>
    Private Sub AddCluster()
        'Insert new viewMAX cluster
        Dim Connection As New SqlClient.SqlConnection
        Dim Command As SqlCommand
        Dim strSQL As String

        Command = Nothing

        Try
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            'Insert cluster values
            strSQL = "insert "
            strSQL = strSQL & "NVClusters(Name, NVTemplateID, Allocation, Remark) "
            strSQL = strSQL & "values("
            strSQL = strSQL & "@Name, "
            ' The template ID is written as a number; every text value goes through a parameter.
            strSQL = strSQL & intTemplateID.ToString() & ", "
            strSQL = strSQL & "@Allocation, "
            strSQL = strSQL & "@Remark); "
            ' @@IDENTITY is the last identity value generated on this connection, so ExecuteScalar
            ' returns the new cluster's ID.
            strSQL = strSQL & "select id FROM NVClusters WHERE id = @@IDENTITY"

            Command = New SqlCommand(strSQL, Connection)
            Command.Parameters.AddWithValue("@Name", PrepareStr(txtClusterName.Text))
            Command.Parameters.AddWithValue("@Allocation", If(strAllocation, ""))
            Command.Parameters.AddWithValue("@Remark", PrepareStr(txtClusterDescription.Text))
            ' This must be set before the two writes below, because both key their rows on
            ' intClusterID.
            intClusterID = CInt(Command.ExecuteScalar())

            'Write terminal list
            WriteSelectedDisplays()

            'Write room allocation list
            WriteSelectedRooms()

            Command.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            ' Only errors from the insert itself reach here. The two link writes catch and log
            ' their own errors.
            bolSaveFailed = True
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the cluster row and then replaces its terminal and room links. The row is found by
    ''' the ID in txtClusterID, while the links use intClusterID; PopulateForm sets both from the
    ''' same record.
    ''' </summary>
    Private Sub UpdateCluster()
        'Update viewMAX cluster
        Dim Connection As New SqlClient.SqlConnection
        Dim Command As SqlCommand
        Dim intCount As Integer
        Dim strSQL As String

        Command = Nothing

        Try
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            strSQL = "update "
            strSQL = strSQL & "NVClusters set "
            strSQL = strSQL & "Name = @Name, "
            strSQL = strSQL & "NVTemplateID = " & intTemplateID.ToString() & ", "
            strSQL = strSQL & "Allocation = @Allocation, "
            strSQL = strSQL & "Remark = @Remark "
            ' If txtClusterID is empty, CInt throws, and the Catch marks the save as failed.
            strSQL = strSQL & "where ID = " & CInt(txtClusterID.Text)

            Command = New SqlCommand(strSQL, Connection)
            Command.Parameters.AddWithValue("@Name", PrepareStr(txtClusterName.Text))
            Command.Parameters.AddWithValue("@Allocation", If(strAllocation, ""))
            Command.Parameters.AddWithValue("@Remark", PrepareStr(txtClusterDescription.Text))
            intCount = Command.ExecuteNonQuery()

            ' A count other than 1 only shows a message. The links are still rewritten and the
            ' save is not marked as failed.
            If intCount <> 1 Then
                MsgBox("Update Failed.", MsgBoxStyle.Critical, "Update")
            End If

            'Write terminal list
            WriteSelectedDisplays()

            'Write room allocation list
            WriteSelectedRooms()

            Command.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
            bolSaveFailed = True
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the cluster shown in txtClusterID together with its link rows, then reloads the
    ''' list, which also resets the form.
    ''' </summary>
    Private Sub DeleteCluster()
        'Delete existing viewMAX cluster
        Dim Connection As New SqlClient.SqlConnection
        Dim Command As SqlCommand
        Dim intCount As Integer
        Dim strSQL As String

        Command = Nothing

        Try
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            ' The terminal and room links are deleted before the cluster row, so no link row is
            ' left pointing at a cluster that no longer exists.
            strSQL = "delete "
            strSQL = strSQL & "from NVClusterTerminals "
            strSQL = strSQL & "where NVClusterID = " & CInt(txtClusterID.Text)
            Command = New SqlCommand(strSQL, Connection)
            Command.ExecuteNonQuery()

            strSQL = "delete "
            strSQL = strSQL & "from NVClusterRooms "
            strSQL = strSQL & "where NVClusterID = " & CInt(txtClusterID.Text)
            Command = New SqlCommand(strSQL, Connection)
            Command.ExecuteNonQuery()

            strSQL = "delete "
            strSQL = strSQL & "from NVClusters "
            strSQL = strSQL & "where ID = " & CInt(txtClusterID.Text)
            Command = New SqlCommand(strSQL, Connection)
            intCount = Command.ExecuteNonQuery()

            ' Only the cluster row is counted. Link deletes that remove nothing are not reported.
            If intCount <> 1 Then
                MsgBox("Delete Failed. cluster ID " & txtClusterID.Text & " not found.", MsgBoxStyle.Critical, "Delete")
            End If

            'Clear current cluster
            FillClusterListview()

            Command.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected cluster into the editor. The text fields and template come first, then
    ''' the template combo is pointed at the stored template, and then terminals, rooms and the
    ''' allocation grid are loaded in that order.
    ''' </summary>
    Private Sub PopulateForm()
        'Fill form with the details of the current cluster
        Dim Connection = New SqlClient.SqlConnection
        Dim Command As SqlCommand = Nothing
        Dim Reader As SqlClient.SqlDataReader = Nothing
        Dim strSQL As String

        Try
            EnableFields(True)
            ' Lowercase "update" still routes to UpdateCluster, because btnSave_Click tests only
            ' for "Add".
            Mode = "update"
            btnSave.Enabled = True
            btnDelete.Enabled = True

            Connection = New SqlConnection(strDBConnection)
            Connection.Open()

            strSQL = "select "
            strSQL = strSQL & "ID, "
            strSQL = strSQL & "NVTemplateID, "
            strSQL = strSQL & "Name, "
            strSQL = strSQL & "Allocation, "
            strSQL = strSQL & "Remark "
            strSQL = strSQL & "from NVClusters "
            strSQL = strSQL & "where ID = " & intClusterID

            Command = New SqlCommand(strSQL, Connection)
            Reader = Command.ExecuteReader

            'Load values from database
            If Reader.Read() Then
                'Load variables
                txtClusterID.Text = Reader.Item("ID").ToString          'Cluster ID
                txtClusterName.Text = Reader.Item("Name").ToString      'Cluster Name
                txtClusterDescription.Text = Reader.Item("Remark").ToString     'Cluster description

                ' When the template is NULL this becomes 0. FindItemByID then leaves the combo's
                ' current selection alone while intTemplateID stays 0.
                If Not IsDBNull(Reader.Item("NVTemplateID")) Then                'Template ID
                    intTemplateID = CInt(Reader.Item("NVTemplateID"))
                Else
                    intTemplateID = 0
                End If
            End If

            Reader.Close()
            Connection.Close()
            Command.Dispose()
            Connection.Dispose()

            'Point combo boxes
            FindItemByID(Me.cboSelectTemplate, intTemplateID)

            ' The terminals must be loaded before PopulateClusterGrid, which sizes the grid and
            ' maps IDs to letters from lsvTerminals.
            FillTerminalListview()
            PopulateRoomGrid()
            PopulateClusterGrid()

            ' Cleared after loading, because pointing the template combo sets bolChanged through
            ' its handler.
            bolChanged = False
        Catch exError As SqlClient.SqlException
            Console.WriteLine(exError.ToString)
            MsgBox(exError.ToString, MsgBoxStyle.Critical, "General Error")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the cluster's terminal links: it deletes them all and inserts one row per list
    ''' item, using the list index as Position.
    ''' </summary>
    Private Sub WriteSelectedDisplays()
        'Insert list of displays
        Dim Connection As New SqlClient.SqlConnection
        Dim Command As SqlCommand
        Dim strSQL As String
        Dim intCount As Integer
        Dim intDisp As Integer

        Command = Nothing

        Try
            'Write to database
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            'Delete all current terminals
            strSQL = "delete "
            strSQL = strSQL & "from NVClusterTerminals "
            strSQL = strSQL & "where NVClusterID = " & intClusterID & " "
            Command = New SqlCommand(strSQL, Connection)
            Command.ExecuteNonQuery()

            ' For example, a list of ID 7 (A) and ID 9 (B) gives the rows (cluster, 7, 0) and
            ' (cluster, 9, 1), and FillTerminalListview reloads them in the same order.
            For intCount = 0 To lsvTerminals.Items.Count - 1
                Console.WriteLine(lsvTerminals.Items.Item(intCount).SubItems(0))
                intDisp = CInt(lsvTerminals.Items.Item(intCount).SubItems(0).Text)
                strSQL = "insert "
                strSQL = strSQL & "NVClusterTerminals ("
                strSQL = strSQL & "NVClusterID, NVTerminalID, Position ) "
                strSQL = strSQL & "values("
                strSQL = strSQL & intClusterID & ", "
                strSQL = strSQL & intDisp & ", "
                strSQL = strSQL & intCount & " "
                strSQL = strSQL & ") "
                Command = New SqlCommand(strSQL, Connection)
                Command.ExecuteNonQuery()
            Next

            Command.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the cluster's room links: it deletes them all and inserts one row for each ticked
    ''' grid row, with its marker code and three direction texts.
    ''' </summary>
    Private Sub WriteSelectedRooms()
        Dim Connection As New SqlClient.SqlConnection
        Dim Command As SqlCommand
        Dim strSQL As String
        Dim intCount As Integer
        Dim intCode As Integer

        Command = Nothing

        Try
            'Write to database
            Connection.ConnectionString = strDBConnection
            Connection.Open()

            'Delete current selections
            strSQL = "delete "
            strSQL = strSQL & "from NVClusterRooms "
            strSQL = strSQL & "where NVClusterID = " & intClusterID & " "
            Command = New SqlCommand(strSQL, Connection)
            Command.ExecuteNonQuery()

            'Write new selections
            With flxRooms
                For intCount = 0 To .Rows.Count - 1
                    ' Unticked rooms get no row, so removing a tick removes the link when the
                    ' cluster is saved.
                    If CBool(.Cols("Check")(intCount)) Then
                        'Convert character to value
                        If (.Cols("Marker")(intCount).ToString = "") Then
                            intCode = &H20
                        ElseIf (Asc(.Cols("Marker")(intCount).ToString) < 64) Then
                            intCode = &H20
                        Else
                            intCode = Asc(.Cols("Marker")(intCount).ToString)
                        End If
                        ' Direction texts longer than 20 characters are cut to 20, and the grid
                        ' cell itself is updated, so the screen matches what is written.
                        If (.Cols("Direction1")(intCount).ToString.Length > 20) Then
                            .Cols("Direction1")(intCount) = Strings.Left(.Cols("Direction1")(intCount).ToString, 20)
                        End If
                        If (.Cols("Direction2")(intCount).ToString.Length > 20) Then
                            .Cols("Direction2")(intCount) = Strings.Left(.Cols("Direction2")(intCount).ToString, 20)
                        End If
                        If (.Cols("Direction3")(intCount).ToString.Length > 20) Then
                            .Cols("Direction3")(intCount) = Strings.Left(.Cols("Direction3")(intCount).ToString, 20)
                        End If
                        strSQL = "insert "
                        strSQL = strSQL & "NVClusterRooms ("
                        strSQL = strSQL & "NVClusterID, NVRoomID, MarkerCode, Direction, Direction_2, Direction_3 ) "
                        strSQL = strSQL & "values("
                        strSQL = strSQL & intClusterID & ", "                                                   'cluster ID
                        strSQL = strSQL & CInt(.Cols("ID")(intCount)) & ", "                                    'Room ID
                        strSQL = strSQL & intCode & ", "                                                        'Marker code
                        strSQL = strSQL & "@Direction1, "                                                       'Direction 1
                        strSQL = strSQL & "@Direction2, "                                                       'Direction 2
                        strSQL = strSQL & "@Direction3) "                                                       'Direction 3
                        Command = New SqlCommand(strSQL, Connection)
                        Command.Parameters.AddWithValue("@Direction1", .Cols("Direction1")(intCount).ToString)
                        Command.Parameters.AddWithValue("@Direction2", .Cols("Direction2")(intCount).ToString)
                        Command.Parameters.AddWithValue("@Direction3", .Cols("Direction3")(intCount).ToString)
                        Command.ExecuteNonQuery()
                    End If
                Next
            End With

            Command.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.LogMessage("ERROR > " & ex.ToString)
        Finally
            If Not (Command Is Nothing) Then
                Command.Dispose()
            End If
            If Not (Connection Is Nothing) Then
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close()
                End If
                Connection.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Looks up a list item by its ID in SubItems(0) and returns the text in the requested column.
    ''' PopulateClusterGrid passes column 1 to get the terminal's letter.
    ''' </summary>
    Private Function FindPositionByID(ByVal lsvListview As ListView, ByVal intID As Integer, ByVal intColumn As Integer) As String
        'Find an item in the right list, return local Terminal ID
        Dim intPos As Integer

        FindPositionByID = ""
        ' An ID of 0 returns Nothing, which leaves the cell empty; btnSave_Click writes an empty
        ' cell back as 0.
        If intID = 0 Then
            Return Nothing
        End If

        Dim item As ListViewItem
        lsvListview.Refresh()

        For intPos = 0 To lsvListview.Items.Count - 1
            item = lsvListview.Items.Item(intPos)
            If intID = CInt(item.SubItems(0).Text) Then
                Return item.SubItems(intColumn).Text
            End If
        Next

        ' "-" marks a stored ID that is no longer in the list. btnSave_Click writes a "-" cell as
        ' 0.
        Return "-"     'Item not found
    End Function

    ''' <summary>
    ''' Selects the combo item whose DisplayItem.ID matches, or clears the selection if none does.
    ''' Every combo item must be a DisplayItem.
    ''' </summary>
    Private Sub FindItemByID(ByVal cboCombo As ComboBox, ByVal intID As Integer)
        'Select the combo item with the given ID
        Dim bolFound As Boolean
        Dim intPos As Integer
        Dim objItem As New DisplayItem

        ' An ID of 0 returns without touching the combo, so the previous selection stays.
        If intID = 0 Then
            Return
        End If

        cboCombo.Refresh()

        For intPos = 0 To cboCombo.Items.Count - 1
            objItem = CType(cboCombo.Items(intPos), DisplayItem)
            If objItem.ID = intID Then
                cboCombo.SelectedIndex = intPos
                bolFound = True
                Exit For
            End If
        Next

        ' Setting -1 raises the combo handler, which ignores -1, so intTemplateID keeps its value.
        If Not bolFound Then
            cboCombo.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region " Event Listeners "

    ''' <summary>
    ''' After any pending save is settled, this blanks the form into Add mode with the editor
    ''' enabled and Delete disabled.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        'Save changes to current cluster first
        If bolChanged Then
            If Not SaveDataFirst() Then
                Return
            End If
        End If

        ClearForm()

        EnableFields(True)

        btnDelete.Enabled = False
        btnSave.Enabled = True

        Mode = "Add"
    End Sub

    ''' <summary>
    ''' Validates the name, converts the allocation grid into strAllocation, and saves through
    ''' AddCluster or UpdateCluster according to Mode. On success it reloads the list and clears
    ''' bolChanged; on failure both stay as they are.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim intPos As Integer
        Dim intTerm As Integer

        If Not IsValidForm() Then Return

        'Assemble allocation string
        strAllocation = ""
        ' The grid is read only when it has one row per terminal. Otherwise strAllocation stays
        ' empty and an empty allocation is saved.
        If (lsvTerminals.Items.Count = flxCluster.Rows.Count) Then
            'Save grid selections to a variable to be written to database
            For intPos = 0 To lsvTerminals.Items.Count - 1
                ' Reads only the lower triangle: row i covers columns 1 to i + 1, which gives the
                ' i + 1 entries per group that PopulateClusterGrid expects.
                For intTerm = 1 To intPos + 1
                    If Not IsNothing(flxCluster.Rows(intPos)(intTerm)) AndAlso flxCluster.Rows(intPos)(intTerm).ToString <> "-" Then
                        ' The letter becomes a list index through Asc minus 65. For example, "B"
                        ' is 66, minus 65 gives 1, so the entry is the second terminal's ID. This
                        ' depends on the letters being contiguous from "A".
                        strAllocation = strAllocation & lsvTerminals.Items.Item(CInt(Asc((flxCluster.Rows(intPos)(intTerm)).ToString) - 65)).SubItems(0).Text.ToString & ","
                    Else
                        strAllocation = strAllocation & "0" & ","
                    End If
                Next
                'Trim trailing comma
                strAllocation = strAllocation.ToString.TrimEnd(Convert.ToChar(",")) & ":"
            Next
            'Trim trailing colon
            strAllocation = strAllocation.TrimEnd(Convert.ToChar(":"))
        End If

        ' Cleared here so that only a failure in this save can stop the steps below.
        bolSaveFailed = False
        If (Mode = "Add") Then
            AddCluster()
        Else
            UpdateCluster()
        End If
        ' Returning leaves bolChanged True, which btnClose_Click and SaveDataFirst read as a save
        ' that did not complete.
        If bolSaveFailed Then Return

        'Reboot UI
        FillClusterListview()

        ' The list reload has already cleared the form into Add mode; this clears the flag
        ' explicitly.
        bolChanged = False

    End Sub

    ''' <summary>
    ''' Settles any pending edits, then reloads the cluster list, which also blanks the form.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        'Save changes to current cluster first
        If bolChanged Then
            If Not SaveDataFirst() Then
                Return
            End If
        End If

        'Reboot UI
        FillClusterListview()
    End Sub

    ''' <summary>
    ''' Deletes by the ID in txtClusterID and then blanks the form into Add mode.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteCluster()
        ClearForm()
    End Sub

    ''' <summary>
    ''' Prompts when there are unsaved edits. Cancel keeps the form open, Yes saves first and closes
    ''' only if the save cleared bolChanged, and No closes without saving.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If bolChanged Then
            Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "viewMAX Director")
                Case MsgBoxResult.Cancel
                    Return
                Case MsgBoxResult.Yes
                    btnSave_Click(sender, e)
                    If bolChanged Then Return
            End Select
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Offers to save the current edits, then loads the newly selected cluster, whose ID is in the
    ''' item's Text.
    ''' </summary>
    Private Sub lsvClusters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvClusters.SelectedIndexChanged
        If bolChanged Then
            If Not SaveDataFirst() Then
                Return
            End If
        End If

        ' ListView raises this event on deselection as well; with nothing selected the handler
        ' does nothing.
        If lsvClusters.SelectedItems.Count > 0 Then
            intClusterID = CInt(lsvClusters.SelectedItems(0).Text)
            btnSave.Enabled = True
            PopulateForm()
        End If
    End Sub

    ''' <summary>
    ''' Marks the form dirty. Assigning these text boxes or the terminal combo in code also raises
    ''' this, which is why loads clear bolChanged afterwards.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClusterDescription.TextChanged, txtClusterName.TextChanged, cboTerminals.SelectedIndexChanged
        bolChanged = True
    End Sub

    ''' <summary>
    ''' Trims the value and returns DBNull for blank input, so "  Lab 1 " is stored as "Lab 1" and "
    ''' " is stored as NULL.
    ''' </summary>
    Private Function PrepareStr(ByVal strValue As String) As Object
        If strValue.Trim = "" Then
            Return DBNull.Value
        Else : Return strValue.Trim

        End If
    End Function

    Private Function IsValidForm() As Boolean
        ' Only the name is checked. A name of only spaces is rejected here, as PrepareStr would
        ' store it as NULL.
        If Not (txtClusterName.Text.Trim = "") Then
            Return True
        Else
            MsgBox("Please enter a valid value for each field.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
    End Function

    Private Function SaveDataFirst() As Boolean
        'Save changes to current cluster first
        Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "viewMAX Director")
            Case MsgBoxResult.Cancel
                Return False
            ' Saves through btnSave_Click, which validates and rebuilds strAllocation from the grid.
            ' The function returns False when that save does not complete, and True otherwise on
            ' Yes and on No, so the caller goes on; on No the edits are dropped.
            Case MsgBoxResult.Yes
                btnSave_Click(btnSave, EventArgs.Empty)
                If bolChanged Then Return False
        End Select
        bolChanged = False
        Return True
    End Function

    ''' <summary>
    ''' Appends the selected combo terminal to the list with the next letter, then redraws the
    ''' allocation grid at the new size, which discards the letters already entered. There is no
    ''' duplicate check, so the same terminal can be added twice with two letters.
    ''' </summary>
    Private Sub btnAddDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDisplay.Click
        If Me.cboTerminals.SelectedIndex >= 0 Then
            Dim lvItem As New ListViewItem()

            'Fill Terminal list
            lvItem.Text = cboTerminals.SelectedIndex.ToString
            lvItem.SubItems.Add("")
            ' This overwrites the combo index written to Text above, because Text and SubItems(0)
            ' are the same slot.
            lvItem.SubItems(0).Text = DirectCast(cboTerminals.Items(cboTerminals.SelectedIndex), TerminalDetails).ID.ToString
            lvItem.SubItems.Add("")
            ' The next letter is computed from the current item count, so the first terminal gets
            ' "A" and the third gets "C".
            lvItem.SubItems(1).Text = Chr(lsvTerminals.Items.Count + 65).ToString
            lvItem.SubItems.Add("")
            lvItem.SubItems(2).Text = cboTerminals.Items(cboTerminals.SelectedIndex).ToString
            Me.lsvTerminals.Items.Add(lvItem)
        End If

        'Change grid
        DrawClusterGrid()
    End Sub

    ''' <summary>
    ''' Ticks or unticks every room row to match the checkbox.
    ''' </summary>
    Private Sub chkSelectAllRooms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAllRooms.CheckedChanged
        'Select all rooms
        Dim intPos As Integer

        'Loop through grid rows
        For intPos = 0 To flxRooms.Rows.Count - 1
            If chkSelectAllRooms.Checked Then
                flxRooms.Cols("Check")(intPos) = 1
            Else : flxRooms.Cols("Check")(intPos) = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the selected terminals, relabels the rest, and redraws the allocation grid, which
    ''' discards the letters already entered.
    ''' </summary>
    Private Sub btnRemoveDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveDisplay.Click
        Dim intPos As Integer
        For Each item As ListViewItem In lsvTerminals.SelectedItems
            lsvTerminals.Items.Remove(item)
        Next

        'Relabel remaining terminals
        For intPos = 0 To lsvTerminals.Items.Count - 1
            ' Relabelling keeps the letters contiguous from "A" in list order, which the Asc minus
            ' 65 lookup in btnSave_Click requires.
            lsvTerminals.Items.Item(intPos).SubItems(1).Text = Chr(intPos + 65).ToString
        Next

        'Change grid
        DrawClusterGrid()

        ' Nothing is selected after removal, so the button is disabled until
        ' lsvTerminals_SelectedIndexChanged enables it again.
        btnRemoveDisplay.Enabled = False
    End Sub

    ''' <summary>
    ''' Remove is enabled only while at least one terminal is selected.
    ''' </summary>
    Private Sub lsvTerminals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvTerminals.SelectedIndexChanged
        If lsvTerminals.SelectedItems.Count > 0 Then
            btnRemoveDisplay.Enabled = True
        Else
            btnRemoveDisplay.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any change to a room cell, including a tick or a marker, marks the form dirty.
    ''' </summary>
    Private Sub flxRooms_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxRooms.CellChanged
        bolChanged = True
    End Sub

    ''' <summary>
    ''' Any change to an allocation cell marks the form dirty.
    ''' </summary>
    Private Sub flxCluster_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxCluster.CellChanged
        bolChanged = True
    End Sub

    ''' <summary>
    ''' Keeps intTemplateID in step with the combo. A selection of -1 leaves the previous ID in
    ''' place.
    ''' </summary>
    Private Sub cboSelectTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelectTemplate.SelectedIndexChanged
        bolChanged = True
        If (cboSelectTemplate.SelectedIndex <> -1) Then
            intTemplateID = (CType(cboSelectTemplate.Items(cboSelectTemplate.SelectedIndex), DisplayItem).ID)
        End If
    End Sub

#End Region

End Class
