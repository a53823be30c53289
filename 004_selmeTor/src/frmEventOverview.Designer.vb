<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventOverview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEventOverview))
        Me.panTop = New System.Windows.Forms.Panel
        Me.btnDateDown = New System.Windows.Forms.Button
        Me.btnDateUp = New System.Windows.Forms.Button
        Me.labDate = New System.Windows.Forms.Label
        Me.DateSelected = New System.Windows.Forms.DateTimePicker
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnCommit = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnActivity = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.conEvent = New System.Windows.Forms.ContextMenu
        Me.cmnActivity = New System.Windows.Forms.MenuItem
        Me.cmnCopy = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmnDelete = New System.Windows.Forms.MenuItem
        Me.panEventPreview = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.labEventTimeTo = New System.Windows.Forms.Label
        Me.labEventTimeFrom = New System.Windows.Forms.Label
        Me.labEventTime = New System.Windows.Forms.Label
        Me.labDisplayTimeTo = New System.Windows.Forms.Label
        Me.labDisplayTimeFrom = New System.Windows.Forms.Label
        Me.labDisplayTime = New System.Windows.Forms.Label
        Me.labPreviewHeader = New System.Windows.Forms.Label
        Me.GridActivity = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panMiddle = New System.Windows.Forms.Panel
        Me.panPreview = New System.Windows.Forms.Panel
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.tabRoomGroups = New System.Windows.Forms.TabControl
        Me.tapAll = New System.Windows.Forms.TabPage
        Me.panStatusLEDColor = New System.Windows.Forms.Panel
        Me.panTop.SuspendLayout()
        Me.panButtons.SuspendLayout()
        Me.panEventPreview.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GridActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panMiddle.SuspendLayout()
        Me.panPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabRoomGroups.SuspendLayout()
        Me.tapAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panTop.Controls.Add(Me.btnDateDown)
        Me.panTop.Controls.Add(Me.btnDateUp)
        Me.panTop.Controls.Add(Me.labDate)
        Me.panTop.Controls.Add(Me.DateSelected)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Margin = New System.Windows.Forms.Padding(2)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(944, 32)
        Me.panTop.TabIndex = 4
        '
        'btnDateDown
        '
        Me.btnDateDown.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateDown.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDateDown.Location = New System.Drawing.Point(319, 4)
        Me.btnDateDown.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDateDown.Name = "btnDateDown"
        Me.btnDateDown.Size = New System.Drawing.Size(21, 21)
        Me.btnDateDown.TabIndex = 2
        Me.btnDateDown.Text = "3"
        Me.btnDateDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDateUp
        '
        Me.btnDateUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDateUp.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDateUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDateUp.Location = New System.Drawing.Point(341, 4)
        Me.btnDateUp.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDateUp.Name = "btnDateUp"
        Me.btnDateUp.Size = New System.Drawing.Size(21, 21)
        Me.btnDateUp.TabIndex = 3
        Me.btnDateUp.Text = "4"
        Me.btnDateUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labDate
        '
        Me.labDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDate.Location = New System.Drawing.Point(2, 3)
        Me.labDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(76, 21)
        Me.labDate.TabIndex = 3
        Me.labDate.Text = "Select Date"
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DateSelected
        '
        Me.DateSelected.CustomFormat = ""
        Me.DateSelected.Location = New System.Drawing.Point(87, 4)
        Me.DateSelected.Margin = New System.Windows.Forms.Padding(2)
        Me.DateSelected.Name = "DateSelected"
        Me.DateSelected.Size = New System.Drawing.Size(225, 21)
        Me.DateSelected.TabIndex = 1
        '
        'panButtons
        '
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnCommit)
        Me.panButtons.Controls.Add(Me.btnCopy)
        Me.panButtons.Controls.Add(Me.btnActivity)
        Me.panButtons.Controls.Add(Me.btnClose)
        Me.panButtons.Controls.Add(Me.btnRefresh)
        Me.panButtons.Controls.Add(Me.btnDelete)
        Me.panButtons.Controls.Add(Me.btnImport)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 600)
        Me.panButtons.Margin = New System.Windows.Forms.Padding(2)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(944, 32)
        Me.panButtons.TabIndex = 5
        '
        'btnCommit
        '
        Me.btnCommit.BackColor = System.Drawing.SystemColors.Control
        Me.btnCommit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCommit.ForeColor = System.Drawing.Color.Black
        Me.btnCommit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCommit.Location = New System.Drawing.Point(255, 0)
        Me.btnCommit.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCommit.Name = "btnCommit"
        Me.btnCommit.Size = New System.Drawing.Size(430, 28)
        Me.btnCommit.TabIndex = 4
        Me.btnCommit.Text = "Build Screens"
        Me.btnCommit.UseVisualStyleBackColor = False
        '
        'btnCopy
        '
        Me.btnCopy.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCopy.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.Location = New System.Drawing.Point(685, 0)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(85, 28)
        Me.btnCopy.TabIndex = 6
        Me.btnCopy.Text = "Copy"
        '
        'btnActivity
        '
        Me.btnActivity.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnActivity.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivity.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnActivity.Location = New System.Drawing.Point(770, 0)
        Me.btnActivity.Margin = New System.Windows.Forms.Padding(2)
        Me.btnActivity.Name = "btnActivity"
        Me.btnActivity.Size = New System.Drawing.Size(85, 28)
        Me.btnActivity.TabIndex = 1
        Me.btnActivity.Text = "Activity"
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(855, 0)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 28)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        '
        'btnRefresh
        '
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(170, 0)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 28)
        Me.btnRefresh.TabIndex = 5
        Me.btnRefresh.Text = "Refresh"
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(85, 0)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(85, 28)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        '
        'btnImport
        '
        Me.btnImport.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImport.Location = New System.Drawing.Point(0, 0)
        Me.btnImport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(85, 28)
        Me.btnImport.TabIndex = 0
        Me.btnImport.Text = "Import"
        '
        'conEvent
        '
        Me.conEvent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnActivity, Me.cmnCopy, Me.MenuItem1, Me.cmnDelete})
        '
        'cmnActivity
        '
        Me.cmnActivity.Index = 0
        Me.cmnActivity.Text = "Activity"
        '
        'cmnCopy
        '
        Me.cmnCopy.Index = 1
        Me.cmnCopy.Text = "Copy"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'cmnDelete
        '
        Me.cmnDelete.Index = 3
        Me.cmnDelete.Text = "Delete"
        '
        'panEventPreview
        '
        Me.panEventPreview.BackColor = System.Drawing.SystemColors.Control
        Me.panEventPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panEventPreview.Controls.Add(Me.panStatusLEDColor)
        Me.panEventPreview.Controls.Add(Me.Panel3)
        Me.panEventPreview.Controls.Add(Me.labDisplayTimeTo)
        Me.panEventPreview.Controls.Add(Me.labDisplayTimeFrom)
        Me.panEventPreview.Controls.Add(Me.labDisplayTime)
        Me.panEventPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.panEventPreview.Location = New System.Drawing.Point(0, 31)
        Me.panEventPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.panEventPreview.Name = "panEventPreview"
        Me.panEventPreview.Size = New System.Drawing.Size(483, 123)
        Me.panEventPreview.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel3.Controls.Add(Me.labEventTimeTo)
        Me.Panel3.Controls.Add(Me.labEventTimeFrom)
        Me.Panel3.Controls.Add(Me.labEventTime)
        Me.Panel3.Location = New System.Drawing.Point(0, 28)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(481, 50)
        Me.Panel3.TabIndex = 7
        '
        'labEventTimeTo
        '
        Me.labEventTimeTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labEventTimeTo.BackColor = System.Drawing.Color.Transparent
        Me.labEventTimeTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labEventTimeTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labEventTimeTo.Location = New System.Drawing.Point(365, 26)
        Me.labEventTimeTo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labEventTimeTo.Name = "labEventTimeTo"
        Me.labEventTimeTo.Size = New System.Drawing.Size(108, 20)
        Me.labEventTimeTo.TabIndex = 1
        Me.labEventTimeTo.Text = "00.00.0000 00:00"
        Me.labEventTimeTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labEventTimeFrom
        '
        Me.labEventTimeFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labEventTimeFrom.BackColor = System.Drawing.Color.Transparent
        Me.labEventTimeFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labEventTimeFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labEventTimeFrom.Location = New System.Drawing.Point(365, 4)
        Me.labEventTimeFrom.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labEventTimeFrom.Name = "labEventTimeFrom"
        Me.labEventTimeFrom.Size = New System.Drawing.Size(108, 20)
        Me.labEventTimeFrom.TabIndex = 0
        Me.labEventTimeFrom.Text = "00.00.0000 00:00"
        Me.labEventTimeFrom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labEventTime
        '
        Me.labEventTime.Location = New System.Drawing.Point(5, 4)
        Me.labEventTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labEventTime.Name = "labEventTime"
        Me.labEventTime.Size = New System.Drawing.Size(130, 20)
        Me.labEventTime.TabIndex = 2
        Me.labEventTime.Text = "Core event time"
        Me.labEventTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labDisplayTimeTo
        '
        Me.labDisplayTimeTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDisplayTimeTo.BackColor = System.Drawing.SystemColors.Control
        Me.labDisplayTimeTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labDisplayTimeTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labDisplayTimeTo.Location = New System.Drawing.Point(365, 80)
        Me.labDisplayTimeTo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labDisplayTimeTo.Name = "labDisplayTimeTo"
        Me.labDisplayTimeTo.Size = New System.Drawing.Size(108, 20)
        Me.labDisplayTimeTo.TabIndex = 5
        Me.labDisplayTimeTo.Text = "00.00.0000 00:00"
        Me.labDisplayTimeTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labDisplayTimeFrom
        '
        Me.labDisplayTimeFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDisplayTimeFrom.BackColor = System.Drawing.SystemColors.Control
        Me.labDisplayTimeFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labDisplayTimeFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labDisplayTimeFrom.Location = New System.Drawing.Point(365, 6)
        Me.labDisplayTimeFrom.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labDisplayTimeFrom.Name = "labDisplayTimeFrom"
        Me.labDisplayTimeFrom.Size = New System.Drawing.Size(108, 20)
        Me.labDisplayTimeFrom.TabIndex = 4
        Me.labDisplayTimeFrom.Text = "00.00.0000 00:00"
        Me.labDisplayTimeFrom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labDisplayTime
        '
        Me.labDisplayTime.Location = New System.Drawing.Point(5, 5)
        Me.labDisplayTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labDisplayTime.Name = "labDisplayTime"
        Me.labDisplayTime.Size = New System.Drawing.Size(130, 19)
        Me.labDisplayTime.TabIndex = 3
        Me.labDisplayTime.Text = "Room display time"
        Me.labDisplayTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labPreviewHeader
        '
        Me.labPreviewHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labPreviewHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPreviewHeader.Location = New System.Drawing.Point(0, 0)
        Me.labPreviewHeader.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labPreviewHeader.Name = "labPreviewHeader"
        Me.labPreviewHeader.Size = New System.Drawing.Size(483, 31)
        Me.labPreviewHeader.TabIndex = 1
        Me.labPreviewHeader.Text = "Event Preview"
        Me.labPreviewHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GridActivity
        '
        Me.GridActivity.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GridActivity.AllowEditing = False
        Me.GridActivity.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.GridActivity.BackColor = System.Drawing.SystemColors.ControlDark
        Me.GridActivity.ColumnInfo = "50,1,0,0,0,100,Columns:"
        Me.GridActivity.ContextMenu = Me.conEvent
        Me.GridActivity.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridActivity.Location = New System.Drawing.Point(2, 2)
        Me.GridActivity.Margin = New System.Windows.Forms.Padding(0)
        Me.GridActivity.Name = "GridActivity"
        Me.GridActivity.Rows.Count = 1
        Me.GridActivity.Rows.DefaultSize = 20
        Me.GridActivity.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GridActivity.Size = New System.Drawing.Size(449, 510)
        Me.GridActivity.StyleInfo = resources.GetString("GridActivity.StyleInfo")
        Me.GridActivity.TabIndex = 6
        '
        'panMiddle
        '
        Me.panMiddle.Controls.Add(Me.panPreview)
        Me.panMiddle.Controls.Add(Me.panEventPreview)
        Me.panMiddle.Controls.Add(Me.labPreviewHeader)
        Me.panMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMiddle.Location = New System.Drawing.Point(461, 32)
        Me.panMiddle.Margin = New System.Windows.Forms.Padding(2)
        Me.panMiddle.Name = "panMiddle"
        Me.panMiddle.Size = New System.Drawing.Size(483, 568)
        Me.panMiddle.TabIndex = 9
        '
        'panPreview
        '
        Me.panPreview.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panPreview.Controls.Add(Me.picPreview)
        Me.panPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panPreview.Location = New System.Drawing.Point(0, 154)
        Me.panPreview.Name = "panPreview"
        Me.panPreview.Size = New System.Drawing.Size(483, 414)
        Me.panPreview.TabIndex = 3
        '
        'picPreview
        '
        Me.picPreview.BackColor = System.Drawing.SystemColors.Control
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPreview.ErrorImage = Nothing
        Me.picPreview.Location = New System.Drawing.Point(78, 38)
        Me.picPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(350, 326)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'tabRoomGroups
        '
        Me.tabRoomGroups.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tabRoomGroups.Controls.Add(Me.tapAll)
        Me.tabRoomGroups.Dock = System.Windows.Forms.DockStyle.Left
        Me.tabRoomGroups.Location = New System.Drawing.Point(0, 32)
        Me.tabRoomGroups.Margin = New System.Windows.Forms.Padding(8)
        Me.tabRoomGroups.Name = "tabRoomGroups"
        Me.tabRoomGroups.Padding = New System.Drawing.Point(10, 5)
        Me.tabRoomGroups.SelectedIndex = 0
        Me.tabRoomGroups.Size = New System.Drawing.Size(461, 568)
        Me.tabRoomGroups.TabIndex = 7
        Me.tabRoomGroups.Visible = False
        '
        'tapAll
        '
        Me.tapAll.Controls.Add(Me.GridActivity)
        Me.tapAll.Location = New System.Drawing.Point(4, 29)
        Me.tapAll.Margin = New System.Windows.Forms.Padding(2)
        Me.tapAll.Name = "tapAll"
        Me.tapAll.Padding = New System.Windows.Forms.Padding(2)
        Me.tapAll.Size = New System.Drawing.Size(453, 535)
        Me.tapAll.TabIndex = 0
        Me.tapAll.Text = "All"
        Me.tapAll.UseVisualStyleBackColor = True
        '
        'panStatusLEDColor
        '
        Me.panStatusLEDColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panStatusLEDColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panStatusLEDColor.Location = New System.Drawing.Point(0, 111)
        Me.panStatusLEDColor.Name = "panStatusLEDColor"
        Me.panStatusLEDColor.Size = New System.Drawing.Size(479, 8)
        Me.panStatusLEDColor.TabIndex = 8
        '
        'frmEventOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(944, 632)
        Me.Controls.Add(Me.panMiddle)
        Me.Controls.Add(Me.tabRoomGroups)
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.panTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(960, 670)
        Me.Name = "frmEventOverview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Event Scheduler"
        Me.panTop.ResumeLayout(False)
        Me.panButtons.ResumeLayout(False)
        Me.panEventPreview.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.GridActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panMiddle.ResumeLayout(False)
        Me.panPreview.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabRoomGroups.ResumeLayout(False)
        Me.tapAll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents panMiddle As System.Windows.Forms.Panel
    Friend WithEvents tabRoomGroups As System.Windows.Forms.TabControl
    Friend WithEvents tapAll As System.Windows.Forms.TabPage
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents panPreview As System.Windows.Forms.Panel
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents cmnCopy As System.Windows.Forms.MenuItem
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents DateSelected As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnActivity As System.Windows.Forms.Button
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents labPreviewHeader As System.Windows.Forms.Label
    Friend WithEvents panEventPreview As System.Windows.Forms.Panel
    Friend WithEvents labEventTimeFrom As System.Windows.Forms.Label
    Friend WithEvents labEventTime As System.Windows.Forms.Label
    Friend WithEvents labEventTimeTo As System.Windows.Forms.Label
    Friend WithEvents labDisplayTime As System.Windows.Forms.Label
    Friend WithEvents labDisplayTimeTo As System.Windows.Forms.Label
    Friend WithEvents labDisplayTimeFrom As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCommit As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnDateUp As System.Windows.Forms.Button
    Friend WithEvents btnDateDown As System.Windows.Forms.Button
    Friend WithEvents conEvent As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnActivity As System.Windows.Forms.MenuItem
    Friend WithEvents cmnDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents GridActivity As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents panStatusLEDColor As System.Windows.Forms.Panel

End Class
