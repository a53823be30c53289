<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClusterSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClusterSetup))
        Me.panButtons = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.panRight = New System.Windows.Forms.Panel()
        Me.panDescription = New System.Windows.Forms.Panel()
        Me.txtClusterDescription = New System.Windows.Forms.TextBox()
        Me.labDescription = New System.Windows.Forms.Label()
        Me.panDisplayRooms = New System.Windows.Forms.Panel()
        Me.chkSelectAllRooms = New System.Windows.Forms.CheckBox()
        Me.flxRooms = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.labRooms = New System.Windows.Forms.Label()
        Me.panDisplayPosition = New System.Windows.Forms.Panel()
        Me.flxCluster = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.labDisplayAllocation = New System.Windows.Forms.Label()
        Me.panDisplay = New System.Windows.Forms.Panel()
        Me.lsvTerminals = New System.Windows.Forms.ListView()
        Me.colID = New System.Windows.Forms.ColumnHeader()
        Me.colPID = New System.Windows.Forms.ColumnHeader()
        Me.colDisplay = New System.Windows.Forms.ColumnHeader()
        Me.btnRemoveDisplay = New System.Windows.Forms.Button()
        Me.btnAddDisplay = New System.Windows.Forms.Button()
        Me.cboTerminals = New System.Windows.Forms.ComboBox()
        Me.labRotate = New System.Windows.Forms.Label()
        Me.panID = New System.Windows.Forms.Panel()
        Me.cboSelectTemplate = New System.Windows.Forms.ComboBox()
        Me.labSelectRoom = New System.Windows.Forms.Label()
        Me.labName = New System.Windows.Forms.Label()
        Me.txtClusterName = New System.Windows.Forms.TextBox()
        Me.txtClusterID = New System.Windows.Forms.TextBox()
        Me.labHeader = New System.Windows.Forms.Label()
        Me.panDisplayList = New System.Windows.Forms.Panel()
        Me.lsvClusters = New System.Windows.Forms.ListView()
        Me.ID = New System.Windows.Forms.ColumnHeader()
        Me.Cluster = New System.Windows.Forms.ColumnHeader()
        Me.flxRoomstest = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.panButtons.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panDescription.SuspendLayout()
        Me.panDisplayRooms.SuspendLayout()
        CType(Me.flxRooms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDisplayPosition.SuspendLayout()
        CType(Me.flxCluster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panDisplay.SuspendLayout()
        Me.panID.SuspendLayout()
        Me.panDisplayList.SuspendLayout()
        CType(Me.flxRoomstest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnRefresh)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnSave)
        Me.panButtons.Controls.Add(Me.btnNew)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 395)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(512, 32)
        Me.panButtons.TabIndex = 37
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Refresh Button"
        Me.btnRefresh.AccessibleName = "Refresh Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(160, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 28)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "&Refresh"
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
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(348, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Clos&e"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(428, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "&Save"
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = "New Button"
        Me.btnNew.AccessibleName = "New Button"
        Me.btnNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.Location = New System.Drawing.Point(0, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(80, 28)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "&New"
        '
        'panRight
        '
        Me.panRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRight.Controls.Add(Me.panDescription)
        Me.panRight.Controls.Add(Me.panDisplayRooms)
        Me.panRight.Controls.Add(Me.panDisplayPosition)
        Me.panRight.Controls.Add(Me.panDisplay)
        Me.panRight.Controls.Add(Me.panID)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRight.Location = New System.Drawing.Point(194, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(318, 395)
        Me.panRight.TabIndex = 1
        '
        'panDescription
        '
        Me.panDescription.Controls.Add(Me.txtClusterDescription)
        Me.panDescription.Controls.Add(Me.labDescription)
        Me.panDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panDescription.Location = New System.Drawing.Point(0, 367)
        Me.panDescription.Name = "panDescription"
        Me.panDescription.Size = New System.Drawing.Size(314, 24)
        Me.panDescription.TabIndex = 5
        '
        'txtClusterDescription
        '
        Me.txtClusterDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClusterDescription.Location = New System.Drawing.Point(90, 0)
        Me.txtClusterDescription.Multiline = True
        Me.txtClusterDescription.Name = "txtClusterDescription"
        Me.txtClusterDescription.Size = New System.Drawing.Size(220, 21)
        Me.txtClusterDescription.TabIndex = 1
        '
        'labDescription
        '
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.Location = New System.Drawing.Point(8, 2)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.Size = New System.Drawing.Size(78, 21)
        Me.labDescription.TabIndex = 14
        Me.labDescription.Text = "Description"
        Me.labDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayRooms
        '
        Me.panDisplayRooms.Controls.Add(Me.chkSelectAllRooms)
        Me.panDisplayRooms.Controls.Add(Me.flxRooms)
        Me.panDisplayRooms.Controls.Add(Me.labRooms)
        Me.panDisplayRooms.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayRooms.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.panDisplayRooms.Location = New System.Drawing.Point(0, 236)
        Me.panDisplayRooms.Name = "panDisplayRooms"
        Me.panDisplayRooms.Size = New System.Drawing.Size(314, 134)
        Me.panDisplayRooms.TabIndex = 8
        '
        'chkSelectAllRooms
        '
        Me.chkSelectAllRooms.Location = New System.Drawing.Point(94, 113)
        Me.chkSelectAllRooms.Name = "chkSelectAllRooms"
        Me.chkSelectAllRooms.Size = New System.Drawing.Size(214, 16)
        Me.chkSelectAllRooms.TabIndex = 2
        Me.chkSelectAllRooms.Text = "Select All"
        '
        'flxRooms
        '
        Me.flxRooms.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.flxRooms.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flxRooms.Location = New System.Drawing.Point(90, 2)
        Me.flxRooms.Name = "flxRooms"
        Me.flxRooms.Rows.DefaultSize = 18
        Me.flxRooms.Size = New System.Drawing.Size(220, 110)
        Me.flxRooms.StyleInfo = resources.GetString("flxRooms.StyleInfo")
        Me.flxRooms.TabIndex = 1
        '
        'labRooms
        '
        Me.labRooms.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRooms.Location = New System.Drawing.Point(8, 6)
        Me.labRooms.Name = "labRooms"
        Me.labRooms.Size = New System.Drawing.Size(78, 32)
        Me.labRooms.TabIndex = 17
        Me.labRooms.Text = "Room allocation"
        '
        'panDisplayPosition
        '
        Me.panDisplayPosition.Controls.Add(Me.flxCluster)
        Me.panDisplayPosition.Controls.Add(Me.labDisplayAllocation)
        Me.panDisplayPosition.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplayPosition.Location = New System.Drawing.Point(0, 156)
        Me.panDisplayPosition.Name = "panDisplayPosition"
        Me.panDisplayPosition.Size = New System.Drawing.Size(314, 80)
        Me.panDisplayPosition.TabIndex = 6
        '
        'flxCluster
        '
        Me.flxCluster.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.flxCluster.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flxCluster.Location = New System.Drawing.Point(90, 2)
        Me.flxCluster.Name = "flxCluster"
        Me.flxCluster.Rows.DefaultSize = 18
        Me.flxCluster.Size = New System.Drawing.Size(220, 74)
        Me.flxCluster.StyleInfo = resources.GetString("flxCluster.StyleInfo")
        Me.flxCluster.TabIndex = 1
        '
        'labDisplayAllocation
        '
        Me.labDisplayAllocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDisplayAllocation.Location = New System.Drawing.Point(8, 6)
        Me.labDisplayAllocation.Name = "labDisplayAllocation"
        Me.labDisplayAllocation.Size = New System.Drawing.Size(78, 32)
        Me.labDisplayAllocation.TabIndex = 19
        Me.labDisplayAllocation.Text = "Display allocation"
        '
        'panDisplay
        '
        Me.panDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.panDisplay.Controls.Add(Me.lsvTerminals)
        Me.panDisplay.Controls.Add(Me.btnRemoveDisplay)
        Me.panDisplay.Controls.Add(Me.btnAddDisplay)
        Me.panDisplay.Controls.Add(Me.cboTerminals)
        Me.panDisplay.Controls.Add(Me.labRotate)
        Me.panDisplay.Dock = System.Windows.Forms.DockStyle.Top
        Me.panDisplay.Location = New System.Drawing.Point(0, 52)
        Me.panDisplay.Name = "panDisplay"
        Me.panDisplay.Size = New System.Drawing.Size(314, 104)
        Me.panDisplay.TabIndex = 2
        '
        'lsvTerminals
        '
        Me.lsvTerminals.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvTerminals.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colPID, Me.colDisplay})
        Me.lsvTerminals.FullRowSelect = True
        Me.lsvTerminals.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvTerminals.Location = New System.Drawing.Point(90, 28)
        Me.lsvTerminals.MultiSelect = False
        Me.lsvTerminals.Name = "lsvTerminals"
        Me.lsvTerminals.Size = New System.Drawing.Size(162, 72)
        Me.lsvTerminals.TabIndex = 3
        Me.lsvTerminals.UseCompatibleStateImageBehavior = False
        Me.lsvTerminals.View = System.Windows.Forms.View.Details
        '
        'colID
        '
        Me.colID.Text = "ID"
        Me.colID.Width = 0
        '
        'colPID
        '
        Me.colPID.Text = "PID"
        Me.colPID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colPID.Width = 30
        '
        'colDisplay
        '
        Me.colDisplay.Text = "Display"
        Me.colDisplay.Width = 128
        '
        'btnRemoveDisplay
        '
        Me.btnRemoveDisplay.Enabled = False
        Me.btnRemoveDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveDisplay.Location = New System.Drawing.Point(256, 78)
        Me.btnRemoveDisplay.Name = "btnRemoveDisplay"
        Me.btnRemoveDisplay.Size = New System.Drawing.Size(54, 20)
        Me.btnRemoveDisplay.TabIndex = 4
        Me.btnRemoveDisplay.Text = "Remove"
        '
        'btnAddDisplay
        '
        Me.btnAddDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddDisplay.Location = New System.Drawing.Point(256, 4)
        Me.btnAddDisplay.Name = "btnAddDisplay"
        Me.btnAddDisplay.Size = New System.Drawing.Size(54, 20)
        Me.btnAddDisplay.TabIndex = 2
        Me.btnAddDisplay.Text = "Add"
        '
        'cboTerminals
        '
        Me.cboTerminals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerminals.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboTerminals.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.cboTerminals.Location = New System.Drawing.Point(90, 4)
        Me.cboTerminals.Name = "cboTerminals"
        Me.cboTerminals.Size = New System.Drawing.Size(162, 21)
        Me.cboTerminals.TabIndex = 1
        '
        'labRotate
        '
        Me.labRotate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRotate.Location = New System.Drawing.Point(8, 6)
        Me.labRotate.Name = "labRotate"
        Me.labRotate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labRotate.Size = New System.Drawing.Size(78, 21)
        Me.labRotate.TabIndex = 22
        Me.labRotate.Text = "Displays"
        Me.labRotate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panID
        '
        Me.panID.Controls.Add(Me.cboSelectTemplate)
        Me.panID.Controls.Add(Me.labSelectRoom)
        Me.panID.Controls.Add(Me.labName)
        Me.panID.Controls.Add(Me.txtClusterName)
        Me.panID.Controls.Add(Me.txtClusterID)
        Me.panID.Dock = System.Windows.Forms.DockStyle.Top
        Me.panID.Location = New System.Drawing.Point(0, 0)
        Me.panID.Name = "panID"
        Me.panID.Size = New System.Drawing.Size(314, 52)
        Me.panID.TabIndex = 1
        '
        'cboSelectTemplate
        '
        Me.cboSelectTemplate.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cboSelectTemplate.Location = New System.Drawing.Point(90, 28)
        Me.cboSelectTemplate.Name = "cboSelectTemplate"
        Me.cboSelectTemplate.Size = New System.Drawing.Size(220, 21)
        Me.cboSelectTemplate.TabIndex = 55
        '
        'labSelectRoom
        '
        Me.labSelectRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectRoom.Location = New System.Drawing.Point(8, 32)
        Me.labSelectRoom.Name = "labSelectRoom"
        Me.labSelectRoom.Size = New System.Drawing.Size(78, 20)
        Me.labSelectRoom.TabIndex = 56
        Me.labSelectRoom.Text = "Template"
        '
        'labName
        '
        Me.labName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labName.Location = New System.Drawing.Point(8, 6)
        Me.labName.Name = "labName"
        Me.labName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labName.Size = New System.Drawing.Size(78, 21)
        Me.labName.TabIndex = 19
        Me.labName.Text = "Cluster name"
        Me.labName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtClusterName
        '
        Me.txtClusterName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClusterName.Location = New System.Drawing.Point(90, 4)
        Me.txtClusterName.MaxLength = 255
        Me.txtClusterName.Name = "txtClusterName"
        Me.txtClusterName.Size = New System.Drawing.Size(220, 21)
        Me.txtClusterName.TabIndex = 1
        '
        'txtClusterID
        '
        Me.txtClusterID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClusterID.Location = New System.Drawing.Point(4, 0)
        Me.txtClusterID.Name = "txtClusterID"
        Me.txtClusterID.ReadOnly = True
        Me.txtClusterID.Size = New System.Drawing.Size(34, 21)
        Me.txtClusterID.TabIndex = 2
        Me.txtClusterID.TabStop = False
        Me.txtClusterID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtClusterID.Visible = False
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(194, 23)
        Me.labHeader.TabIndex = 0
        Me.labHeader.Text = "Click a cluster to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panDisplayList
        '
        Me.panDisplayList.Controls.Add(Me.lsvClusters)
        Me.panDisplayList.Controls.Add(Me.labHeader)
        Me.panDisplayList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDisplayList.Location = New System.Drawing.Point(0, 0)
        Me.panDisplayList.Name = "panDisplayList"
        Me.panDisplayList.Size = New System.Drawing.Size(194, 395)
        Me.panDisplayList.TabIndex = 44
        '
        'lsvClusters
        '
        Me.lsvClusters.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvClusters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Cluster})
        Me.lsvClusters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvClusters.FullRowSelect = True
        Me.lsvClusters.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvClusters.Location = New System.Drawing.Point(0, 23)
        Me.lsvClusters.MultiSelect = False
        Me.lsvClusters.Name = "lsvClusters"
        Me.lsvClusters.Size = New System.Drawing.Size(194, 372)
        Me.lsvClusters.TabIndex = 0
        Me.lsvClusters.UseCompatibleStateImageBehavior = False
        Me.lsvClusters.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'Cluster
        '
        Me.Cluster.Text = "Cluster"
        Me.Cluster.Width = 189
        '
        'flxRoomstest
        '
        Me.flxRoomstest.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.flxRoomstest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.flxRoomstest.Location = New System.Drawing.Point(88, 8)
        Me.flxRoomstest.Name = "flxRoomstest"
        Me.flxRoomstest.Rows.DefaultSize = 18
        Me.flxRoomstest.Size = New System.Drawing.Size(222, 104)
        Me.flxRoomstest.StyleInfo = resources.GetString("flxRoomstest.StyleInfo")
        Me.flxRoomstest.TabIndex = 17
        '
        'frmClusterSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(512, 427)
        Me.Controls.Add(Me.panDisplayList)
        Me.Controls.Add(Me.panRight)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClusterSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cluster Setup"
        Me.panButtons.ResumeLayout(False)
        Me.panRight.ResumeLayout(False)
        Me.panDescription.ResumeLayout(False)
        Me.panDescription.PerformLayout()
        Me.panDisplayRooms.ResumeLayout(False)
        CType(Me.flxRooms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDisplayPosition.ResumeLayout(False)
        CType(Me.flxCluster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panDisplay.ResumeLayout(False)
        Me.panID.ResumeLayout(False)
        Me.panID.PerformLayout()
        Me.panDisplayList.ResumeLayout(False)
        CType(Me.flxRoomstest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents panDisplay As System.Windows.Forms.Panel
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents labRotate As System.Windows.Forms.Label
    Friend WithEvents labName As System.Windows.Forms.Label
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panRight As System.Windows.Forms.Panel
    Friend WithEvents panDisplayList As System.Windows.Forms.Panel
    Friend WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents panDescription As System.Windows.Forms.Panel
    Friend WithEvents lsvClusters As System.Windows.Forms.ListView
    Friend WithEvents Cluster As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtClusterDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtClusterName As System.Windows.Forms.TextBox
    Friend WithEvents txtClusterID As System.Windows.Forms.TextBox
    Friend WithEvents panDisplayPosition As System.Windows.Forms.Panel
    Friend WithEvents panID As System.Windows.Forms.Panel
    Friend WithEvents flxCluster As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnAddDisplay As System.Windows.Forms.Button
    Friend WithEvents btnRemoveDisplay As System.Windows.Forms.Button
    Friend WithEvents colID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDisplay As System.Windows.Forms.ColumnHeader
    Friend WithEvents flxRoomstest As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents panDisplayRooms As System.Windows.Forms.Panel
    Friend WithEvents flxRooms As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents labRooms As System.Windows.Forms.Label
    Friend WithEvents labDisplayAllocation As System.Windows.Forms.Label
    Friend WithEvents cboTerminals As System.Windows.Forms.ComboBox
    Friend WithEvents colPID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkSelectAllRooms As System.Windows.Forms.CheckBox
    Friend WithEvents lsvTerminals As System.Windows.Forms.ListView
    Friend WithEvents cboSelectTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents labSelectRoom As System.Windows.Forms.Label
End Class
