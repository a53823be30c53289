<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSetup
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

    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents panRoom As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents labHeader As System.Windows.Forms.Label
    Friend WithEvents panAction As System.Windows.Forms.Panel
    Friend WithEvents lsvUsers As System.Windows.Forms.ListView
    Friend WithEvents UserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserRights As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents chkLocked As System.Windows.Forms.CheckBox
    Friend WithEvents radUser As System.Windows.Forms.RadioButton
    Friend WithEvents radAdmin As System.Windows.Forms.RadioButton
    Friend WithEvents radEditor As System.Windows.Forms.RadioButton
    Friend WithEvents labUserName As System.Windows.Forms.Label
    Friend WithEvents grpUser As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetUser As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSetup))
        Me.panAction = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.panRoom = New System.Windows.Forms.Panel
        Me.grpUser = New System.Windows.Forms.GroupBox
        Me.btnGetUser = New System.Windows.Forms.Button
        Me.labUserName = New System.Windows.Forms.Label
        Me.radUser = New System.Windows.Forms.RadioButton
        Me.radEditor = New System.Windows.Forms.RadioButton
        Me.radAdmin = New System.Windows.Forms.RadioButton
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.chkLocked = New System.Windows.Forms.CheckBox
        Me.txtUserID = New System.Windows.Forms.TextBox
        Me.lsvUsers = New System.Windows.Forms.ListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.UserName = New System.Windows.Forms.ColumnHeader
        Me.UserRights = New System.Windows.Forms.ColumnHeader
        Me.labHeader = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.panAction.SuspendLayout()
        Me.panRoom.SuspendLayout()
        Me.grpUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'panAction
        '
        Me.panAction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAction.Controls.Add(Me.btnRefresh)
        Me.panAction.Controls.Add(Me.btnClose)
        Me.panAction.Controls.Add(Me.btnDelete)
        Me.panAction.Controls.Add(Me.btnSave)
        Me.panAction.Controls.Add(Me.btnNew)
        Me.panAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAction.Location = New System.Drawing.Point(0, 179)
        Me.panAction.Name = "panAction"
        Me.panAction.Size = New System.Drawing.Size(441, 32)
        Me.panAction.TabIndex = 39
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = "Refresh Button"
        Me.btnRefresh.AccessibleName = "Refresh Button"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.Location = New System.Drawing.Point(197, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 28)
        Me.btnRefresh.TabIndex = 30
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(277, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 31
        Me.btnClose.Text = "Clos&e"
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
        Me.btnDelete.TabIndex = 29
        Me.btnDelete.Text = "&Delete"
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(357, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 28)
        Me.btnSave.TabIndex = 28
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
        Me.btnNew.TabIndex = 27
        Me.btnNew.Text = "&New"
        '
        'panRoom
        '
        Me.panRoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRoom.Controls.Add(Me.grpUser)
        Me.panRoom.Controls.Add(Me.txtUserID)
        Me.panRoom.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRoom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRoom.Location = New System.Drawing.Point(215, 23)
        Me.panRoom.Name = "panRoom"
        Me.panRoom.Size = New System.Drawing.Size(224, 156)
        Me.panRoom.TabIndex = 40
        '
        'grpUser
        '
        Me.grpUser.Controls.Add(Me.btnGetUser)
        Me.grpUser.Controls.Add(Me.labUserName)
        Me.grpUser.Controls.Add(Me.radUser)
        Me.grpUser.Controls.Add(Me.radEditor)
        Me.grpUser.Controls.Add(Me.radAdmin)
        Me.grpUser.Controls.Add(Me.txtUserName)
        Me.grpUser.Controls.Add(Me.chkLocked)
        Me.grpUser.Location = New System.Drawing.Point(4, 2)
        Me.grpUser.Name = "grpUser"
        Me.grpUser.Size = New System.Drawing.Size(214, 146)
        Me.grpUser.TabIndex = 50
        Me.grpUser.TabStop = False
        '
        'btnGetUser
        '
        Me.btnGetUser.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnGetUser.Location = New System.Drawing.Point(3, 116)
        Me.btnGetUser.Name = "btnGetUser"
        Me.btnGetUser.Size = New System.Drawing.Size(208, 27)
        Me.btnGetUser.TabIndex = 51
        Me.btnGetUser.Text = "Get current user"
        '
        'labUserName
        '
        Me.labUserName.Location = New System.Drawing.Point(4, 12)
        Me.labUserName.Name = "labUserName"
        Me.labUserName.Size = New System.Drawing.Size(94, 20)
        Me.labUserName.TabIndex = 50
        Me.labUserName.Text = "Name"
        Me.labUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radUser
        '
        Me.radUser.Location = New System.Drawing.Point(6, 56)
        Me.radUser.Name = "radUser"
        Me.radUser.Size = New System.Drawing.Size(60, 20)
        Me.radUser.TabIndex = 3
        Me.radUser.Text = "User"
        '
        'radEditor
        '
        Me.radEditor.Location = New System.Drawing.Point(78, 56)
        Me.radEditor.Name = "radEditor"
        Me.radEditor.Size = New System.Drawing.Size(60, 20)
        Me.radEditor.TabIndex = 4
        Me.radEditor.Text = "Editor"
        '
        'radAdmin
        '
        Me.radAdmin.Location = New System.Drawing.Point(150, 56)
        Me.radAdmin.Name = "radAdmin"
        Me.radAdmin.Size = New System.Drawing.Size(60, 20)
        Me.radAdmin.TabIndex = 5
        Me.radAdmin.Text = "Admin"
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(4, 32)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(206, 21)
        Me.txtUserName.TabIndex = 2
        '
        'chkLocked
        '
        Me.chkLocked.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLocked.Location = New System.Drawing.Point(106, 12)
        Me.chkLocked.Name = "chkLocked"
        Me.chkLocked.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkLocked.Size = New System.Drawing.Size(104, 20)
        Me.chkLocked.TabIndex = 1
        Me.chkLocked.Text = "locked"
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserID.Location = New System.Drawing.Point(154, 152)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.Size = New System.Drawing.Size(60, 21)
        Me.txtUserID.TabIndex = 1
        Me.txtUserID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUserID.Visible = False
        '
        'lsvUsers
        '
        Me.lsvUsers.AllowColumnReorder = True
        Me.lsvUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.UserName, Me.UserRights})
        Me.lsvUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvUsers.FullRowSelect = True
        Me.lsvUsers.Location = New System.Drawing.Point(0, 23)
        Me.lsvUsers.Name = "lsvUsers"
        Me.lsvUsers.Size = New System.Drawing.Size(441, 156)
        Me.lsvUsers.TabIndex = 44
        Me.lsvUsers.UseCompatibleStateImageBehavior = False
        Me.lsvUsers.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'UserName
        '
        Me.UserName.Text = "Name"
        Me.UserName.Width = 149
        '
        'UserRights
        '
        Me.UserRights.Text = "Rights"
        Me.UserRights.Width = 61
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(441, 23)
        Me.labHeader.TabIndex = 43
        Me.labHeader.Text = "Click a user to edit"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(439, 23)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 156)
        Me.Splitter1.TabIndex = 45
        Me.Splitter1.TabStop = False
        '
        'frmUserSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(441, 211)
        Me.Controls.Add(Me.panRoom)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.lsvUsers)
        Me.Controls.Add(Me.labHeader)
        Me.Controls.Add(Me.panAction)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User Setup"
        Me.panAction.ResumeLayout(False)
        Me.panRoom.ResumeLayout(False)
        Me.panRoom.PerformLayout()
        Me.grpUser.ResumeLayout(False)
        Me.grpUser.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
