' Reads where and how the clock is drawn on a terminal's default screen template from SQL Server
' and copies those settings into the xmlParameter object passed in. The one shared method opens
' its own connection and joins the terminal, template and template text tables. It keeps only the
' text row whose default value is the clock placeholder. If no row matches, the object is left
' unchanged.
Imports System.Data.SqlClient

Public Class ClockParameter


    ' ---------------------------------------------------------------------------------
    ' Sub:        GetFromTemplate(ref xmlParameter)
    ' ---------------------------------------------------------------------------------
    ' In:         TerminalID - Terminal ID
    '             ParameterXML - Xml Parameter Class
    '             strDBConnection - Connection String
    ' ---------------------------------------------------------------------------------
    Public Shared Sub GetFromTemplate(ByVal TerminalID As Integer, ByRef ParameterXML As xmlParameter, ByVal strDBConnection As String)
        Dim strSQL As String
        Try

            Using DBConnection As New SqlConnection(strDBConnection)
                DBConnection.Open()

                strSQL = "select "
                strSQL += "DefValue, Xval, YVal, FColor, BColor, fontsize, fontname "
                strSQL += "from NVTerminal, NVTemplate, NVTempText "
                strSQL += "where NVTerminal.NVDefaultScreenID = NVTemplate.ID "
                strSQL += "and NVTempText.NVTemplateID = NVTemplate.ID "
                strSQL += "and NVTerminal.ID = @TerminalID "
                ' The clock is found by this literal placeholder value, so a template without that
                ' text yields no row.
                strSQL += "and DefValue = '#{$Clock}' "

                Using sqlCMD As New SqlCommand(strSQL, DBConnection)
                    sqlCMD.Parameters.AddWithValue("@TerminalID", TerminalID)
                    Using rsData As SqlDataReader = sqlCMD.ExecuteReader()
                        ' Only the first matching row is used; any further rows for the same
                        ' template are ignored.
                        If (rsData.Read() = True) Then
                            With ParameterXML
                                .Clock_X = CInt(rsData.Item("xval"))
                                .Clock_Y = CInt(rsData.Item("yval"))
                                .Clock_Size = CInt(rsData.Item("fontsize"))
                                ' Border is not stored in these tables and is always set to zero
                                ' here.
                                .Clock_Border = 0
                                .Clock_Font = rsData.Item("fontname").ToString
                                ' Colours are stored as Win32 integers in 0x00BBGGRR order, so 255
                                ' becomes red and ToHtml gives "#FF0000".
                                .Clock_Color = System.Drawing.ColorTranslator.ToHtml(
                                               System.Drawing.ColorTranslator.FromWin32(CInt(rsData.Item("fcolor"))))
                                .Clock_Background = System.Drawing.ColorTranslator.ToHtml(
                                               System.Drawing.ColorTranslator.FromWin32(CInt(rsData.Item("bcolor"))))
                            End With
                        End If
                    End Using
                End Using
            End Using

        Catch exp As Exception
            ' Errors are rethrown, so the caller can tell a failed read from one without a
            ' clock row.
            Console.WriteLine(exp.ToString)
            Throw
        End Try
    End Sub


End Class
