' Loads the configuration form: when it opens, three lookup combo boxes are filled from the
' interface type, encoding and Exchange version tables, and then the single NVConfig row is copied
' into the form's text boxes, check boxes and combos. Columns that are NULL get a fixed default
' instead. The stored IDs for interface type, encoding and Exchange version are kept in form-level
' variables and handed to FindItemByID together with the matching combo. Every database error is
' written to the console and to frmMain.LogMessage and then swallowed, so the form still opens
' with whatever was filled before the failure.
Imports System.Data.SqlClient
Partial Public Class frmConfiguration
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' The combos are filled before LoadConfig runs so each one already holds its DisplayItem
	''' entries when LoadConfig passes it to FindItemByID with the stored ID; reversing the order
	''' would hand FindItemByID empty combos.
	''' </summary>
	Private Sub Config_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		FillIFCTypesCombo()
		FillIFCEncodingCombo()
        FillIFCExchangeVersionCombo()
        LoadConfig()
	End Sub

	''' <summary>
	''' Reads one configuration row and maps each column onto a control. If NVConfig is empty, Read
	''' returns False, no control is touched and Mode is left as it was. An exception partway
	''' through (for example CInt on a non-numeric value) stops the remaining assignments, leaving
	''' the controls set so far filled and the rest unchanged.
	''' </summary>
	Private Sub LoadConfig()
		Try
			Dim sql As String
			' The nested Using blocks close the reader, command and connection even when a
			' conversion below throws and control jumps to the Catch.
			Using myConnection As New SqlConnection(strDBConnection)
				myConnection.Open()
				' Every column name read through myReader below must appear in this select list;
				' asking the reader for a column that is not selected throws, which would end
				' loading at that point.
				sql = "select "
                sql += "HotelName, LicenseKey, PIN, SecurityEnabled, ShowNextEvent, "
                sql += "DefaultQRCodeBookingURL, DefaultText1, DefaultText2, DefaultText3, DefaultPrivateMessage, "
                sql += "PreStartTime, PostEndTime, PublicPreStartTime, PublicPostEndTime, "
                sql += "AutoUpdateBigDisp, BigDispAllRoom, "
                sql += "IFCType, IFCAddress, IFCPollingInterval, IFCDoNotShow, IFCDataSchema, IFCEncoding, IFCSeparationChar, "
                sql += "IFCImportTable, IFCLogging, IFCUser, IFCPassword, "
                sql += "IFCExchangeAccount, IFCExchangeDomain, IFCExchangePassword, IFCExchangeVersion, IFCExchangeAutodiscover, "
                sql += "EventNextDayPublishEnabled, EventNextDayPublishTime, EventDefaultStartTime, EventDefaultEndTime, DaysInAdvance, "
                sql += "DBReorgHistory, FTPTimeOut, FTPCheckStatus, FTPcheckInterval, DefaultExportPath, "
                sql += "HTTPPhysicalPath, HTTPDefaultURL, "
                sql += "GitNETDefaultURL, GitNETAuthRequired, GitNETDefaultUser, GitNETDefaultPassword "
                sql += "from NVConfig "
				Using myCommand As New SqlCommand(sql, myConnection)
					Using myReader As SqlDataReader = myCommand.ExecuteReader()
						' Only the first returned row is used, and the query has no ORDER BY, so
						' if the table ever holds more than one row, which one is shown is up to
						' the server.
						If myReader.Read() Then
							' Retrieve general configuration information
							If Not IsDBNull(myReader("HotelName")) Then txtHotelName.Text = myReader("HotelName").ToString
							If Not IsDBNull(myReader("LicenseKey")) Then txtLicenseKey.Text = myReader("LicenseKey").ToString
                            ' The same stored PIN is written into both PIN boxes, so the two start
                            ' out matching.
                            If Not IsDBNull(myReader("PIN")) Then
								txtPIN1.Text = myReader("PIN").ToString
								txtPIN2.Text = myReader("PIN").ToString
							End If
							' Flag columns follow this pattern: any nonzero integer checks the
							' box, 0 unchecks it, and NULL unchecks it; for example a stored 2
							' gives Checked = True.
							If Not IsDBNull(myReader("SecurityEnabled")) Then
								If CInt(myReader("SecurityEnabled")) = 0 Then
									chkSecurityEnabled.Checked = False
								Else
									chkSecurityEnabled.Checked = True
								End If
							Else
								chkSecurityEnabled.Checked = False
							End If
							If Not IsDBNull(myReader("ShowNextEvent")) Then
								If CInt(myReader("ShowNextEvent")) = 0 Then
									chkShowNextEvent.Checked = False
								Else
									chkShowNextEvent.Checked = True
								End If
							Else
								chkShowNextEvent.Checked = False
							End If

							' Retrieve QRCODE configuration information 
							If Not IsDBNull(myReader("DefaultQRCodeBookingURL")) Then txtQRCodeBookingURL.Text = myReader("DefaultQRCodeBookingURL").ToString
                            If Not IsDBNull(myReader("DefaultText1")) Then txtDefaultText1.Text = myReader("DefaultText1").ToString
                            If Not IsDBNull(myReader("DefaultText2")) Then txtDefaultText2.Text = myReader("DefaultText2").ToString
                            If Not IsDBNull(myReader("DefaultText3")) Then txtDefaultText3.Text = myReader("DefaultText3").ToString
                            If Not IsDBNull(myReader("DefaultPrivateMessage")) Then txtDefaultPrivateMessage.Text = myReader("DefaultPrivateMessage").ToString

							' Retrieve Big Display configuration information 
							If Not IsDBNull(myReader("PreStartTime")) Then
								txtPreStart.Text = myReader("PreStartTime").ToString
							Else
								txtPreStart.Text = "0"
							End If
							If Not IsDBNull(myReader("PostEndTime")) Then
								txtPostEnd.Text = myReader("PostEndTime").ToString
							Else
								txtPostEnd.Text = "0"
							End If
							If Not IsDBNull(myReader("PublicPreStartTime")) Then
								txtPublicPreStart.Text = myReader("PublicPreStartTime").ToString
							Else
								txtPublicPreStart.Text = "0"
							End If
							If Not IsDBNull(myReader("PublicPostEndTime")) Then
								txtPublicPostEnd.Text = myReader("PublicPostEndTime").ToString
							Else
								txtPublicPostEnd.Text = "0"
							End If

							' Retrieve advanced day events configuration information 
							If Not IsDBNull(myReader("EventNextDayPublishEnabled")) Then
								If CInt(myReader("EventNextDayPublishEnabled")) = 0 Then
									chkNextDayEventsEnabled.Checked = False
								Else
									chkNextDayEventsEnabled.Checked = True
								End If
							Else
								chkNextDayEventsEnabled.Checked = False
							End If
							' NULL times fall back to fixed defaults of 18:00, 07:00 and 19:00,
							' passed to the Value property as strings.
							If Not IsDBNull(myReader("EventNextDayPublishTime")) Then
								cdeNextDayEventsPublishTime.Value = myReader("EventNextDayPublishTime").ToString
							Else
								cdeNextDayEventsPublishTime.Value = "18:00:00"
							End If
							If Not IsDBNull(myReader("EventDefaultStartTime")) Then
								cdeDefaultEventStartTime.Value = myReader("EventDefaultStartTime").ToString
							Else
								cdeDefaultEventStartTime.Value = "07:00:00"
							End If
							If Not IsDBNull(myReader("EventDefaultEndTime")) Then
								cdeDefaultEventEndTime.Value = myReader("EventDefaultEndTime").ToString
							Else
								cdeDefaultEventEndTime.Value = "19:00:00"
							End If
							If Not IsDBNull(myReader("DaysInAdvance")) Then
								txtDaysInAdvance.Text = myReader("DaysInAdvance").ToString
							Else
								' When DaysInAdvance is NULL the box shows "5".
								txtDaysInAdvance.Text = "5"
							End If

							' intIFCTypeID is updated only when the column has a value; on NULL
							' the variable keeps whatever it held and FindItemByID is called with
							' 0 instead.
							If Not IsDBNull(myReader("IFCType")) Then
                                intIFCTypeID = CInt(myReader("IFCType"))
                                FindItemByID(cboIFCTypes, intIFCTypeID)
							Else
                                FindItemByID(cboIFCTypes, 0)
							End If
							If Not IsDBNull(myReader("IFCAddress")) Then txtIFCAddress.Text = myReader("IFCAddress").ToString
							If Not IsDBNull(myReader("IFCPollingInterval")) Then txtIFCPolling.Text = myReader("IFCPollingInterval").ToString
							' A NULL IFCDoNotShow is shown as the literal text "./.".
							If Not IsDBNull(myReader("IFCDoNotShow")) Then
								txtIFCDoNotShow.Text = myReader("IFCDoNotShow").ToString
							Else
								txtIFCDoNotShow.Text = "./."
							End If
							' Unlike the security and next-event flags, a NULL IFCLogging column
							' defaults to checked.
							If Not IsDBNull(myReader("IFCLogging")) Then
								If CInt(myReader("IFCLogging")) = 0 Then
									chkIFCLogging.Checked = False
								Else
									chkIFCLogging.Checked = True
								End If
							Else
								chkIFCLogging.Checked = True
							End If
							If Not IsDBNull(myReader("IFCDataSchema")) Then
								txtIFCDataSchema.Text = myReader("IFCDataSchema").ToString
							Else
								txtIFCDataSchema.Text = "0"
							End If
							' A NULL separation character is shown as the text "9".
							If Not IsDBNull(myReader("IFCSeparationChar")) Then
								txtIFCSeparationChar.Text = myReader("IFCSeparationChar").ToString
							Else
								txtIFCSeparationChar.Text = "9"
							End If

							' Same handling as the interface type: intIFCEncoding changes only for
							' a non-NULL value, and NULL passes 0 to FindItemByID.
							If Not IsDBNull(myReader("IFCEncoding")) Then
								intIFCEncoding = CInt(myReader("IFCEncoding"))
                                FindItemByID(cboIFCEncoding, intIFCEncoding)
							Else
                                FindItemByID(cboIFCEncoding, 0)
							End If
							If Not IsDBNull(myReader("IFCImportTable")) Then
								txtIFCImportTable.Text = myReader("IFCImportTable").ToString
							Else
								txtIFCImportTable.Text = ""
							End If
							If Not IsDBNull(myReader("IFCUser")) Then txtIFCUser.Text = myReader("IFCUser").ToString
							If Not IsDBNull(myReader("IFCPassword")) Then txtIFCPassword.Text = myReader("IFCPassword").ToString

							' Retrieve ExchangeVersion information 
							If Not IsDBNull(myReader("IFCExchangeAccount")) Then txtIFCExchangeAccount.Text = myReader("IFCExchangeAccount").ToString
							If Not IsDBNull(myReader("IFCExchangeDomain")) Then txtIFCExchangeDomain.Text = myReader("IFCExchangeDomain").ToString
							If Not IsDBNull(myReader("IFCExchangePassword")) Then txtIFCExchangePassword.Text = myReader("IFCExchangePassword").ToString
							' Same handling again for the Exchange version: intIFCExchangeVersion
							' changes only for a non-NULL value, and NULL passes 0 to
							' FindItemByID.
							If Not IsDBNull(myReader("IFCExchangeVersion")) Then
                                intIFCExchangeVersion = CInt(myReader("IFCExchangeVersion"))
                                FindItemByID(cboIFCExchangeVersion, intIFCExchangeVersion)
							Else
                                FindItemByID(cboIFCExchangeVersion, 0)
							End If
							If Not IsDBNull(myReader("IFCExchangeAutodiscover")) Then
								If CInt(myReader("IFCExchangeAutodiscover")) = 0 Then
									chkIFCExchangeAutodiscover.Checked = False
								Else
									chkIFCExchangeAutodiscover.Checked = True
								End If
							Else
								chkIFCExchangeAutodiscover.Checked = False
							End If
							' Mode becomes "Update" only after a row was read and every assignment
							' above succeeded; a failure in the settings below still leaves Mode
							' set to "Update".
							Mode = "Update"

							' Retrieve Big Display refresh settings
							If Not IsDBNull(myReader("AutoUpdateBigDisp")) Then
								If CInt(myReader("AutoUpdateBigDisp")) = 0 Then
									ChkBoxAutoUpdate.Checked = False
								Else
									ChkBoxAutoUpdate.Checked = True
								End If
							Else
								ChkBoxAutoUpdate.Checked = True
							End If
							' This flag is inverted compared with the others: a stored 0 checks
							' ChkBoxInclAllRoom and any nonzero value unchecks it, so 1 gives
							' Checked = False; NULL also gives checked.
							If Not IsDBNull(myReader("BigDispAllRoom")) Then
								If CInt(myReader("BigDispAllRoom")) = 0 Then
									ChkBoxInclAllRoom.Checked = True
								Else
									ChkBoxInclAllRoom.Checked = False
								End If
							Else
								ChkBoxInclAllRoom.Checked = True
							End If

							' When the column is NULL the history box shows "30".
							If Not IsDBNull(myReader("DBReorgHistory")) Then
								txtDBReorgHistory.Text = myReader("DBReorgHistory").ToString
							Else
								txtDBReorgHistory.Text = "30"
							End If

							' The FTP timeout shows "20" when NULL, the check interval shows "10",
							' and the status check box defaults to checked.
							If Not IsDBNull(myReader("FTPTimeOut")) Then
								txtFTPTimeout.Text = myReader("FTPTimeOut").ToString
							Else
								txtFTPTimeout.Text = "20"
							End If
							If Not IsDBNull(myReader("FTPCheckStatus")) Then
								If CInt(myReader("FTPCheckStatus")) = 0 Then
									chkTerminalStatus.Checked = False
								Else
									chkTerminalStatus.Checked = True
								End If
							Else
								chkTerminalStatus.Checked = True
							End If
							If Not IsDBNull(myReader("FTPcheckInterval")) Then
								txtFTPCheckInterval.Text = myReader("FTPcheckInterval").ToString
							Else
								txtFTPCheckInterval.Text = "10"
							End If
							If Not IsDBNull(myReader("DefaultExportPath")) Then
								txtExportPath.Text = myReader("DefaultExportPath").ToString
							Else
								txtExportPath.Text = ""
							End If
							If Not IsDBNull(myReader("HTTPPhysicalPath")) Then
								txtHTTPPhysicalPath.Text = myReader("HTTPPhysicalPath").ToString
							Else
								txtHTTPPhysicalPath.Text = ""
							End If
							If Not IsDBNull(myReader("HTTPDefaultURL")) Then
								txtHTTPdefaultURL.Text = myReader("HTTPDefaultURL").ToString
							Else
								txtHTTPdefaultURL.Text = ""
							End If
							If Not IsDBNull(myReader("GitNETDefaultURL")) Then
								txtGitNETdefaultURL.Text = myReader("GitNETDefaultURL").ToString
							Else
								txtGitNETdefaultURL.Text = ""
							End If
							' This flag is converted with CBool rather than CInt, so a bit or
							' boolean column and any nonzero number both give checked; NULL also
							' defaults to checked.
							If Not IsDBNull(myReader("GitNETAuthRequired")) Then
								If Not CBool(myReader("GitNETAuthRequired")) Then
									chkGitNETAuthRequired.Checked = False
								Else
									chkGitNETAuthRequired.Checked = True
								End If
							Else
								chkGitNETAuthRequired.Checked = True
							End If
							If Not IsDBNull(myReader("GitNETDefaultUser")) Then
								txtGitNETdefaultUSER.Text = myReader("GitNETDefaultUser").ToString
							Else
								txtGitNETdefaultUSER.Text = ""
							End If
							If Not IsDBNull(myReader("GitNETDefaultPassword")) Then
								txtGitNETdefaultPassword.Text = myReader("GitNETDefaultPassword").ToString
							Else
								txtGitNETdefaultPassword.Text = ""
							End If

						End If
					End Using
				End Using
			End Using
		Catch ex As Exception
			' The exception is not rethrown; the full text goes to the console and to
			' frmMain.LogMessage with an "ERROR > " prefix.
			System.Console.WriteLine(ex.ToString)
			frmMain.LogMessage("ERROR > " & ex.ToString)
		End Try
    End Sub

    ''' <summary>
    ''' Fills cboIFCTypes with one DisplayItem per NVInterfaceTypes row. Cleanup is done by hand in
    ''' Finally rather than with Using blocks, so every object is released on both the success path
    ''' and the error path.
    ''' </summary>
    Private Sub FillIFCTypesCombo() ' output to cboIFCTypes
        Dim myConnection As New SqlConnection
        Dim myCommand As SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing
		Try
			myConnection.ConnectionString = strDBConnection
			myConnection.Open()
			Dim strSQL As String = "Select "
			strSQL += "ID, Name "
			strSQL += "from NVInterfaceTypes "
			myCommand = New SqlCommand(strSQL, myConnection)
			myReader = myCommand.ExecuteReader()

			Dim cbItems As DisplayItem
			' Clearing the text and the items first keeps a repeated call from adding the same
			' entries twice.
			cboIFCTypes.Text = ""
			cboIFCTypes.Items.Clear()
			Do While (myReader.Read())
				' Each entry shows Name and carries ID as an integer; a NULL or non-numeric ID
				' makes CInt throw, which ends the loop and leaves only the rows added so far.
				cbItems = New DisplayItem(myReader("Name").ToString, CInt(myReader("ID")))
				cboIFCTypes.Items.Add(cbItems)
			Loop
			' Selecting the first entry keeps the combo from being blank whenever the table has
			' rows; LoadConfig afterwards passes this combo to FindItemByID with the stored type
			' ID.
			If cboIFCTypes.Items.Count > 0 Then cboIFCTypes.SelectedIndex = 0
			myReader.Close()
			myCommand.Dispose()
		Catch ex As Exception
			System.Console.WriteLine(ex.ToString)
			frmMain.LogMessage("ERROR > " & ex.ToString)
		Finally
			' The normal path has already closed the reader, so Finally closes it only if an
			' exception left it open. The connection is closed only if it is not already in the
			' Closed state and is then disposed in either case.
			If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
			If myCommand IsNot Nothing Then myCommand.Dispose()
			If myConnection IsNot Nothing Then
				If myConnection.State <> ConnectionState.Closed Then myConnection.Close()
				myConnection.Dispose()
			End If
		End Try
	End Sub

	''' <summary>
	''' Same fill pattern for cboIFCEncoding, but the integer carried by each entry comes from the
	''' Code column of NVInterfaceEncoding rather than an ID column. The Using blocks release the
	''' reader, command and connection if reading fails.
	''' </summary>
	Private Sub FillIFCEncodingCombo() ' output to cboIFCEncoding
		Try
			Using myConnection As New SqlConnection(strDBConnection)
				myConnection.Open()
				Dim strSQL As String = "Select "
				strSQL += "Code, Name "
				strSQL += "from NVInterfaceEncoding "
				Using myCommand As New SqlCommand(strSQL, myConnection)
					Using myReader As SqlDataReader = myCommand.ExecuteReader()
						Dim cbItems As DisplayItem
						cboIFCEncoding.Text = ""
						cboIFCEncoding.Items.Clear()
						Do While (myReader.Read())
							' As with the interface types, a NULL or non-numeric Code stops
							' filling at that row and leaves a partial list.
							cbItems = New DisplayItem(myReader("Name").ToString, CInt(myReader("Code")))
							cboIFCEncoding.Items.Add(cbItems)
						Loop
						If cboIFCEncoding.Items.Count > 0 Then cboIFCEncoding.SelectedIndex = 0
						myReader.Close()
						myCommand.Dispose()
					End Using
				End Using
			End Using
		Catch ex As Exception
			System.Console.WriteLine(ex.ToString)
			frmMain.LogMessage("ERROR > " & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Fills cboIFCExchangeVersion from NVExchangeVersions using the same ID and Name mapping and
	''' the same manual Finally cleanup as FillIFCTypesCombo, selecting the first entry when any
	''' rows exist.
	''' </summary>
	Private Sub FillIFCExchangeVersionCombo() ' output to cboIFCExchangeVersion
		Dim myConnection As New SqlConnection
		Dim myCommand As SqlCommand = Nothing
		Dim myReader As SqlDataReader = Nothing
		Try
			myConnection.ConnectionString = strDBConnection
			myConnection.Open()
			Dim strSQL As String = "Select "
			strSQL += "ID, Name "
			strSQL += "from NVExchangeVersions "
			myCommand = New SqlCommand(strSQL, myConnection)
			myReader = myCommand.ExecuteReader()

			Dim cbItems As DisplayItem
			cboIFCExchangeVersion.Text = ""
			cboIFCExchangeVersion.Items.Clear()
			Do While (myReader.Read())
				cbItems = New DisplayItem(myReader("Name").ToString, CInt(myReader("ID")))
				cboIFCExchangeVersion.Items.Add(cbItems)
			Loop
			If cboIFCExchangeVersion.Items.Count > 0 Then cboIFCExchangeVersion.SelectedIndex = 0
			myReader.Close()
			myCommand.Dispose()
		Catch ex As Exception
			System.Console.WriteLine(ex.ToString)
			frmMain.LogMessage("ERROR > " & ex.ToString)
		Finally
			If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
			If myCommand IsNot Nothing Then myCommand.Dispose()
			If myConnection IsNot Nothing Then
				If myConnection.State <> ConnectionState.Closed Then myConnection.Close()
				myConnection.Dispose()
			End If
		End Try
	End Sub
End Class
