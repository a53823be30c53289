Partial Class frmRoomLabeler
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRoomLabeler))
        Me.panAction = New System.Windows.Forms.Panel
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnBuild = New System.Windows.Forms.Button
        Me.panRoom = New System.Windows.Forms.Panel
        Me.panDetails = New System.Windows.Forms.Panel
        Me.panStaticImage = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.panStaticImagePreviev = New System.Windows.Forms.Panel
        Me.picStaticImage = New System.Windows.Forms.PictureBox
        Me.panStaticImageFunction = New System.Windows.Forms.Panel
        Me.btnStaticImageRemove = New System.Windows.Forms.Button
        Me.btnStaticImageLoad = New System.Windows.Forms.Button
        Me.laStaticField5 = New System.Windows.Forms.Label
        Me.txtStaticField5 = New System.Windows.Forms.TextBox
        Me.laStaticField4 = New System.Windows.Forms.Label
        Me.txtStaticField4 = New System.Windows.Forms.TextBox
        Me.laStaticField3 = New System.Windows.Forms.Label
        Me.txtStaticField3 = New System.Windows.Forms.TextBox
        Me.laStaticField2 = New System.Windows.Forms.Label
        Me.txtStaticField2 = New System.Windows.Forms.TextBox
        Me.laStaticField1 = New System.Windows.Forms.Label
        Me.txtStaticField1 = New System.Windows.Forms.TextBox
        Me.labRemark = New System.Windows.Forms.Label
        Me.labPreview = New System.Windows.Forms.Label
        Me.panShowImage = New System.Windows.Forms.Panel
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.labCombi = New System.Windows.Forms.Label
        Me.labHeader = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.panAction.SuspendLayout()
        Me.panRoom.SuspendLayout()
        Me.panDetails.SuspendLayout()
        Me.panStaticImage.SuspendLayout()
        Me.panStaticImagePreviev.SuspendLayout()
        CType(Me.picStaticImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panStaticImageFunction.SuspendLayout()
        Me.panShowImage.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panAction
        '
        Me.panAction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAction.Controls.Add(Me.btnSave)
        Me.panAction.Controls.Add(Me.btnClose)
        Me.panAction.Controls.Add(Me.btnBuild)
        Me.panAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAction.Location = New System.Drawing.Point(0, 431)
        Me.panAction.Name = "panAction"
        Me.panAction.Size = New System.Drawing.Size(449, 32)
        Me.panAction.TabIndex = 39
        '
        'btnSave
        '
        Me.btnSave.AccessibleDescription = "Save Button"
        Me.btnSave.AccessibleName = "Save Button"
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(80, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(285, 28)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "&Save"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = "Close Button"
        Me.btnClose.AccessibleName = "Close Button"
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(365, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "&Close"
        '
        'btnBuild
        '
        Me.btnBuild.AccessibleDescription = "Build Button"
        Me.btnBuild.AccessibleName = "Build Button"
        Me.btnBuild.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnBuild.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBuild.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBuild.Location = New System.Drawing.Point(0, 0)
        Me.btnBuild.Name = "btnBuild"
        Me.btnBuild.Size = New System.Drawing.Size(80, 28)
        Me.btnBuild.TabIndex = 8
        Me.btnBuild.Text = "&Initialize"
        '
        'panRoom
        '
        Me.panRoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRoom.Controls.Add(Me.panDetails)
        Me.panRoom.Controls.Add(Me.labRemark)
        Me.panRoom.Controls.Add(Me.labPreview)
        Me.panRoom.Controls.Add(Me.panShowImage)
        Me.panRoom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panRoom.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panRoom.Location = New System.Drawing.Point(0, 23)
        Me.panRoom.Name = "panRoom"
        Me.panRoom.Size = New System.Drawing.Size(449, 408)
        Me.panRoom.TabIndex = 40
        '
        'panDetails
        '
        Me.panDetails.Controls.Add(Me.panStaticImage)
        Me.panDetails.Controls.Add(Me.laStaticField5)
        Me.panDetails.Controls.Add(Me.txtStaticField5)
        Me.panDetails.Controls.Add(Me.laStaticField4)
        Me.panDetails.Controls.Add(Me.txtStaticField4)
        Me.panDetails.Controls.Add(Me.laStaticField3)
        Me.panDetails.Controls.Add(Me.txtStaticField3)
        Me.panDetails.Controls.Add(Me.laStaticField2)
        Me.panDetails.Controls.Add(Me.txtStaticField2)
        Me.panDetails.Controls.Add(Me.laStaticField1)
        Me.panDetails.Controls.Add(Me.txtStaticField1)
        Me.panDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panDetails.Location = New System.Drawing.Point(0, 258)
        Me.panDetails.Name = "panDetails"
        Me.panDetails.Size = New System.Drawing.Size(445, 130)
        Me.panDetails.TabIndex = 0
        '
        'panStaticImage
        '
        Me.panStaticImage.Controls.Add(Me.Label3)
        Me.panStaticImage.Controls.Add(Me.panStaticImagePreviev)
        Me.panStaticImage.Dock = System.Windows.Forms.DockStyle.Right
        Me.panStaticImage.Location = New System.Drawing.Point(254, 0)
        Me.panStaticImage.Name = "panStaticImage"
        Me.panStaticImage.Size = New System.Drawing.Size(191, 130)
        Me.panStaticImage.TabIndex = 112
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(54, 16)
        Me.Label3.TabIndex = 112
        Me.Label3.Text = "Image"

        '
        'panStaticImagePreviev
        '
        Me.panStaticImagePreviev.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.panStaticImagePreviev.Controls.Add(Me.picStaticImage)
        Me.panStaticImagePreviev.Controls.Add(Me.panStaticImageFunction)
        Me.panStaticImagePreviev.Location = New System.Drawing.Point(58, 0)
        Me.panStaticImagePreviev.Name = "panStaticImagePreviev"
        Me.panStaticImagePreviev.Size = New System.Drawing.Size(130, 127)
        Me.panStaticImagePreviev.TabIndex = 110
        '
        'picStaticImage
        '
        Me.picStaticImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.picStaticImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picStaticImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picStaticImage.Location = New System.Drawing.Point(0, 0)
        Me.picStaticImage.Margin = New System.Windows.Forms.Padding(2)
        Me.picStaticImage.Name = "picStaticImage"
        Me.picStaticImage.Size = New System.Drawing.Size(130, 105)
        Me.picStaticImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picStaticImage.TabIndex = 117
        Me.picStaticImage.TabStop = False
        '
        'panStaticImageFunction
        '
        Me.panStaticImageFunction.Controls.Add(Me.btnStaticImageRemove)
        Me.panStaticImageFunction.Controls.Add(Me.btnStaticImageLoad)
        Me.panStaticImageFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panStaticImageFunction.Location = New System.Drawing.Point(0, 105)
        Me.panStaticImageFunction.Margin = New System.Windows.Forms.Padding(2)
        Me.panStaticImageFunction.Name = "panStaticImageFunction"
        Me.panStaticImageFunction.Size = New System.Drawing.Size(130, 22)
        Me.panStaticImageFunction.TabIndex = 9
        '
        'btnStaticImageRemove
        '
        Me.btnStaticImageRemove.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnStaticImageRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStaticImageRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStaticImageRemove.Location = New System.Drawing.Point(0, 0)
        Me.btnStaticImageRemove.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStaticImageRemove.Name = "btnStaticImageRemove"
        Me.btnStaticImageRemove.Size = New System.Drawing.Size(60, 22)
        Me.btnStaticImageRemove.TabIndex = 2
        Me.btnStaticImageRemove.Text = "Remove"
        '
        'btnStaticImageLoad
        '
        Me.btnStaticImageLoad.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnStaticImageLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStaticImageLoad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStaticImageLoad.Location = New System.Drawing.Point(70, 0)
        Me.btnStaticImageLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStaticImageLoad.Name = "btnStaticImageLoad"
        Me.btnStaticImageLoad.Size = New System.Drawing.Size(60, 22)
        Me.btnStaticImageLoad.TabIndex = 1
        Me.btnStaticImageLoad.Text = "Load"
        '
        'laStaticField5
        '
        Me.laStaticField5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField5.Location = New System.Drawing.Point(8, 104)
        Me.laStaticField5.Name = "laStaticField5"
        Me.laStaticField5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField5.Size = New System.Drawing.Size(60, 16)
        Me.laStaticField5.TabIndex = 58
        Me.laStaticField5.Text = "5. Text"
        '
        'txtStaticField5
        '
        Me.txtStaticField5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField5.Location = New System.Drawing.Point(78, 100)
        Me.txtStaticField5.MaxLength = 200
        Me.txtStaticField5.Name = "txtStaticField5"
        Me.txtStaticField5.Size = New System.Drawing.Size(170, 21)
        Me.txtStaticField5.TabIndex = 5
        '
        'laStaticField4
        '
        Me.laStaticField4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField4.Location = New System.Drawing.Point(8, 80)
        Me.laStaticField4.Name = "laStaticField4"
        Me.laStaticField4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField4.Size = New System.Drawing.Size(60, 16)
        Me.laStaticField4.TabIndex = 56
        Me.laStaticField4.Text = "4. Text"
        '
        'txtStaticField4
        '
        Me.txtStaticField4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField4.Location = New System.Drawing.Point(78, 76)
        Me.txtStaticField4.MaxLength = 200
        Me.txtStaticField4.Name = "txtStaticField4"
        Me.txtStaticField4.Size = New System.Drawing.Size(170, 21)
        Me.txtStaticField4.TabIndex = 4
        '
        'laStaticField3
        '
        Me.laStaticField3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField3.Location = New System.Drawing.Point(8, 56)
        Me.laStaticField3.Name = "laStaticField3"
        Me.laStaticField3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField3.Size = New System.Drawing.Size(60, 16)
        Me.laStaticField3.TabIndex = 54
        Me.laStaticField3.Text = "3. Text"
        '
        'txtStaticField3
        '
        Me.txtStaticField3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField3.Location = New System.Drawing.Point(78, 52)
        Me.txtStaticField3.MaxLength = 200
        Me.txtStaticField3.Name = "txtStaticField3"
        Me.txtStaticField3.Size = New System.Drawing.Size(170, 21)
        Me.txtStaticField3.TabIndex = 3
        '
        'laStaticField2
        '
        Me.laStaticField2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField2.Location = New System.Drawing.Point(8, 32)
        Me.laStaticField2.Name = "laStaticField2"
        Me.laStaticField2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField2.Size = New System.Drawing.Size(60, 16)
        Me.laStaticField2.TabIndex = 52
        Me.laStaticField2.Text = "2. Text"
        '
        'txtStaticField2
        '
        Me.txtStaticField2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField2.Location = New System.Drawing.Point(78, 28)
        Me.txtStaticField2.MaxLength = 200
        Me.txtStaticField2.Name = "txtStaticField2"
        Me.txtStaticField2.Size = New System.Drawing.Size(170, 21)
        Me.txtStaticField2.TabIndex = 2
        '
        'laStaticField1
        '
        Me.laStaticField1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.laStaticField1.Location = New System.Drawing.Point(8, 8)
        Me.laStaticField1.Name = "laStaticField1"
        Me.laStaticField1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.laStaticField1.Size = New System.Drawing.Size(60, 16)
        Me.laStaticField1.TabIndex = 50
        Me.laStaticField1.Text = "1. Text"
        '
        'txtStaticField1
        '
        Me.txtStaticField1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStaticField1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStaticField1.Location = New System.Drawing.Point(78, 4)
        Me.txtStaticField1.MaxLength = 200
        Me.txtStaticField1.Name = "txtStaticField1"
        Me.txtStaticField1.Size = New System.Drawing.Size(170, 21)
        Me.txtStaticField1.TabIndex = 1
        '
        'labRemark
        '
        Me.labRemark.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.labRemark.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRemark.Location = New System.Drawing.Point(0, 388)
        Me.labRemark.Name = "labRemark"
        Me.labRemark.Size = New System.Drawing.Size(445, 16)
        Me.labRemark.TabIndex = 59
        Me.labRemark.Text = "Static fields are only visible on default screens"
        Me.labRemark.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labPreview
        '
        Me.labPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.labPreview.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPreview.Location = New System.Drawing.Point(0, 240)
        Me.labPreview.Name = "labPreview"
        Me.labPreview.Size = New System.Drawing.Size(445, 18)
        Me.labPreview.TabIndex = 2
        Me.labPreview.Text = "last sent"
        Me.labPreview.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panShowImage
        '
        Me.panShowImage.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panShowImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panShowImage.Controls.Add(Me.picImage)
        Me.panShowImage.Controls.Add(Me.labCombi)
        Me.panShowImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.panShowImage.Location = New System.Drawing.Point(0, 0)
        Me.panShowImage.Name = "panShowImage"
        Me.panShowImage.Size = New System.Drawing.Size(445, 240)
        Me.panShowImage.TabIndex = 1
        '
        'picImage
        '
        Me.picImage.Location = New System.Drawing.Point(6, 8)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(128, 100)
        Me.picImage.TabIndex = 0
        Me.picImage.TabStop = False
        '
        'labCombi
        '
        Me.labCombi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labCombi.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCombi.ForeColor = System.Drawing.Color.White
        Me.labCombi.Location = New System.Drawing.Point(0, 0)
        Me.labCombi.Name = "labCombi"
        Me.labCombi.Size = New System.Drawing.Size(441, 236)
        Me.labCombi.TabIndex = 1
        Me.labCombi.Text = "Labeling for rooms in combination is not possible..."
        Me.labCombi.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labHeader
        '
        Me.labHeader.BackColor = System.Drawing.Color.LightSteelBlue
        Me.labHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.labHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.labHeader.Location = New System.Drawing.Point(0, 0)
        Me.labHeader.Name = "labHeader"
        Me.labHeader.Size = New System.Drawing.Size(449, 23)
        Me.labHeader.TabIndex = 43
        Me.labHeader.Text = "Label a room"
        Me.labHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(447, 23)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 408)
        Me.Splitter1.TabIndex = 45
        Me.Splitter1.TabStop = False
        '
        'frmRoomLabeler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(449, 463)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.panRoom)
        Me.Controls.Add(Me.panAction)
        Me.Controls.Add(Me.labHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRoomLabeler"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Quick Room Labeler"
        Me.panAction.ResumeLayout(False)
        Me.panRoom.ResumeLayout(False)
        Me.panDetails.ResumeLayout(False)
        Me.panDetails.PerformLayout()
        Me.panStaticImage.ResumeLayout(False)
        Me.panStaticImagePreviev.ResumeLayout(False)
        CType(Me.picStaticImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panStaticImageFunction.ResumeLayout(False)
        Me.panShowImage.ResumeLayout(False)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panStaticImage As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents panStaticImagePreviev As System.Windows.Forms.Panel
    Friend WithEvents picStaticImage As System.Windows.Forms.PictureBox
    Friend WithEvents panStaticImageFunction As System.Windows.Forms.Panel
    Friend WithEvents btnStaticImageRemove As System.Windows.Forms.Button
    Friend WithEvents btnStaticImageLoad As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
	Friend WithEvents panRoom As System.Windows.Forms.Panel
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents btnSave As System.Windows.Forms.Button
	Friend WithEvents labHeader As System.Windows.Forms.Label
	Friend WithEvents panAction As System.Windows.Forms.Panel
    Friend WithEvents laStaticField5 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField5 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField4 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField4 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField3 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField3 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField2 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField2 As System.Windows.Forms.TextBox
    Friend WithEvents laStaticField1 As System.Windows.Forms.Label
    Friend WithEvents txtStaticField1 As System.Windows.Forms.TextBox
	Friend WithEvents btnBuild As System.Windows.Forms.Button
	Friend WithEvents panDetails As System.Windows.Forms.Panel
	Friend WithEvents labRemark As System.Windows.Forms.Label
	Friend WithEvents labPreview As System.Windows.Forms.Label
    Friend WithEvents panShowImage As System.Windows.Forms.Panel
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents labCombi As System.Windows.Forms.Label
#End Region
End Class
