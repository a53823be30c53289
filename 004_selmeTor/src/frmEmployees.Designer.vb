<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmployees
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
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
        Me.panPerson = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.grpImageLG = New System.Windows.Forms.GroupBox
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.panButtonLG = New System.Windows.Forms.Panel
        Me.btnSelectImageLG = New System.Windows.Forms.Button
        Me.btnRemoveImageLG = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.labAddress = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.LabName = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.labLabel = New System.Windows.Forms.Label
        Me.txtPublicDisplay = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.panDepartment = New System.Windows.Forms.Panel
        Me.labCity = New System.Windows.Forms.Label
        Me.panImages = New System.Windows.Forms.Panel
        Me.labHeader = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panButtons.SuspendLayout()
        Me.panList.SuspendLayout()
        Me.PanData.SuspendLayout()
        Me.panPerson.SuspendLayout()
        Me.grpImageLG.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panButtonLG.SuspendLayout()
        Me.panDepartment.SuspendLayout()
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
        Me.panButtons.Size = New System.Drawing.Size(645, 32)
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
        Me.btnClose.Location = New System.Drawing.Point(481, 0)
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
        Me.btnSave.Location = New System.Drawing.Point(561, 0)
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
        Me.panList.Size = New System.Drawing.Size(209, 496)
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
        Me.lsvCustomers.Size = New System.Drawing.Size(205, 492)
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
        Me.PanData.Controls.Add(Me.panPerson)
        Me.PanData.Controls.Add(Me.panDepartment)
        Me.PanData.Controls.Add(Me.panImages)
        Me.PanData.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanData.Enabled = False
        Me.PanData.Location = New System.Drawing.Point(209, 0)
        Me.PanData.Name = "PanData"
        Me.PanData.Size = New System.Drawing.Size(436, 519)
        Me.PanData.TabIndex = 64
        '
        'panPerson
        '
        Me.panPerson.Controls.Add(Me.Label3)
        Me.panPerson.Controls.Add(Me.TextBox2)
        Me.panPerson.Controls.Add(Me.ComboBox1)
        Me.panPerson.Controls.Add(Me.grpImageLG)
        Me.panPerson.Controls.Add(Me.Label2)
        Me.panPerson.Controls.Add(Me.labAddress)
        Me.panPerson.Controls.Add(Me.TextBox1)
        Me.panPerson.Controls.Add(Me.LabName)
        Me.panPerson.Controls.Add(Me.txtID)
        Me.panPerson.Controls.Add(Me.labLabel)
        Me.panPerson.Controls.Add(Me.txtPublicDisplay)
        Me.panPerson.Controls.Add(Me.txtLastName)
        Me.panPerson.Controls.Add(Me.Label1)
        Me.panPerson.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPerson.Location = New System.Drawing.Point(0, 0)
        Me.panPerson.Name = "panPerson"
        Me.panPerson.Size = New System.Drawing.Size(432, 207)
        Me.panPerson.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 21)
        Me.Label3.TabIndex = 77
        Me.Label3.Text = "Last name"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(106, 51)
        Me.TextBox2.MaxLength = 50
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(150, 21)
        Me.TextBox2.TabIndex = 76
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(106, 135)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(149, 21)
        Me.ComboBox1.TabIndex = 75
        '
        'grpImageLG
        '
        Me.grpImageLG.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImageLG.Controls.Add(Me.picImage)
        Me.grpImageLG.Controls.Add(Me.panButtonLG)
        Me.grpImageLG.Location = New System.Drawing.Point(272, 10)
        Me.grpImageLG.Name = "grpImageLG"
        Me.grpImageLG.Size = New System.Drawing.Size(154, 150)
        Me.grpImageLG.TabIndex = 4
        Me.grpImageLG.TabStop = False
        Me.grpImageLG.Text = "Picture"
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImage.Location = New System.Drawing.Point(3, 17)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(148, 106)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picImage.TabIndex = 61
        Me.picImage.TabStop = False
        '
        'panButtonLG
        '
        Me.panButtonLG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtonLG.Controls.Add(Me.btnSelectImageLG)
        Me.panButtonLG.Controls.Add(Me.btnRemoveImageLG)
        Me.panButtonLG.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtonLG.Location = New System.Drawing.Point(3, 123)
        Me.panButtonLG.Name = "panButtonLG"
        Me.panButtonLG.Size = New System.Drawing.Size(148, 24)
        Me.panButtonLG.TabIndex = 62
        '
        'btnSelectImageLG
        '
        Me.btnSelectImageLG.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSelectImageLG.Location = New System.Drawing.Point(0, 0)
        Me.btnSelectImageLG.Name = "btnSelectImageLG"
        Me.btnSelectImageLG.Size = New System.Drawing.Size(62, 20)
        Me.btnSelectImageLG.TabIndex = 6
        Me.btnSelectImageLG.Text = "Select"
        '
        'btnRemoveImageLG
        '
        Me.btnRemoveImageLG.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRemoveImageLG.Location = New System.Drawing.Point(82, 0)
        Me.btnRemoveImageLG.Name = "btnRemoveImageLG"
        Me.btnRemoveImageLG.Size = New System.Drawing.Size(62, 20)
        Me.btnRemoveImageLG.TabIndex = 7
        Me.btnRemoveImageLG.Text = "Remove"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 21)
        Me.Label2.TabIndex = 74
        Me.Label2.Text = "Position"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labAddress
        '
        Me.labAddress.Location = New System.Drawing.Point(8, 135)
        Me.labAddress.Name = "labAddress"
        Me.labAddress.Size = New System.Drawing.Size(80, 21)
        Me.labAddress.TabIndex = 63
        Me.labAddress.Text = "Room"
        Me.labAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(106, 105)
        Me.TextBox1.MaxLength = 50
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 21)
        Me.TextBox1.TabIndex = 73
        '
        'LabName
        '
        Me.LabName.Location = New System.Drawing.Point(8, 26)
        Me.LabName.Name = "LabName"
        Me.LabName.Size = New System.Drawing.Size(80, 21)
        Me.LabName.TabIndex = 61
        Me.LabName.Text = "Last name"
        Me.LabName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtID.Location = New System.Drawing.Point(44, 180)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(60, 21)
        Me.txtID.TabIndex = 3
        Me.txtID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtID.Visible = False
        '
        'labLabel
        '
        Me.labLabel.Location = New System.Drawing.Point(8, 78)
        Me.labLabel.Name = "labLabel"
        Me.labLabel.Size = New System.Drawing.Size(80, 21)
        Me.labLabel.TabIndex = 72
        Me.labLabel.Text = "First name"
        Me.labLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPublicDisplay
        '
        Me.txtPublicDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPublicDisplay.Location = New System.Drawing.Point(106, 78)
        Me.txtPublicDisplay.MaxLength = 50
        Me.txtPublicDisplay.Name = "txtPublicDisplay"
        Me.txtPublicDisplay.Size = New System.Drawing.Size(150, 21)
        Me.txtPublicDisplay.TabIndex = 2
        '
        'txtLastName
        '
        Me.txtLastName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLastName.Location = New System.Drawing.Point(106, 26)
        Me.txtLastName.MaxLength = 50
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(150, 21)
        Me.txtLastName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label1.Size = New System.Drawing.Size(24, 14)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "ID"
        Me.Label1.Visible = False
        '
        'panDepartment
        '
        Me.panDepartment.Controls.Add(Me.labCity)
        Me.panDepartment.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panDepartment.Location = New System.Drawing.Point(0, 207)
        Me.panDepartment.Name = "panDepartment"
        Me.panDepartment.Size = New System.Drawing.Size(432, 128)
        Me.panDepartment.TabIndex = 10
        '
        'labCity
        '
        Me.labCity.Location = New System.Drawing.Point(8, 34)
        Me.labCity.Name = "labCity"
        Me.labCity.Size = New System.Drawing.Size(96, 16)
        Me.labCity.TabIndex = 65
        Me.labCity.Text = "Room"
        Me.labCity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panImages
        '
        Me.panImages.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panImages.Location = New System.Drawing.Point(0, 335)
        Me.panImages.Name = "panImages"
        Me.panImages.Size = New System.Drawing.Size(432, 180)
        Me.panImages.TabIndex = 30
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(209, 23)
        Me.labHeader.TabIndex = 111
        Me.labHeader.Text = "Click Customer to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmEmployees
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(645, 551)
        Me.Controls.Add(Me.panList)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.PanData)
        Me.Controls.Add(Me.panButtons)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmployees"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Human Resource"
        Me.panButtons.ResumeLayout(False)
        Me.panList.ResumeLayout(False)
        Me.PanData.ResumeLayout(False)
        Me.panPerson.ResumeLayout(False)
        Me.panPerson.PerformLayout()
        Me.grpImageLG.ResumeLayout(False)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panButtonLG.ResumeLayout(False)
        Me.panDepartment.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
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
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents panButtonLG As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveImageLG As System.Windows.Forms.Button
    Friend WithEvents btnSelectImageLG As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents labLabel As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents panImages As System.Windows.Forms.Panel
    Friend WithEvents panDepartment As System.Windows.Forms.Panel
    Friend WithEvents labAddress As System.Windows.Forms.Label
    Friend WithEvents labCity As System.Windows.Forms.Label
    Friend WithEvents txtPublicDisplay As System.Windows.Forms.TextBox
    Friend WithEvents panPerson As System.Windows.Forms.Panel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
End Class
