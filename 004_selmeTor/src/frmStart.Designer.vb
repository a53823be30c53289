<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Friend WithEvents ApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents Copyright As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.ApplicationTitle = New System.Windows.Forms.Label
        Me.Version = New System.Windows.Forms.Label
        Me.Copyright = New System.Windows.Forms.Label
        Me.txtUpdate = New System.Windows.Forms.TextBox
        Me.picMain = New System.Windows.Forms.PictureBox
        Me.timWaiting = New System.Windows.Forms.Timer(Me.components)
        Me.panInput = New System.Windows.Forms.Panel
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.labUser = New System.Windows.Forms.Label
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.labDatabase = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.labServer = New System.Windows.Forms.Label
        Me.labPassword = New System.Windows.Forms.Label
        Me.btnCheckDB = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'ApplicationTitle
        '
        Me.ApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationTitle.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationTitle.Location = New System.Drawing.Point(282, 16)
        Me.ApplicationTitle.Name = "ApplicationTitle"
        Me.ApplicationTitle.Size = New System.Drawing.Size(384, 73)
        Me.ApplicationTitle.TabIndex = 0
        Me.ApplicationTitle.Text = "Application Title"
        Me.ApplicationTitle.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Version
        '
        Me.Version.BackColor = System.Drawing.Color.White
        Me.Version.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Version.Location = New System.Drawing.Point(283, 99)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(383, 20)
        Me.Version.TabIndex = 1
        Me.Version.Text = "Version {0}.{1:00}"
        '
        'Copyright
        '
        Me.Copyright.BackColor = System.Drawing.Color.Transparent
        Me.Copyright.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Copyright.Location = New System.Drawing.Point(283, 119)
        Me.Copyright.Name = "Copyright"
        Me.Copyright.Size = New System.Drawing.Size(383, 35)
        Me.Copyright.TabIndex = 2
        Me.Copyright.Text = "Copyright"
        '
        'txtUpdate
        '
        Me.txtUpdate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUpdate.Cursor = System.Windows.Forms.Cursors.No
        Me.txtUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpdate.ForeColor = System.Drawing.Color.Gray
        Me.txtUpdate.Location = New System.Drawing.Point(287, 153)
        Me.txtUpdate.Margin = New System.Windows.Forms.Padding(10)
        Me.txtUpdate.Multiline = True
        Me.txtUpdate.Name = "txtUpdate"
        Me.txtUpdate.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtUpdate.Size = New System.Drawing.Size(403, 172)
        Me.txtUpdate.TabIndex = 2
        Me.txtUpdate.TabStop = False
        '
        'picMain
        '
        Me.picMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picMain.BackColor = System.Drawing.SystemColors.Window
        Me.picMain.Image = CType(resources.GetObject("picMain.Image"), System.Drawing.Image)
        Me.picMain.Location = New System.Drawing.Point(1, 148)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(477, 296)
        Me.picMain.TabIndex = 5
        Me.picMain.TabStop = False
        '
        'timWaiting
        '
        Me.timWaiting.Interval = 1000
        '
        'panInput
        '
        Me.panInput.Controls.Add(Me.txtPassword)
        Me.panInput.Controls.Add(Me.txtUser)
        Me.panInput.Controls.Add(Me.labUser)
        Me.panInput.Controls.Add(Me.txtDatabase)
        Me.panInput.Controls.Add(Me.labDatabase)
        Me.panInput.Controls.Add(Me.txtServer)
        Me.panInput.Controls.Add(Me.labServer)
        Me.panInput.Controls.Add(Me.labPassword)
        Me.panInput.Controls.Add(Me.btnCheckDB)
        Me.panInput.Controls.Add(Me.btnExit)
        Me.panInput.Location = New System.Drawing.Point(269, 330)
        Me.panInput.Name = "panInput"
        Me.panInput.Size = New System.Drawing.Size(426, 113)
        Me.panInput.TabIndex = 18
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(120, 80)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(219, 23)
        Me.txtPassword.TabIndex = 5
        '
        'txtUser
        '
        Me.txtUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUser.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUser.Location = New System.Drawing.Point(120, 56)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(219, 23)
        Me.txtUser.TabIndex = 4
        '
        'labUser
        '
        Me.labUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labUser.AutoSize = True
        Me.labUser.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labUser.Location = New System.Drawing.Point(18, 60)
        Me.labUser.Name = "labUser"
        Me.labUser.Size = New System.Drawing.Size(35, 17)
        Me.labUser.TabIndex = 25
        Me.labUser.Text = "User"
        '
        'txtDatabase
        '
        Me.txtDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabase.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDatabase.Location = New System.Drawing.Point(120, 32)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(219, 23)
        Me.txtDatabase.TabIndex = 3
        '
        'labDatabase
        '
        Me.labDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDatabase.AutoSize = True
        Me.labDatabase.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDatabase.Location = New System.Drawing.Point(18, 36)
        Me.labDatabase.Name = "labDatabase"
        Me.labDatabase.Size = New System.Drawing.Size(63, 17)
        Me.labDatabase.TabIndex = 23
        Me.labDatabase.Text = "Database"
        '
        'txtServer
        '
        Me.txtServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServer.Location = New System.Drawing.Point(120, 8)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(219, 23)
        Me.txtServer.TabIndex = 1
        '
        'labServer
        '
        Me.labServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labServer.AutoSize = True
        Me.labServer.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServer.Location = New System.Drawing.Point(18, 12)
        Me.labServer.Name = "labServer"
        Me.labServer.Size = New System.Drawing.Size(45, 17)
        Me.labServer.TabIndex = 21
        Me.labServer.Text = "Server"
        '
        'labPassword
        '
        Me.labPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labPassword.AutoSize = True
        Me.labPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPassword.Location = New System.Drawing.Point(18, 84)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.Size = New System.Drawing.Size(64, 17)
        Me.labPassword.TabIndex = 21
        Me.labPassword.Text = "Password"
        '
        'btnCheckDB
        '
        Me.btnCheckDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckDB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCheckDB.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckDB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCheckDB.Location = New System.Drawing.Point(345, 8)
        Me.btnCheckDB.Name = "btnCheckDB"
        Me.btnCheckDB.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckDB.TabIndex = 2
        Me.btnCheckDB.Text = "Check"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnExit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExit.Location = New System.Drawing.Point(345, 80)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "E&xit"
        '
        'frmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(702, 446)
        Me.ControlBox = False
        Me.Controls.Add(Me.panInput)
        Me.Controls.Add(Me.Copyright)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.ApplicationTitle)
        Me.Controls.Add(Me.txtUpdate)
        Me.Controls.Add(Me.picMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panInput.ResumeLayout(False)
        Me.panInput.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtUpdate As System.Windows.Forms.TextBox
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents timWaiting As System.Windows.Forms.Timer
    Friend WithEvents panInput As System.Windows.Forms.Panel
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents btnCheckDB As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents labUser As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents labDatabase As System.Windows.Forms.Label
    Friend WithEvents labServer As System.Windows.Forms.Label
    Friend WithEvents labPassword As System.Windows.Forms.Label

End Class
