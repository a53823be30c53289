' Drives one device through the Bounce API and keeps its NVTerminal row in step with it. Each EPOP
' opens its own Bounce instance when constructed. The Bounce-calling methods check that instance
' first, log to the form, the database log and the console, and turn exceptions into a failure
' return; Wait4Modi2Configure is the one that does none of this. Configure is the registration
' entry point: it reads the row for mTaskID and builds a second EPOP for that device. By the row's
' MoDiConfiguration it chains AddMoDiProduct, AddMoDi, Wait4Modi2Configure and AssignMoDi2Product,
' or DeleteProduct then DeleteMoDi for the old address, writing the status before and after.
' SendImage pushes a picture to the device in mMoDiID and waits until the update leaves its
' in-progress states.
Imports calvoLia.vmMoDi.General
Imports System.Data.SqlClient
Imports CALDEZO.Bounce
Imports System.IO

Namespace vmMoDi
Public Class EPOP

    ''' <summary>
    ''' Each SQL method opens its own connection from this string rather than sharing one, so the
    ''' methods can be called in any order without connection state carrying over.
    ''' </summary>
    Private mDBConnectString As String
    ''' <summary>
    ''' Used as NVTerminal.ID in every row-keyed query and as the task number in log lines;
    ''' Configure and DeviceConfigurationStatus both select the row by it.
    ''' </summary>
    Private mTaskID As Integer
    Private mConnectorName As String
    ''' <summary>
    ''' Bounce product and device ID, taken by Configure from NVTerminal.IP_Add; it stays Nothing
    ''' under the four-argument constructor, so the methods that pass it to Bounce need the
    ''' six-argument one.
    ''' </summary>
    Private mMoDiID As String
    Private mDeviceName As String
    Private mDebugMode As Boolean
    ''' <summary>
    ''' Set by NewBounceInstance and left Nothing when creation fails, the database check fails or
    ''' an exception occurs, which BounceInstanceOK then reports as False.
    ''' </summary>
    Private bouAPI As CALDEZO.Bounce.Bounce

    ''' <summary>
    ''' The Bounce API uses this database (My.Settings; by default the local SQLBOUNCE instance),
    ''' separate from mDBConnectString, which holds the NVTerminal and NVFTPUpload tables.
    ''' </summary>
    Private strDBBounce As String = My.Settings.BounceConnectionString

    Private vmlWrite As New vmLog

    ''' <summary>
    ''' Four-argument form, enough for Configure, which reads the device ID itself; mMoDiID and
    ''' mDeviceName stay unset. Both constructors end by creating a Bounce instance, so every EPOP
    ''' holds its own.
    ''' </summary>
    Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
        mConnectorName = ConnectorName
        mTaskID = TaskID
        mDebugMode = DebugMode
        mDBConnectString = DBConnectString
        vmlWrite.ConnectString = mDBConnectString
        NewBounceInstance()
    End Sub

    ''' <summary>
    ''' Six-argument form for per-device work such as SendImage and the Configure steps; TaskID and
    ''' MoDiID are ByRef but are only copied into fields.
    ''' </summary>
    Public Sub New(ByVal ConnectorName As String, ByRef TaskID As Integer, ByRef MoDiID As String, ByVal DeviceName As String, ByVal DebugMode As Boolean, ByVal DBConnectString As String)
        mConnectorName = ConnectorName
        mTaskID = TaskID
        mMoDiID = MoDiID
        mDeviceName = DeviceName
        mDebugMode = DebugMode
        mDBConnectString = DBConnectString
        vmlWrite.ConnectString = mDBConnectString
        NewBounceInstance()
    End Sub

    ''' <summary>
    ''' Values stored in NVTerminal.MoDiConfiguration. Configure acts on 2, 3 and 4, writes -1 while
    ''' it works and 1 or 0 when a sequence finishes; rows holding -1, 0 or 1 fall through its
    ''' Select untouched.
    ''' </summary>
    Private Enum Config
        vmInConfiguration = -1
        vmUnconfigured = 0
        vmConfigured = 1
        vmAdd = 2
        vmRemove = 3
        vmReplace = 4
    End Enum

    ''' <summary>
    ''' Builds the Bounce API against strDBBounce and keeps it only if DbConnectionOK passes. On any
    ''' failure bouAPI ends as Nothing, so later methods take their no-instance path instead of
    ''' raising.
    ''' </summary>
    Private Sub NewBounceInstance()

        Try
            Dim uRes As UInteger = 0
            bouAPI = New CALDEZO.Bounce.Bounce("viewMAX Connector", strDBBounce, uRes)
            If bouAPI IsNot Nothing Then
                Console.WriteLine("Successfully created an instance of the Bounce API")
                If bouAPI.DbConnectionOK() Then
                    Console.WriteLine("Successfully connected to the database")
                Else
                    Console.WriteLine("Failed to connect to the database")
                    ' Dropping the instance here means a Bounce object that can't reach its
                    ' database counts the same as no instance at all.
                    bouAPI = Nothing
                End If
            Else
                Console.WriteLine("Failed to create an instance of the Bounce API")
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            bouAPI = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Gate checked by every Bounce-calling method except Wait4Modi2Configure before it touches
    ''' bouAPI.
    ''' </summary>
    Private ReadOnly Property BounceInstanceOK() As Boolean
        Get
            If bouAPI Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns True when UpdateProductImage hands back a positive handle and polling ends, whatever
    ''' final status is printed. It returns False for a bad handle, no instance or any exception,
    ''' each of which is logged.
    ''' </summary>
    Public Overloads Function SendImage(mstImage As MemoryStream) As Boolean

        Dim imageObj As Bitmap = Nothing
        Dim Handle As Integer = -1
        Dim UploadSuccess As Boolean = False
        Dim UpdateEmbedded As Boolean = True

        Try
            'Turn the image back into bitmap
            Using srcImage As Image = Image.FromStream(mstImage)
                imageObj = New Bitmap(srcImage)
            End Using
            Dim copyObj As Bitmap = imageObj
            ' ConvertToBitmap may return the same object or a new one; only in the second case is
            ' the pre-conversion copy disposed here, and the Finally disposes whichever object
            ' imageObj then holds.
            imageObj = ConvertToBitmap(copyObj)
            If imageObj IsNot copyObj Then copyObj.Dispose()

            If BounceInstanceOK() = True Then
                Dim updRes As UpdateInterface.BounceUpdateRequest
                Dim lastStatus As UpdateInterface.BounceUpdaterStatus
                Dim currStatus As UpdateInterface.BounceUpdaterStatus

                Console.WriteLine("Attempt product update.")
                ' Handle starts at -1 and counts as valid only if the call leaves it above zero;
                ' UpdateEmbedded is always True here.
                updRes = bouAPI.updateInterface.UpdateProductImage(imageObj, mMoDiID, UpdateInterface.BounceUpdatePriority.MediumPriority, "viewMAX update", UpdateEmbedded, Handle)
                Console.WriteLine(Handle.ToString & " {0}", updRes)
                If Handle > 0 Then
                    ' Starting from Unknown means the first polled status is printed
                    ' unless it is also Unknown.
                    lastStatus = UpdateInterface.BounceUpdaterStatus.Unknown
                    Console.WriteLine("{0}", lastStatus)
                    ' Polls every 3 seconds while the status is PendingAbort or UpdateInProgress
                    ' and prints only changes. Example: InProgress, InProgress, then any other
                    ' value prints Unknown, InProgress and the final value, sleeping twice (about
                    ' 6 seconds) before leaving. The loop has no time limit.
                    While True
                        currStatus = bouAPI.updateInterface.GetProductUpdateStatus(Handle)
                        If currStatus <> lastStatus Then
                            Console.WriteLine("{0}", currStatus)
                            lastStatus = currStatus
                        End If
                        Select Case currStatus
                            Case UpdateInterface.BounceUpdaterStatus.PendingAbort
                            Case UpdateInterface.BounceUpdaterStatus.UpdateInProgress
                            Case Else
                                Exit While
                        End Select
                        System.Threading.Thread.Sleep(3000)
                    End While

                    UploadSuccess = True
                    frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " sent - " & mDeviceName)
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " sent - " & mDeviceName)
                    Console.WriteLine("Image sent " & Now.ToLongTimeString & " - #C" & mTaskID.ToString & " - " & mDeviceName)
                Else
                    Console.WriteLine("Invalid Bounce Handle")
                    UploadSuccess = False
                End If
            Else
                frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce Instance for " & mTaskID.ToString & " - " & mDeviceName)
                UploadSuccess = False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
        Finally
            If imageObj IsNot Nothing Then imageObj.Dispose()
        End Try

        Return UploadSuccess

    End Function

    ''' <summary>
    ''' Reads the NVTerminal row for mTaskID and runs the sequence its MoDiConfiguration asks for.
    ''' It works through a second EPOP built from that row's Address and Name, so that instance has
    ''' mMoDiID set and its own Bounce connection. A missing row does nothing. Exceptions are
    ''' logged, including a null MoDiConfiguration failing CInt.
    ''' </summary>
    Public Sub Configure()

        Dim blnMapped As Boolean = True
        Dim epopConfigured As Boolean = False
        Dim nPendingTasks As Integer = 0
        Dim nModiStatus As Integer = 0

        Dim EpopRes As Boolean

        Dim vmlMoDi As EPOP
        ' Local that shadows the field of the same name, so this object's own mMoDiID is not
        ' changed by Configure.
        Dim mMoDiID As String = ""

        Try
            Using vmConn As New SqlConnection(mDBConnectString)
                vmConn.Open()

                Dim qyINI As String = "select "
                qyINI = qyINI & "ID, Name, IP_Add as Address, OldAddress, MoDiConfiguration "
                qyINI = qyINI & "from NVTerminal "
                qyINI = qyINI & "where ID = " & mTaskID.ToString & " "

                Using vmCmd As New SqlCommand(qyINI, vmConn)
                    ' The reader stays open while the Bounce steps run. The status and job updates
                    ' open their own connections, because a connection with an open reader can't
                    ' run another command unless MARS is enabled.
                    Using vmRead As SqlDataReader = vmCmd.ExecuteReader
                        If vmRead.Read Then
                            mMoDiID = vmRead.Item("Address").ToString
                            vmlMoDi = New EPOP(mConnectorName, mTaskID, mMoDiID, vmRead.Item("Name").ToString, False, mDBConnectString)
                            frmMain.UpdateLog("Device #D" & mMoDiID.ToString & " [" & mConnectorName & "] : Task #C" & mTaskID.ToString & " started - " & vmRead.Item("Name").ToString & "/" & vmRead.Item("MoDiConfiguration").ToString)
                            vmLog.WriteToDBLog("viewMAX Connector", "Device #D" & mMoDiID.ToString & " [" & mConnectorName & "] : Task #C" & mTaskID.ToString & " started - " & vmRead.Item("Name").ToString & "/" & vmRead.Item("MoDiConfiguration").ToString)
                            Console.WriteLine("Device #D" & mMoDiID.ToString & " [" & mConnectorName & "] : Task #C" & mTaskID.ToString & " started - " & vmRead.Item("Name").ToString & "/" & vmRead.Item("MoDiConfiguration").ToString)

                            ' Each step below runs only if the one before it succeeded, and a
                            ' break leaves the row at -1. Example: with MoDiConfiguration 2, an
                            ' AddMoDiProduct result of 2 (already exists) skips device setup and
                            ' writes 1 directly, while a result of 0 leaves -1.
                            Select Case CInt(vmRead.Item("MoDiConfiguration"))
                                Case Config.vmAdd
                                    vmlMoDi.DeviceConfigurationStatus(Config.vmInConfiguration)
                                    nModiStatus = vmlMoDi.AddMoDiProduct
                                    If nModiStatus = 1 Then
                                        EpopRes = vmlMoDi.AddMoDi
                                        If EpopRes Then
                                            EpopRes = vmlMoDi.Wait4Modi2Configure
                                            If EpopRes Then
                                                EpopRes = vmlMoDi.AssignMoDi2Product
                                                If EpopRes Then
                                                    vmlMoDi.DeviceConfigurationStatus(Config.vmConfigured)
                                                End If
                                            End If
                                        End If
                                    ElseIf nModiStatus = 2 Then
                                        vmlMoDi.DeviceConfigurationStatus(Config.vmConfigured)
                                    End If

                                ' Same add chain as vmAdd, but RestartLatestJob and the removal of
                                ' OldAddress then run whatever that chain returned. Example:
                                ' status 4 with the new device added and configured writes 1,
                                ' requeues this row's latest job, then deletes the old address's
                                ' product and, if that returns True, its device.
                                Case Config.vmReplace
                                    vmlMoDi.DeviceConfigurationStatus(Config.vmInConfiguration)
                                    nModiStatus = vmlMoDi.AddMoDiProduct
                                    If nModiStatus = 1 Then
                                        EpopRes = vmlMoDi.AddMoDi
                                        If EpopRes Then
                                            EpopRes = vmlMoDi.Wait4Modi2Configure
                                            If EpopRes Then
                                                EpopRes = vmlMoDi.AssignMoDi2Product
                                                If EpopRes Then
                                                    vmlMoDi.DeviceConfigurationStatus(Config.vmConfigured)
                                                End If
                                            End If
                                        End If
                                    ElseIf nModiStatus = 2 Then
                                        vmlMoDi.DeviceConfigurationStatus(Config.vmConfigured)
                                    End If
                                    'Restart latest job upon new device is registered
                                    RestartLatestJob(CInt(vmRead.Item("ID")))
                                    EpopRes = vmlMoDi.DeleteProduct(vmRead.Item("OldAddress").ToString)
                                    If EpopRes Then
                                        EpopRes = vmlMoDi.DeleteMoDi(vmRead.Item("OldAddress").ToString)
                                    End If

                                ' The row is written 0 whenever DeleteProduct returns True, after
                                ' DeleteMoDi has run; a False from DeleteProduct leaves it at -1.
                                Case Config.vmRemove
                                    vmlMoDi.DeviceConfigurationStatus(Config.vmInConfiguration)

                                    EpopRes = vmlMoDi.DeleteProduct(vmRead.Item("OldAddress").ToString)
                                    If EpopRes Then
                                        EpopRes = vmlMoDi.DeleteMoDi(vmRead.Item("OldAddress").ToString)
                                        vmlMoDi.DeviceConfigurationStatus(Config.vmUnconfigured)
                                    End If

                            End Select

                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mMoDiID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Device #D" & mMoDiID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Requeues only the newest NVFTPUpload job for the device whose status is N, F or S and whose
    ''' start time is not in the future. That job gets Status N, Counter 0 and a start time of now.
    ''' If no job qualifies, the subquery is empty and no row changes.
    ''' </summary>
    Protected Sub RestartLatestJob(ByVal DeviceID As Integer)

        Try
            Using vmConn As New SqlConnection(mDBConnectString)
                vmConn.Open()

                Dim sql As String
                sql = "update NVFTPUpload set "
                sql = sql & "Status = 'N', "
                sql = sql & "Counter = 0, "
                sql = sql & "DateTime_From = getdate() "
                sql = sql & "where NVFTPUpload.ID = ("
                sql = sql & "select TOP 1 "
                sql = sql & "ID "
                sql = sql & "from NVFTPUpload "
                sql = sql & "where NVTerminalID = " & CType(DeviceID, String) & " "
                ' SQL Server ignores trailing spaces in = comparisons, so 'N ' matches a stored
                ' 'N' whether or not the column is padded.
                sql = sql & "and (STATUS = 'N ' or STATUS = 'F ' or STATUS = 'S ') "
                ' Style 120 renders yyyy-mm-dd hh:mi:ss, so the string comparison orders
                ' chronologically to the second, and a job starting in the current second still
                ' qualifies.
                sql = sql & "and convert(varchar,Datetime_From,120) <= Convert(varchar, getdate(), 120) "
                sql = sql & "order by DateTime_From desc) "

                Using vmCmd As New SqlCommand(sql, vmConn)
                    vmCmd.ExecuteNonQuery()
                End Using

                frmMain.UpdateLog("Device #D" & DeviceID.ToString & " [" & mConnectorName & "] : Latest job restarted")
                vmLog.WriteToDBLog("viewMAX Connector", "Device #D" & DeviceID.ToString & " [" & mConnectorName & "] : Latest job restarted")

            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Device #D" & DeviceID.ToString & " [" & mConnectorName & "] :" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the device's EPOP status and logs its configuration_state as a failure entry. The
    ''' return is False on every path, so callers learn the state only from the logs.
    ''' </summary>
    Overloads Function GetMoDiFailStatus() As Boolean

        Dim blnFailStatus As Boolean = False

        Try
            If BounceInstanceOK() = True Then
                Dim epopStatus As New ProductInterface.EPOPStatus
                bouAPI.productInterface.GetEpopStatus(mMoDiID, epopStatus)

                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " failure - " & epopStatus.configuration_state.ToString)
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " failure - " & epopStatus.configuration_state.ToString)
                Console.WriteLine("MoDi failure #D" & mTaskID.ToString & " - MoDi " & mMoDiID & " failure - " & epopStatus.configuration_state.ToString)

                blnFailStatus = False
            Else
                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce Instance for " & mTaskID.ToString & " - " & mMoDiID)
                blnFailStatus = False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            blnFailStatus = False
        End Try

        Return blnFailStatus

    End Function

    ''' <summary>
    ''' Creates the Bounce product named after mMoDiID, with a description and the current time as
    ''' text. Returns 1 when created, 2 when the product or device already exists, and 0 for any
    ''' other result, no instance or an exception. Configure goes on to device setup only on 1.
    ''' </summary>
    Function AddMoDiProduct() As Integer

        Dim epopOK As Integer = 0
        Dim epopRes As ProductInterface.ProductRes

        Try
            If BounceInstanceOK() = True Then
                epopRes = bouAPI.productInterface.AddProduct(mMoDiID, mMoDiID & " : added by viewMAX", Now.ToString())
                If epopRes = ProductInterface.ProductRes.Success Then
                    epopOK = 1
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " added")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " added")
                    Console.WriteLine("MoDi product added " & Now.ToLongTimeString & " - " & mMoDiID)
                ElseIf epopRes = ProductInterface.ProductRes.SuccessProductAlreadyExists Or epopRes = ProductInterface.ProductRes.FailedEpopAlreadyExists Then
                    epopOK = 2
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " already exist")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " already exist")
                    Console.WriteLine("MoDi already exist " & Now.ToLongTimeString & " - " & mMoDiID)
                Else
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " add failed ")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & mMoDiID & " add failed ")
                    Console.WriteLine("MoDi fail to add product " & Now.ToLongTimeString & " - " & mMoDiID)
                    epopOK = 0
                End If
                epopRes = Nothing
            Else
                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce Instance for " & mTaskID.ToString & " - " & mMoDiID)
                epopOK = 0
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            epopOK = 0
        End Try

        Return epopOK

    End Function

    ''' <summary>
    ''' Success or FailedEpopAlreadyExists returns True. ProbableAlreadyExists and every other result return
    ''' False without a log line.
    ''' </summary>
    Function AddMoDi() As Boolean

        Dim epopOK As Boolean = False
        Dim epopRes As ProductInterface.ProductRes

        Try
            If BounceInstanceOK() = True Then
                ' Registers the device itself under the same ID; Configure calls this only after
                ' AddMoDiProduct returned 1.
                epopRes = bouAPI.productInterface.AddEpop(mMoDiID)
                If epopRes = ProductInterface.ProductRes.ProbableAlreadyExists Then

                ElseIf epopRes = ProductInterface.ProductRes.Success Or epopRes = ProductInterface.ProductRes.FailedEpopAlreadyExists Then
                    epopOK = True
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " added")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " added")
                    Console.WriteLine("Add new MoDi " & Now.ToLongTimeString & " - " & mMoDiID)
                End If
                epopRes = Nothing
            Else
                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce Instance for " & mTaskID.ToString & " - " & mMoDiID)
                epopOK = False
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            epopOK = False
        End Try

        Return epopOK

    End Function

    ''' <summary>
    ''' Assigns the device to the product of the same ID, as created by AddMoDiProduct. Only Success
    ''' returns True.
    ''' </summary>
    Function AssignMoDi2Product() As Boolean

        Dim epopOK As Boolean = False
        Dim epopRes As ProductInterface.ProductRes

        Try
            If BounceInstanceOK() = True Then
                epopRes = bouAPI.productInterface.AssignEpop(mMoDiID, mMoDiID)

                If epopRes = ProductInterface.ProductRes.ProbableAlreadyExists Then

                ElseIf epopRes = ProductInterface.ProductRes.Success Then
                    epopOK = True
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " assigned")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : MoDi " & mMoDiID & " assigned")
                    Console.WriteLine("Assign MoDi " & Now.ToLongTimeString & " - " & mMoDiID)
                End If
                epopRes = Nothing
            Else
                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce Instance for " & mTaskID.ToString & " - " & mMoDiID)
                epopOK = False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            epopOK = False
        End Try

        Return epopOK

    End Function

    ''' <summary>
    ''' Deletes the Bounce product with the given ID, which Configure passes as the row's
    ''' OldAddress, not this instance's mMoDiID.
    ''' </summary>
    Function DeleteProduct(ByVal strMoDiID As String) As Boolean

        ' Starts True, so any result code from DeleteProduct returns True, not only Success or
        ' DeletePending; only a missing Bounce instance or an exception returns False. Callers
        ' that go on to DeleteMoDi depend on this.
        Dim blnDeleteProduct As Boolean = True

        Dim uRes As UInteger = 0
        Dim epopRes As ProductInterface.ProductRes
        Dim stopTime As DateTime

        Try
            uRes = 0
            If BounceInstanceOK() = True Then
                epopRes = bouAPI.productInterface.DeleteProduct(strMoDiID)
                stopTime = Now
                ' Success or DeletePending only decides whether the "deleted" line is logged, not
                ' the return value.
                If epopRes = ProductInterface.ProductRes.Success Or epopRes = ProductInterface.ProductRes.DeletePending Then
                    blnDeleteProduct = True
                    frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & strMoDiID & " deleted ")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : Product " & strMoDiID & " deleted ")
                    Console.WriteLine("Product deleted #D" & Now.ToLongTimeString & " - " & strMoDiID)
                End If
                epopRes = Nothing
            Else
                frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce instance for #D" & mTaskID.ToString & " - " & strMoDiID)
                blnDeleteProduct = False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            blnDeleteProduct = False
        End Try

        Return blnDeleteProduct

    End Function

    ''' <summary>
    ''' Deletes the Bounce device with the given ID. Like DeleteProduct it starts True, so any
    ''' Bounce result returns True; Success or EpopDeletelPending only adds the log line, and False
    ''' comes from no instance or an exception. Its log lines put the device ID where the others put
    ''' the task number.
    ''' </summary>
    Overloads Function DeleteMoDi(ByVal strMoDiID As String) As Boolean

        Dim blnDeleteMoDi As Boolean = True
        Dim uRes As UInteger = 0
        Dim epopRes As ProductInterface.ProductRes
        Dim stopTime As DateTime

        Try
            uRes = 0
            If BounceInstanceOK() = True Then
                epopRes = bouAPI.productInterface.DeleteEpop(strMoDiID)
                stopTime = Now
                If epopRes = ProductInterface.ProductRes.Success Or epopRes = ProductInterface.ProductRes.EpopDeletelPending Then
                    blnDeleteMoDi = True
                    frmMain.UpdateLog("Task #D" & strMoDiID.ToString & " [" & mConnectorName & "] : MoDi " & strMoDiID & " deleted ")
                    vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & strMoDiID.ToString & " [" & mConnectorName & "] : MoDi " & strMoDiID & " deleted ")
                    Console.WriteLine("MoDi deleted " & Now.ToLongTimeString & " - " & strMoDiID)
                End If
                epopRes = Nothing
            Else
                frmMain.UpdateLog("Task #D" & strMoDiID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & strMoDiID.ToString & " [" & mConnectorName & "] : No Bounce Instance")
                Console.WriteLine("No Bounce instance for #D" & strMoDiID.ToString & " - " & strMoDiID)
                blnDeleteMoDi = False
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", "Task #C" & mTaskID.ToString & " [" & mConnectorName & "] : " & ex.ToString)
            blnDeleteMoDi = False
        End Try

        Return blnDeleteMoDi

    End Function

    ''' <summary>
    ''' Polls the device's configuration state every 8 seconds. FullyConfigured gives True, a failed
    ''' or Unknown state gives False, and any other state keeps it waiting with no time limit. There
    ''' is no Try and no BounceInstanceOK check, so an exception here reaches the caller; from
    ''' Configure it lands in that method's Catch.
    ''' </summary>
    Function Wait4Modi2Configure() As Boolean

        Dim bSuccess As Boolean = False
        Dim sleepTime As Integer = 8
        Dim current_state As ProductInterface.EpopConfigurationState

        Do Until bSuccess = True
            ' Reset before each call so that, if GetEpopStatus leaves the value unchanged, it
            ' reads as Unknown and ends the wait as a failure.
            current_state = ProductInterface.EpopConfigurationState.Unknown
            bouAPI.productInterface.GetEpopStatus(mMoDiID, current_state)
            If current_state = ProductInterface.EpopConfigurationState.FullyConfigured Then
                Console.WriteLine("MoDi {0} configuration complete (res = {1})", mMoDiID, current_state)
                bSuccess = True
                Exit Do
            ElseIf current_state = ProductInterface.EpopConfigurationState.FailedNetworkConfiguration Or current_state = ProductInterface.EpopConfigurationState.FailedSystemConfiguration Or current_state = ProductInterface.EpopConfigurationState.Unknown Then
                Console.WriteLine("MoDi {0} Failed configuration", mMoDiID)
                bSuccess = False
                Exit Do
            Else
                Console.WriteLine("Waiting for MoDi {0} to complete the configuration phase (rerty in {1} seconds)", mMoDiID, sleepTime)
            End If
            System.Threading.Thread.Sleep(sleepTime * 1000)
        Loop

        Return bSuccess

    End Function

    ''' <summary>
    ''' Writes Status into MoDiConfiguration of the row whose ID is mTaskID; Configure passes Config
    ''' values widened to Integer. ExecuteReader runs the UPDATE and the empty reader is disposed at
    ''' once. Errors are logged and swallowed, so a failed write doesn't stop the sequence that
    ''' called it.
    ''' </summary>
    Sub DeviceConfigurationStatus(ByVal Status As Integer)

        Try
            Using vmConn As New SqlConnection(mDBConnectString)
                vmConn.Open()

                Dim sql As String
                sql = "update NVTerminal set "
                sql = sql & "MoDiConfiguration = " & Status.ToString & " "
                sql = sql & "where ID = " & mTaskID.ToString & " "

                Using vmCmd As New SqlCommand(sql, vmConn)
                    Using vmReader As SqlDataReader = vmCmd.ExecuteReader
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            frmMain.UpdateLog("[" & mConnectorName & "] : " & ex.ToString)
            vmLog.WriteToDBLog("viewMAX Connector", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sets MoDiBatteryLow on every NVTerminal row whose IP_Add equals mMoDiID, which is bound as a
    ''' parameter with Nothing replaced by an empty string. Exceptions go only to the console, not
    ''' to the form or database logs.
    ''' </summary>
    Protected Sub SetBatteryLowWarning()

        Try
            Using vmConn As New SqlConnection(mDBConnectString)
                vmConn.Open()

                Dim sql As String

                sql = "update NVTerminal set "
                sql = sql & "MoDiBatteryLow = 1 "
                sql = sql & "where IP_Add = @IPAdd "

                Using vmCmd As New SqlCommand(sql, vmConn)
                    vmCmd.Parameters.AddWithValue("@IPAdd", If(mMoDiID, ""))
                    Using vmReader As SqlDataReader = vmCmd.ExecuteReader
                    End Using
                End Using

                frmMain.UpdateLog("Task #D" & mMoDiID.ToString & " [" & mConnectorName & "] : Battery WARNING")
                vmLog.WriteToDBLog("viewMAX Connector", "Task #D" & mMoDiID.ToString & " [" & mConnectorName & "] : Battery WARNING")

            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

End Class
End Namespace
