Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

''' <summary>
''' The manual import of frmDataImport: GetEventData reads a file into rows of values, which
''' frmDataImport maps with IFCDataSchema onto EventItems and keeps in an EventCollection.
''' </summary>
Namespace ImportEvent

    Public Class EventItem
        Public ID As String = ""
        Public RoomName As String = ""
        Public Notes1 As String = ""
        Public Notes2 As String = ""
        Public Notes3 As String = ""
        Public TimeStamp As String = ""
        Public DateTimeFrom As Date
        Public DateTimeTo As Date
        Public RoomID As Integer
    End Class

    Public Class EventCollection
        Inherits List(Of EventItem)
    End Class

    ''' <summary>
    ''' Reads FilePath: an .xls/.xlsx file from the sheet ImportTable, any other file as text lines
    ''' split at NVConfig.IFCSeparationChar in the code page NVConfig.IFCEncoding. Each row is an
    ''' ArrayList of strings in EventDataArray.
    ''' </summary>
    Public Class GetEventData
        Public FilePath As String = ""
        Public IFCTypeID As Integer
        Public ImportTable As String = ""
        ''' <summary>
        ''' One ArrayList per row. ImportFromFile clears it first, so after a failure it holds only
        ''' the rows read before the error.
        ''' </summary>
        Public EventDataArray As New ArrayList

        ''' <summary>
        ''' Returns "" when the file was read, else the error text.
        ''' </summary>
        Public Function ImportFromFile() As String
            EventDataArray.Clear()
            Try
                ' An empty path or a missing file returns a message instead of throwing.
                If FilePath = "" OrElse Not File.Exists(FilePath) Then Return "File not found: " & FilePath
                ' LCase sends .XLS and .XLSX to the Excel reader as well.
                Select Case LCase(Path.GetExtension(FilePath))
                    Case ".xls", ".xlsx"
                        ReadExcel()
                    Case Else
                        ReadText()
                End Select
                ' A file with only blank lines, or a sheet with no rows, is reported as an error
                ' even though it was read.
                If EventDataArray.Count = 0 Then Return "No data in file " & FilePath
                Return ""
            Catch ex As Exception
                ' Every exception is printed to the console and only its message is returned, so
                ' the caller sees just the text.
                Console.WriteLine(ex.ToString)
                Return ex.Message
            End Try
        End Function

        Private Sub ReadText()
            ' Defaults used when NVConfig has no row or the columns are NULL: character code 9, a
            ' tab, and code page 0, which Encoding.GetEncoding maps to the platform default.
            Dim intSeparator As Integer = 9
            Dim intEncoding As Integer = 0
            ' Reads NVConfig through frmMain's shared connection string, so that string must be
            ' set before a text import.
            Using conConnection As New SqlConnection(frmMain.strDBConnection)
                conConnection.Open()
                Using cmdCommand As New SqlCommand("select IFCSeparationChar, IFCEncoding from NVConfig", conConnection)
                    Using drrReader As SqlDataReader = cmdCommand.ExecuteReader
                        If drrReader.Read Then
                            If Not IsDBNull(drrReader("IFCSeparationChar")) Then intSeparator = CInt(drrReader("IFCSeparationChar"))
                            If Not IsDBNull(drrReader("IFCEncoding")) Then intEncoding = CInt(drrReader("IFCEncoding"))
                        End If
                    End Using
                End Using
            End Using
            For Each strLine As String In File.ReadAllLines(FilePath, Encoding.GetEncoding(intEncoding))
                ' Lines that are empty or only whitespace are skipped. Split keeps empty fields,
                ' so "a", tab, tab, "b" gives three values with an empty middle one.
                If Trim(strLine) <> "" Then EventDataArray.Add(New ArrayList(Split(strLine, ChrW(intSeparator))))
            Next
        End Sub

        Private Sub ReadExcel()
            Using stmFile As FileStream = File.Open(FilePath, FileMode.Open, FileAccess.Read)
                Using xlsReader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(stmFile)
                    Do
                        ' With ImportTable empty, the first sheet is read. Otherwise sheets are
                        ' skipped until one matches the name, ignoring case.
                        If ImportTable = "" OrElse String.Equals(xlsReader.Name, ImportTable, StringComparison.OrdinalIgnoreCase) Then
                            While xlsReader.Read
                                Dim chlRow As New ArrayList
                                For intA As Integer = 0 To xlsReader.FieldCount - 1
                                    ' Empty cells come back as Nothing and become empty strings;
                                    ' every other value is turned into text with ToString.
                                    chlRow.Add(If(xlsReader.GetValue(intA), "").ToString)
                                Next
                                EventDataArray.Add(chlRow)
                            End While
                            ' Stops after the first matching sheet. If no sheet matches, nothing
                            ' is read and ImportFromFile reports that there is no data.
                            Exit Do
                        End If
                    Loop While xlsReader.NextResult
                End Using
            End Using
        End Sub
    End Class

End Namespace
