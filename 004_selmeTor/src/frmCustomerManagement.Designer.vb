Partial Class frmCustomerManagement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DisplayDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimeFrom As System.Windows.Forms.ColumnHeader
    Friend WithEvents Detail As System.Windows.Forms.ColumnHeader
    Friend WithEvents Stat As System.Windows.Forms.ColumnHeader
    Friend WithEvents Counter As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panList As System.Windows.Forms.Panel
    Friend WithEvents PanData As System.Windows.Forms.Panel
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents LabName As System.Windows.Forms.Label
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lsvCustomers As System.Windows.Forms.ListView
    Friend WithEvents CustomerName As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpImageLG As System.Windows.Forms.GroupBox
    Friend WithEvents picImageLG As System.Windows.Forms.PictureBox
    Friend WithEvents panButtonLG As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveImageLG As System.Windows.Forms.Button
    Friend WithEvents btnSelectImageLG As System.Windows.Forms.Button
    Friend WithEvents grpImageSM As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSelectImageSM As System.Windows.Forms.Button
    Friend WithEvents btnRemoveImageSM As System.Windows.Forms.Button
    Friend WithEvents picImageSM As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents labLabel As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents panImages As System.Windows.Forms.Panel
    Friend WithEvents panAddress As System.Windows.Forms.Panel
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents labAddress As System.Windows.Forms.Label
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents labCity As System.Windows.Forms.Label
    Friend WithEvents txtZIP As System.Windows.Forms.TextBox
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents labState As System.Windows.Forms.Label
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents labCountry As System.Windows.Forms.Label
    Friend WithEvents panContact As System.Windows.Forms.Panel
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents labContact As System.Windows.Forms.Label
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents labPhone As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents labEmail As System.Windows.Forms.Label
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents labFax As System.Windows.Forms.Label
    Friend WithEvents txtPublicDisplay As System.Windows.Forms.TextBox
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents labURL As System.Windows.Forms.Label
    Friend WithEvents txtDepartment As System.Windows.Forms.TextBox
    Friend WithEvents labDepartment As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomerManagement))
        Me.DisplayDate = New System.Windows.Forms.ColumnHeader
        Me.TimeFrom = New System.Windows.Forms.ColumnHeader
        Me.Detail = New System.Windows.Forms.ColumnHeader
        Me.Stat = New System.Windows.Forms.ColumnHeader
        Me.Counter = New System.Windows.Forms.ColumnHeader
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.panList = New System.Windows.Forms.Panel
        Me.lsvCustomers = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.CustomerName = New System.Windows.Forms.ColumnHeader
        Me.PanData = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.LabName = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.labLabel = New System.Windows.Forms.Label
        Me.txtPublicDisplay = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.panAddress = New System.Windows.Forms.Panel
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.labURL = New System.Windows.Forms.Label
        Me.txtCountry = New System.Windows.Forms.TextBox
        Me.labCountry = New System.Windows.Forms.Label
        Me.txtState = New System.Windows.Forms.TextBox
        Me.labState = New System.Windows.Forms.Label
        Me.txtZIP = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.labCity = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.labAddress = New System.Windows.Forms.Label
        Me.panContact = New System.Windows.Forms.Panel
        Me.txtDepartment = New System.Windows.Forms.TextBox
        Me.labDepartment = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.labEmail = New System.Windows.Forms.Label
        Me.txtFax = New System.Windows.Forms.TextBox
        Me.labFax = New System.Windows.Forms.Label
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.labPhone = New System.Windows.Forms.Label
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.labContact = New System.Windows.Forms.Label
        Me.panImages = New System.Windows.Forms.Panel
        Me.grpImageLG = New System.Windows.Forms.GroupBox
        Me.picImageLG = New System.Windows.Forms.PictureBox
        Me.panButtonLG = New System.Windows.Forms.Panel
        Me.btnSelectImageLG = New System.Windows.Forms.Button
        Me.btnRemoveImageLG = New System.Windows.Forms.Button
        Me.grpImageSM = New System.Windows.Forms.GroupBox
        Me.picImageSM = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnSelectImageSM = New System.Windows.Forms.Button
        Me.btnRemoveImageSM = New System.Windows.Forms.Button
        Me.labHeader = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panButtons.SuspendLayout()
        Me.panList.SuspendLayout()
        Me.PanData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panAddress.SuspendLayout()
        Me.panContact.SuspendLayout()
        Me.panImages.SuspendLayout()
        Me.grpImageLG.SuspendLayout()
        CType(Me.picImageLG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panButtonLG.SuspendLayout()
        Me.grpImageSM.SuspendLayout()
        CType(Me.picImageSM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DisplayDate
        '
        Me.DisplayDate.Text = "Date"
        Me.DisplayDate.Width = 71
        '
        'TimeFrom
        '
        Me.TimeFrom.Text = "Time From"
        Me.TimeFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TimeFrom.Width = 61
        '
        'Detail
        '
        Me.Detail.Text = "Detail"
        Me.Detail.Width = 179
        '
        'Stat
        '
        Me.Stat.Text = "Status"
        Me.Stat.Width = 50
        '
        'Counter
        '
        Me.Counter.Text = "Retry"
        Me.Counter.Width = 38
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnNew)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 519)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(622, 32)
        Me.panButtons.TabIndex = 90
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = "Delete Button"
        Me.btnDelete.AccessibleName = "Delete Button"
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(80, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 28)
        Me.btnDelete.TabIndex = 32
        Me.btnDelete.Text = "&Delete"
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "New Button"
        Me.btnNew.AccessibleName = "New Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNew.Enabled = False
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(80, 28)
        Me.btnNew.TabIndex = 30
        Me.btnNew.Text = "&New"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(458, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(538, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 33
        Me.btnSave.Text = "&Save"
        '
        'panList
        '
        Me.panList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panList.Controls.Add(Me.lsvCustomers)
        Me.panList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panList.Location = New System.Drawing.Point(0, 23)
        Me.panList.Name = "panList"
        Me.panList.Size = New System.Drawing.Size(258, 496)
        Me.panList.TabIndex = 110
        '
        'lsvCustomers
        '
        Me.lsvCustomers.AllowColumnReorder = True
        Me.lsvCustomers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.CustomerName})
        Me.lsvCustomers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvCustomers.FullRowSelect = True
        Me.lsvCustomers.Location = New System.Drawing.Point(0, 0)
        Me.lsvCustomers.MultiSelect = False
        Me.lsvCustomers.Name = "lsvCustomers"
        Me.lsvCustomers.Size = New System.Drawing.Size(254, 492)
        Me.lsvCustomers.TabIndex = 65
        Me.lsvCustomers.UseCompatibleStateImageBehavior = False
        Me.lsvCustomers.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'CustomerName
        '
        Me.CustomerName.Text = "Name"
        Me.CustomerName.Width = 250
        '
        'PanData
        '
        Me.PanData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanData.Controls.Add(Me.Panel2)
        Me.PanData.Controls.Add(Me.panAddress)
        Me.PanData.Controls.Add(Me.panContact)
        Me.PanData.Controls.Add(Me.panImages)
        Me.PanData.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanData.Enabled = False
        Me.PanData.Location = New System.Drawing.Point(258, 0)
        Me.PanData.Name = "PanData"
        Me.PanData.Size = New System.Drawing.Size(364, 519)
        Me.PanData.TabIndex = 64
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LabName)
        Me.Panel2.Controls.Add(Me.txtID)
        Me.Panel2.Controls.Add(Me.labLabel)
        Me.Panel2.Controls.Add(Me.txtPublicDisplay)
        Me.Panel2.Controls.Add(Me.txtName)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(360, 76)
        Me.Panel2.TabIndex = 0
        '
        'LabName
        '
        Me.LabName.Location = New System.Drawing.Point(8, 30)
        Me.LabName.Name = "LabName"
        Me.LabName.Size = New System.Drawing.Size(96, 16)
        Me.LabName.TabIndex = 61
        Me.LabName.Text = "Name (Room)"
        Me.LabName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtID.Location = New System.Drawing.Point(294, 2)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(60, 21)
        Me.txtID.TabIndex = 3
        Me.txtID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtID.Visible = False
        '
        'labLabel
        '
        Me.labLabel.Location = New System.Drawing.Point(8, 54)
        Me.labLabel.Name = "labLabel"
        Me.labLabel.Size = New System.Drawing.Size(96, 16)
        Me.labLabel.TabIndex = 72
        Me.labLabel.Text = "Public Display"
        Me.labLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPublicDisplay
        '
        Me.txtPublicDisplay.Location = New System.Drawing.Point(106, 50)
        Me.txtPublicDisplay.MaxLength = 50
        Me.txtPublicDisplay.Name = "txtPublicDisplay"
        Me.txtPublicDisplay.Size = New System.Drawing.Size(250, 21)
        Me.txtPublicDisplay.TabIndex = 2
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(106, 26)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(250, 21)
        Me.txtName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(262, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label1.Size = New System.Drawing.Size(24, 14)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "ID"
        Me.Label1.Visible = False
        '
        'panAddress
        '
        Me.panAddress.Controls.Add(Me.txtURL)
        Me.panAddress.Controls.Add(Me.labURL)
        Me.panAddress.Controls.Add(Me.txtCountry)
        Me.panAddress.Controls.Add(Me.labCountry)
        Me.panAddress.Controls.Add(Me.txtState)
        Me.panAddress.Controls.Add(Me.labState)
        Me.panAddress.Controls.Add(Me.txtZIP)
        Me.panAddress.Controls.Add(Me.txtCity)
        Me.panAddress.Controls.Add(Me.labCity)
        Me.panAddress.Controls.Add(Me.txtAddress)
        Me.panAddress.Controls.Add(Me.labAddress)
        Me.panAddress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAddress.Location = New System.Drawing.Point(0, 76)
        Me.panAddress.Name = "panAddress"
        Me.panAddress.Size = New System.Drawing.Size(360, 128)
        Me.panAddress.TabIndex = 10
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(106, 102)
        Me.txtURL.MaxLength = 50
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(250, 21)
        Me.txtURL.TabIndex = 6
        '
        'labURL
        '
        Me.labURL.Location = New System.Drawing.Point(8, 106)
        Me.labURL.Name = "labURL"
        Me.labURL.Size = New System.Drawing.Size(96, 16)
        Me.labURL.TabIndex = 72
        Me.labURL.Text = "Website"
        Me.labURL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(106, 78)
        Me.txtCountry.MaxLength = 50
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(250, 21)
        Me.txtCountry.TabIndex = 5
        '
        'labCountry
        '
        Me.labCountry.Location = New System.Drawing.Point(8, 82)
        Me.labCountry.Name = "labCountry"
        Me.labCountry.Size = New System.Drawing.Size(96, 16)
        Me.labCountry.TabIndex = 70
        Me.labCountry.Text = "Country"
        Me.labCountry.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(106, 54)
        Me.txtState.MaxLength = 50
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(250, 21)
        Me.txtState.TabIndex = 4
        '
        'labState
        '
        Me.labState.Location = New System.Drawing.Point(8, 58)
        Me.labState.Name = "labState"
        Me.labState.Size = New System.Drawing.Size(96, 16)
        Me.labState.TabIndex = 68
        Me.labState.Text = "State"
        Me.labState.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZIP
        '
        Me.txtZIP.Location = New System.Drawing.Point(296, 30)
        Me.txtZIP.MaxLength = 50
        Me.txtZIP.Name = "txtZIP"
        Me.txtZIP.Size = New System.Drawing.Size(60, 21)
        Me.txtZIP.TabIndex = 3
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(106, 30)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(182, 21)
        Me.txtCity.TabIndex = 2
        '
        'labCity
        '
        Me.labCity.Location = New System.Drawing.Point(8, 34)
        Me.labCity.Name = "labCity"
        Me.labCity.Size = New System.Drawing.Size(96, 16)
        Me.labCity.TabIndex = 65
        Me.labCity.Text = "City/ZIP"
        Me.labCity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(106, 6)
        Me.txtAddress.MaxLength = 50
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(250, 21)
        Me.txtAddress.TabIndex = 1
        '
        'labAddress
        '
        Me.labAddress.Location = New System.Drawing.Point(8, 10)
        Me.labAddress.Name = "labAddress"
        Me.labAddress.Size = New System.Drawing.Size(96, 16)
        Me.labAddress.TabIndex = 63
        Me.labAddress.Text = "Address"
        Me.labAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panContact
        '
        Me.panContact.Controls.Add(Me.txtDepartment)
        Me.panContact.Controls.Add(Me.labDepartment)
        Me.panContact.Controls.Add(Me.txtEmail)
        Me.panContact.Controls.Add(Me.labEmail)
        Me.panContact.Controls.Add(Me.txtFax)
        Me.panContact.Controls.Add(Me.labFax)
        Me.panContact.Controls.Add(Me.txtPhone)
        Me.panContact.Controls.Add(Me.labPhone)
        Me.panContact.Controls.Add(Me.txtContact)
        Me.panContact.Controls.Add(Me.labContact)
        Me.panContact.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panContact.Location = New System.Drawing.Point(0, 204)
        Me.panContact.Name = "panContact"
        Me.panContact.Size = New System.Drawing.Size(360, 131)
        Me.panContact.TabIndex = 20
        '
        'txtDepartment
        '
        Me.txtDepartment.Location = New System.Drawing.Point(106, 30)
        Me.txtDepartment.MaxLength = 50
        Me.txtDepartment.Name = "txtDepartment"
        Me.txtDepartment.Size = New System.Drawing.Size(250, 21)
        Me.txtDepartment.TabIndex = 2
        '
        'labDepartment
        '
        Me.labDepartment.Location = New System.Drawing.Point(8, 34)
        Me.labDepartment.Name = "labDepartment"
        Me.labDepartment.Size = New System.Drawing.Size(96, 16)
        Me.labDepartment.TabIndex = 73
        Me.labDepartment.Text = "Department"
        Me.labDepartment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(106, 102)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(250, 21)
        Me.txtEmail.TabIndex = 5
        '
        'labEmail
        '
        Me.labEmail.Location = New System.Drawing.Point(8, 106)
        Me.labEmail.Name = "labEmail"
        Me.labEmail.Size = New System.Drawing.Size(96, 16)
        Me.labEmail.TabIndex = 71
        Me.labEmail.Text = "Email"
        Me.labEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFax
        '
        Me.txtFax.Location = New System.Drawing.Point(106, 78)
        Me.txtFax.MaxLength = 50
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(250, 21)
        Me.txtFax.TabIndex = 4
        '
        'labFax
        '
        Me.labFax.Location = New System.Drawing.Point(8, 82)
        Me.labFax.Name = "labFax"
        Me.labFax.Size = New System.Drawing.Size(96, 16)
        Me.labFax.TabIndex = 69
        Me.labFax.Text = "Fax"
        Me.labFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPhone
        '
        Me.txtPhone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhone.Location = New System.Drawing.Point(106, 54)
        Me.txtPhone.MaxLength = 50
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(250, 21)
        Me.txtPhone.TabIndex = 3
        '
        'labPhone
        '
        Me.labPhone.Location = New System.Drawing.Point(8, 58)
        Me.labPhone.Name = "labPhone"
        Me.labPhone.Size = New System.Drawing.Size(96, 16)
        Me.labPhone.TabIndex = 67
        Me.labPhone.Text = "Phone"
        Me.labPhone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtContact
        '
        Me.txtContact.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContact.Location = New System.Drawing.Point(106, 6)
        Me.txtContact.MaxLength = 50
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(250, 21)
        Me.txtContact.TabIndex = 1
        '
        'labContact
        '
        Me.labContact.Location = New System.Drawing.Point(8, 10)
        Me.labContact.Name = "labContact"
        Me.labContact.Size = New System.Drawing.Size(96, 16)
        Me.labContact.TabIndex = 65
        Me.labContact.Text = "Contact"
        Me.labContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panImages
        '
        Me.panImages.Controls.Add(Me.grpImageLG)
        Me.panImages.Controls.Add(Me.grpImageSM)
        Me.panImages.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panImages.Location = New System.Drawing.Point(0, 335)
        Me.panImages.Name = "panImages"
        Me.panImages.Size = New System.Drawing.Size(360, 180)
        Me.panImages.TabIndex = 30
        '
        'grpImageLG
        '
        Me.grpImageLG.Controls.Add(Me.picImageLG)
        Me.grpImageLG.Controls.Add(Me.panButtonLG)
        Me.grpImageLG.Location = New System.Drawing.Point(6, 6)
        Me.grpImageLG.Name = "grpImageLG"
        Me.grpImageLG.Size = New System.Drawing.Size(166, 170)
        Me.grpImageLG.TabIndex = 4
        Me.grpImageLG.TabStop = False
        Me.grpImageLG.Text = "Logo for Roomboard"
        '
        'picImageLG
        '
        Me.picImageLG.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picImageLG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picImageLG.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picImageLG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImageLG.Location = New System.Drawing.Point(3, 17)
        Me.picImageLG.Name = "picImageLG"
        Me.picImageLG.Size = New System.Drawing.Size(160, 120)
        Me.picImageLG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picImageLG.TabIndex = 61
        Me.picImageLG.TabStop = False
        '
        'panButtonLG
        '
        Me.panButtonLG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtonLG.Controls.Add(Me.btnSelectImageLG)
        Me.panButtonLG.Controls.Add(Me.btnRemoveImageLG)
        Me.panButtonLG.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtonLG.Location = New System.Drawing.Point(3, 137)
        Me.panButtonLG.Name = "panButtonLG"
        Me.panButtonLG.Size = New System.Drawing.Size(160, 30)
        Me.panButtonLG.TabIndex = 62
        '
        'btnSelectImageLG
        '
        Me.btnSelectImageLG.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSelectImageLG.Location = New System.Drawing.Point(0, 0)
        Me.btnSelectImageLG.Name = "btnSelectImageLG"
        Me.btnSelectImageLG.Size = New System.Drawing.Size(76, 26)
        Me.btnSelectImageLG.TabIndex = 6
        Me.btnSelectImageLG.Text = "Select"
        '
        'btnRemoveImageLG
        '
        Me.btnRemoveImageLG.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRemoveImageLG.Location = New System.Drawing.Point(80, 0)
        Me.btnRemoveImageLG.Name = "btnRemoveImageLG"
        Me.btnRemoveImageLG.Size = New System.Drawing.Size(76, 26)
        Me.btnRemoveImageLG.TabIndex = 7
        Me.btnRemoveImageLG.Text = "Remove"
        '
        'grpImageSM
        '
        Me.grpImageSM.Controls.Add(Me.picImageSM)
        Me.grpImageSM.Controls.Add(Me.Panel1)
        Me.grpImageSM.Location = New System.Drawing.Point(188, 6)
        Me.grpImageSM.Name = "grpImageSM"
        Me.grpImageSM.Size = New System.Drawing.Size(166, 170)
        Me.grpImageSM.TabIndex = 5
        Me.grpImageSM.TabStop = False
        Me.grpImageSM.Text = "Logo for Public Display"
        '
        'picImageSM
        '
        Me.picImageSM.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picImageSM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picImageSM.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picImageSM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImageSM.Location = New System.Drawing.Point(3, 17)
        Me.picImageSM.Name = "picImageSM"
        Me.picImageSM.Size = New System.Drawing.Size(160, 120)
        Me.picImageSM.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picImageSM.TabIndex = 61
        Me.picImageSM.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.btnSelectImageSM)
        Me.Panel1.Controls.Add(Me.btnRemoveImageSM)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 137)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 30)
        Me.Panel1.TabIndex = 62
        '
        'btnSelectImageSM
        '
        Me.btnSelectImageSM.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSelectImageSM.Location = New System.Drawing.Point(0, 0)
        Me.btnSelectImageSM.Name = "btnSelectImageSM"
        Me.btnSelectImageSM.Size = New System.Drawing.Size(76, 26)
        Me.btnSelectImageSM.TabIndex = 8
        Me.btnSelectImageSM.Text = "Select"
        '
        'btnRemoveImageSM
        '
        Me.btnRemoveImageSM.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRemoveImageSM.Location = New System.Drawing.Point(80, 0)
        Me.btnRemoveImageSM.Name = "btnRemoveImageSM"
        Me.btnRemoveImageSM.Size = New System.Drawing.Size(76, 26)
        Me.btnRemoveImageSM.TabIndex = 9
        Me.btnRemoveImageSM.Text = "Remove"
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(258, 23)
        Me.labHeader.TabIndex = 111
        Me.labHeader.Text = "Click Customer to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmCustomerManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(622, 551)
        Me.Controls.Add(Me.panList)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.PanData)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomerManagement"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Customer Management"
        Me.panButtons.ResumeLayout(False)
        Me.panList.ResumeLayout(False)
        Me.PanData.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.panAddress.ResumeLayout(False)
        Me.panAddress.PerformLayout()
        Me.panContact.ResumeLayout(False)
        Me.panContact.PerformLayout()
        Me.panImages.ResumeLayout(False)
        Me.grpImageLG.ResumeLayout(False)
        CType(Me.picImageLG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panButtonLG.ResumeLayout(False)
        Me.grpImageSM.ResumeLayout(False)
        CType(Me.picImageSM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
