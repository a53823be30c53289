<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguration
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfiguration))
        Me.txtDBConnection = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.panFunction = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.labFont = New System.Windows.Forms.Label
        Me.txtThreads = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtUploadInterval = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtTimeOut = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtPingInterval = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtFailCount = New System.Windows.Forms.TextBox
        Me.chkIgnoreStatus = New System.Windows.Forms.CheckBox
        Me.chkIgnoreFTP = New System.Windows.Forms.CheckBox
        Me.chkUseProxy = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkFTPPassiveMode = New System.Windows.Forms.CheckBox
        Me.panMain = New System.Windows.Forms.Panel
        Me.panFunction.SuspendLayout()
        Me.panMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDBConnection
        '
        Me.txtDBConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBConnection.Location = New System.Drawing.Point(106, 5)
        Me.txtDBConnection.MaxLength = 400
        Me.txtDBConnection.Name = "txtDBConnection"
        Me.txtDBConnection.Size = New System.Drawing.Size(382, 20)
        Me.txtDBConnection.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Connect String"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panFunction
        '
        Me.panFunction.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFunction.Controls.Add(Me.btnCancel)
        Me.panFunction.Controls.Add(Me.btnSave)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFunction.Location = New System.Drawing.Point(0, 112)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(493, 35)
        Me.panFunction.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCancel.Location = New System.Drawing.Point(0, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 31)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Location = New System.Drawing.Point(416, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(73, 31)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'labFont
        '
        Me.labFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labFont.Location = New System.Drawing.Point(380, 34)
        Me.labFont.Name = "labFont"
        Me.labFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labFont.Size = New System.Drawing.Size(71, 13)
        Me.labFont.TabIndex = 12
        Me.labFont.Text = "max. Threads"
        Me.labFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtThreads
        '
        Me.txtThreads.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtThreads.Location = New System.Drawing.Point(457, 31)
        Me.txtThreads.MaxLength = 3
        Me.txtThreads.Name = "txtThreads"
        Me.txtThreads.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreads.Size = New System.Drawing.Size(31, 20)
        Me.txtThreads.TabIndex = 1
        Me.txtThreads.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(188, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 21)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Time out"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUploadInterval
        '
        Me.txtUploadInterval.Location = New System.Drawing.Point(106, 30)
        Me.txtUploadInterval.MaxLength = 3
        Me.txtUploadInterval.Name = "txtUploadInterval"
        Me.txtUploadInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUploadInterval.Size = New System.Drawing.Size(31, 20)
        Me.txtUploadInterval.TabIndex = 13
        Me.txtUploadInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(88, 21)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Upload Interval"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTimeOut
        '
        Me.txtTimeOut.Location = New System.Drawing.Point(265, 30)
        Me.txtTimeOut.MaxLength = 3
        Me.txtTimeOut.Name = "txtTimeOut"
        Me.txtTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTimeOut.Size = New System.Drawing.Size(31, 20)
        Me.txtTimeOut.TabIndex = 15
        Me.txtTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(143, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(39, 21)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "sec"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(302, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(43, 21)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "sec"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(143, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(39, 21)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "sec"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(88, 21)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Ping Interval"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPingInterval
        '
        Me.txtPingInterval.Location = New System.Drawing.Point(106, 55)
        Me.txtPingInterval.MaxLength = 3
        Me.txtPingInterval.Name = "txtPingInterval"
        Me.txtPingInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPingInterval.Size = New System.Drawing.Size(31, 20)
        Me.txtPingInterval.TabIndex = 19
        Me.txtPingInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(188, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(69, 21)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Fail count"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFailCount
        '
        Me.txtFailCount.Location = New System.Drawing.Point(265, 55)
        Me.txtFailCount.MaxLength = 3
        Me.txtFailCount.Name = "txtFailCount"
        Me.txtFailCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFailCount.Size = New System.Drawing.Size(31, 20)
        Me.txtFailCount.TabIndex = 22
        Me.txtFailCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkIgnoreStatus
        '
        Me.chkIgnoreStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIgnoreStatus.AutoSize = True
        Me.chkIgnoreStatus.Location = New System.Drawing.Point(401, 58)
        Me.chkIgnoreStatus.Name = "chkIgnoreStatus"
        Me.chkIgnoreStatus.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkIgnoreStatus.Size = New System.Drawing.Size(87, 17)
        Me.chkIgnoreStatus.TabIndex = 24
        Me.chkIgnoreStatus.Text = "Ignore status"
        Me.chkIgnoreStatus.UseVisualStyleBackColor = True
        '
        'chkIgnoreFTP
        '
        Me.chkIgnoreFTP.AutoSize = True
        Me.chkIgnoreFTP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkIgnoreFTP.Location = New System.Drawing.Point(205, 88)
        Me.chkIgnoreFTP.Name = "chkIgnoreFTP"
        Me.chkIgnoreFTP.Size = New System.Drawing.Size(121, 17)
        Me.chkIgnoreFTP.TabIndex = 25
        Me.chkIgnoreFTP.Text = "... execute FTP jobs"
        Me.chkIgnoreFTP.UseVisualStyleBackColor = True
        '
        'chkUseProxy
        '
        Me.chkUseProxy.AutoSize = True
        Me.chkUseProxy.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkUseProxy.Location = New System.Drawing.Point(106, 88)
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.Size = New System.Drawing.Size(80, 17)
        Me.chkUseProxy.TabIndex = 26
        Me.chkUseProxy.Text = "use a proxy"
        Me.chkUseProxy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 85)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(88, 21)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "Do not ..."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkFTPPassiveMode
        '
        Me.chkFTPPassiveMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFTPPassiveMode.AutoSize = True
        Me.chkFTPPassiveMode.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFTPPassiveMode.Location = New System.Drawing.Point(342, 88)
        Me.chkFTPPassiveMode.Name = "chkFTPPassiveMode"
        Me.chkFTPPassiveMode.Size = New System.Drawing.Size(146, 17)
        Me.chkFTPPassiveMode.TabIndex = 28
        Me.chkFTPPassiveMode.Text = "... use FTP passive mode"
        Me.chkFTPPassiveMode.UseVisualStyleBackColor = True
        '
        'panMain
        '
        Me.panMain.Controls.Add(Me.txtDBConnection)
        Me.panMain.Controls.Add(Me.chkFTPPassiveMode)
        Me.panMain.Controls.Add(Me.Label1)
        Me.panMain.Controls.Add(Me.Label9)
        Me.panMain.Controls.Add(Me.txtThreads)
        Me.panMain.Controls.Add(Me.chkUseProxy)
        Me.panMain.Controls.Add(Me.labFont)
        Me.panMain.Controls.Add(Me.chkIgnoreFTP)
        Me.panMain.Controls.Add(Me.txtUploadInterval)
        Me.panMain.Controls.Add(Me.chkIgnoreStatus)
        Me.panMain.Controls.Add(Me.Label2)
        Me.panMain.Controls.Add(Me.Label8)
        Me.panMain.Controls.Add(Me.txtTimeOut)
        Me.panMain.Controls.Add(Me.txtFailCount)
        Me.panMain.Controls.Add(Me.Label3)
        Me.panMain.Controls.Add(Me.Label6)
        Me.panMain.Controls.Add(Me.Label4)
        Me.panMain.Controls.Add(Me.Label7)
        Me.panMain.Controls.Add(Me.Label5)
        Me.panMain.Controls.Add(Me.txtPingInterval)
        Me.panMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMain.Location = New System.Drawing.Point(0, 0)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(493, 112)
        Me.panMain.TabIndex = 29
        '
        'frmConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 147)
        Me.ControlBox = False
        Me.Controls.Add(Me.panMain)
        Me.Controls.Add(Me.panFunction)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfiguration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "viewMAX Connector Configuration"
        Me.panFunction.ResumeLayout(False)
        Me.panMain.ResumeLayout(False)
        Me.panMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDBConnection As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panFunction As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labFont As System.Windows.Forms.Label
    Friend WithEvents txtThreads As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUploadInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPingInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFailCount As System.Windows.Forms.TextBox
    Friend WithEvents chkIgnoreStatus As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreFTP As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkFTPPassiveMode As System.Windows.Forms.CheckBox
    Friend WithEvents panMain As System.Windows.Forms.Panel
End Class
