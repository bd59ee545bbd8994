<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lstURLs = New System.Windows.Forms.ListView
        Me.colDomain = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.colUrl = New System.Windows.Forms.ColumnHeader
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnAddAccount = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnCheckUpdates = New System.Windows.Forms.Button
        Me.lblAbout = New System.Windows.Forms.Label
        Me.lblIP = New System.Windows.Forms.Label
        Me.chkMail = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtGmail = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtGpwd = New System.Windows.Forms.TextBox
        Me.btnSaveMail = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstURLs
        '
        Me.lstURLs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDomain, Me.colStatus, Me.colUrl})
        Me.lstURLs.FullRowSelect = True
        Me.lstURLs.Location = New System.Drawing.Point(12, 12)
        Me.lstURLs.Name = "lstURLs"
        Me.lstURLs.Size = New System.Drawing.Size(560, 180)
        Me.lstURLs.TabIndex = 0
        Me.lstURLs.UseCompatibleStateImageBehavior = False
        Me.lstURLs.View = System.Windows.Forms.View.Details
        '
        'colDomain
        '
        Me.colDomain.Text = "Domain"
        Me.colDomain.Width = 150
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 250
        '
        'colUrl
        '
        Me.colUrl.Text = "Update URL"
        Me.colUrl.Width = 150
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(12, 198)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnAddAccount
        '
        Me.btnAddAccount.Location = New System.Drawing.Point(93, 198)
        Me.btnAddAccount.Name = "btnAddAccount"
        Me.btnAddAccount.Size = New System.Drawing.Size(90, 23)
        Me.btnAddAccount.TabIndex = 2
        Me.btnAddAccount.Text = "Add Account"
        Me.btnAddAccount.UseVisualStyleBackColor = True
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(189, 198)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(75, 23)
        Me.btnRegister.TabIndex = 3
        Me.btnRegister.Text = "Register"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'btnCheckUpdates
        '
        Me.btnCheckUpdates.Location = New System.Drawing.Point(270, 198)
        Me.btnCheckUpdates.Name = "btnCheckUpdates"
        Me.btnCheckUpdates.Size = New System.Drawing.Size(120, 23)
        Me.btnCheckUpdates.TabIndex = 4
        Me.btnCheckUpdates.Text = "Check for Updates"
        Me.btnCheckUpdates.UseVisualStyleBackColor = True
        '
        'lblAbout
        '
        Me.lblAbout.AutoSize = True
        Me.lblAbout.Location = New System.Drawing.Point(12, 230)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Size = New System.Drawing.Size(0, 13)
        Me.lblAbout.TabIndex = 5
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(400, 203)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(0, 13)
        Me.lblIP.TabIndex = 6
        '
        'chkMail
        '
        Me.chkMail.AutoSize = True
        Me.chkMail.Location = New System.Drawing.Point(12, 255)
        Me.chkMail.Name = "chkMail"
        Me.chkMail.Size = New System.Drawing.Size(230, 17)
        Me.chkMail.TabIndex = 7
        Me.chkMail.Text = "E-mail me when my IP address changes"
        Me.chkMail.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 281)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Gmail:"
        '
        'txtGmail
        '
        Me.txtGmail.Location = New System.Drawing.Point(70, 278)
        Me.txtGmail.Name = "txtGmail"
        Me.txtGmail.Size = New System.Drawing.Size(180, 20)
        Me.txtGmail.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(260, 281)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Password:"
        '
        'txtGpwd
        '
        Me.txtGpwd.Location = New System.Drawing.Point(322, 278)
        Me.txtGpwd.Name = "txtGpwd"
        Me.txtGpwd.Size = New System.Drawing.Size(150, 20)
        Me.txtGpwd.TabIndex = 11
        Me.txtGpwd.UseSystemPasswordChar = True
        '
        'btnSaveMail
        '
        Me.btnSaveMail.Location = New System.Drawing.Point(497, 276)
        Me.btnSaveMail.Name = "btnSaveMail"
        Me.btnSaveMail.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveMail.TabIndex = 12
        Me.btnSaveMail.Text = "Save"
        Me.btnSaveMail.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 310)
        Me.Controls.Add(Me.btnSaveMail)
        Me.Controls.Add(Me.txtGpwd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtGmail)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkMail)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.btnCheckUpdates)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnAddAccount)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lstURLs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FDNS Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstURLs As System.Windows.Forms.ListView
    Friend WithEvents colDomain As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUrl As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnAddAccount As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnCheckUpdates As System.Windows.Forms.Button
    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents chkMail As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGmail As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGpwd As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveMail As System.Windows.Forms.Button
End Class
