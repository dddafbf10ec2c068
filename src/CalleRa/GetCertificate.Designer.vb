Imports System.Net.Mail
Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetCertificate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GetCertificate))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.txtRound = New System.Windows.Forms.TextBox()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.LList = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnBrowseForCerfile = New System.Windows.Forms.Button()
        Me.txtCerFile = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPeriod = New System.Windows.Forms.TextBox()
        Me.btnSendErrorLog = New System.Windows.Forms.Button()
        Me.btnCheckWrite = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtStartHour = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEndHour = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label3.Location = New System.Drawing.Point(302, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "ססמא לכרטיס"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(111, 85)
        Me.txtPassword.MaxLength = 12
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(185, 23)
        Me.txtPassword.TabIndex = 11
        Me.txtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label2.Location = New System.Drawing.Point(302, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "מספר זהות"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtUserID.Location = New System.Drawing.Point(111, 43)
        Me.txtUserID.MaxLength = 10
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(185, 23)
        Me.txtUserID.TabIndex = 9
        Me.txtUserID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(76, 58)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(29, 35)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.Location = New System.Drawing.Point(116, 354)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 28)
        Me.btnSave.TabIndex = 30
        Me.btnSave.Text = "שמור נתונים"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnTest
        '
        Me.btnTest.BackColor = System.Drawing.Color.White
        Me.btnTest.ForeColor = System.Drawing.Color.Red
        Me.btnTest.Image = CType(resources.GetObject("btnTest.Image"), System.Drawing.Image)
        Me.btnTest.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTest.Location = New System.Drawing.Point(12, 354)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(98, 28)
        Me.btnTest.TabIndex = 31
        Me.btnTest.Text = "בדוק נתונים"
        Me.btnTest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTest.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label1.Location = New System.Drawing.Point(302, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 16)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "בחירת ההרשאה"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Enabled = False
        Me.txtSerialNumber.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtSerialNumber.Location = New System.Drawing.Point(47, 130)
        Me.txtSerialNumber.MaxLength = 12
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(249, 23)
        Me.txtSerialNumber.TabIndex = 33
        Me.txtSerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRound
        '
        Me.txtRound.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtRound.Location = New System.Drawing.Point(12, 130)
        Me.txtRound.MaxLength = 12
        Me.txtRound.Name = "txtRound"
        Me.txtRound.Size = New System.Drawing.Size(29, 23)
        Me.txtRound.TabIndex = 34
        Me.txtRound.Text = "1"
        Me.txtRound.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDir
        '
        Me.txtDir.Enabled = False
        Me.txtDir.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtDir.Location = New System.Drawing.Point(47, 177)
        Me.txtDir.MaxLength = 12
        Me.txtDir.Name = "txtDir"
        Me.txtDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDir.Size = New System.Drawing.Size(249, 23)
        Me.txtDir.TabIndex = 36
        '
        'LList
        '
        Me.LList.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LList.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LList.Location = New System.Drawing.Point(293, 184)
        Me.LList.Name = "LList"
        Me.LList.Size = New System.Drawing.Size(142, 16)
        Me.LList.TabIndex = 35
        Me.LList.Text = "ספריה ליבוא רשימות"
        Me.LList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(12, 177)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(33, 23)
        Me.btnBrowse.TabIndex = 37
        Me.btnBrowse.Text = "- - - "
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnBrowseForCerfile
        '
        Me.btnBrowseForCerfile.Location = New System.Drawing.Point(12, 227)
        Me.btnBrowseForCerfile.Name = "btnBrowseForCerfile"
        Me.btnBrowseForCerfile.Size = New System.Drawing.Size(33, 23)
        Me.btnBrowseForCerfile.TabIndex = 40
        Me.btnBrowseForCerfile.Text = "- - - "
        Me.btnBrowseForCerfile.UseVisualStyleBackColor = True
        '
        'txtCerFile
        '
        Me.txtCerFile.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtCerFile.Location = New System.Drawing.Point(47, 227)
        Me.txtCerFile.MaxLength = 12
        Me.txtCerFile.Name = "txtCerFile"
        Me.txtCerFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCerFile.Size = New System.Drawing.Size(249, 23)
        Me.txtCerFile.TabIndex = 39
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label4.Location = New System.Drawing.Point(293, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 16)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "קובץ רשיון לכרטיס"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label5.Location = New System.Drawing.Point(300, 279)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 16)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "מחזוריות בדקות"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPeriod
        '
        Me.txtPeriod.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtPeriod.Location = New System.Drawing.Point(246, 276)
        Me.txtPeriod.MaxLength = 10
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(48, 23)
        Me.txtPeriod.TabIndex = 41
        Me.txtPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSendErrorLog
        '
        Me.btnSendErrorLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSendErrorLog.ForeColor = System.Drawing.Color.Blue
        Me.btnSendErrorLog.Image = CType(resources.GetObject("btnSendErrorLog.Image"), System.Drawing.Image)
        Me.btnSendErrorLog.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSendErrorLog.Location = New System.Drawing.Point(332, 354)
        Me.btnSendErrorLog.Name = "btnSendErrorLog"
        Me.btnSendErrorLog.Size = New System.Drawing.Size(98, 28)
        Me.btnSendErrorLog.TabIndex = 44
        Me.btnSendErrorLog.Text = "שלח שגיאות"
        Me.btnSendErrorLog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendErrorLog.UseVisualStyleBackColor = False
        '
        'btnCheckWrite
        '
        Me.btnCheckWrite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnCheckWrite.ForeColor = System.Drawing.Color.Blue
        Me.btnCheckWrite.Image = CType(resources.GetObject("btnCheckWrite.Image"), System.Drawing.Image)
        Me.btnCheckWrite.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCheckWrite.Location = New System.Drawing.Point(228, 354)
        Me.btnCheckWrite.Name = "btnCheckWrite"
        Me.btnCheckWrite.Size = New System.Drawing.Size(98, 28)
        Me.btnCheckWrite.TabIndex = 45
        Me.btnCheckWrite.Text = "הרשאות ?"
        Me.btnCheckWrite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCheckWrite.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label6.Location = New System.Drawing.Point(162, 279)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 16)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "החל משעה"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStartHour
        '
        Me.txtStartHour.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtStartHour.Location = New System.Drawing.Point(116, 276)
        Me.txtStartHour.MaxLength = 10
        Me.txtStartHour.Name = "txtStartHour"
        Me.txtStartHour.Size = New System.Drawing.Size(45, 23)
        Me.txtStartHour.TabIndex = 46
        Me.txtStartHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label7.Location = New System.Drawing.Point(162, 314)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 16)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "עד שעה"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEndHour
        '
        Me.txtEndHour.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtEndHour.Location = New System.Drawing.Point(116, 311)
        Me.txtEndHour.MaxLength = 10
        Me.txtEndHour.Name = "txtEndHour"
        Me.txtEndHour.Size = New System.Drawing.Size(45, 23)
        Me.txtEndHour.TabIndex = 48
        Me.txtEndHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("David", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label8.Location = New System.Drawing.Point(12, 299)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 50
        Me.Label8.Text = "0-24 עשרוני"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GetCertificate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 394)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtEndHour)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtStartHour)
        Me.Controls.Add(Me.btnCheckWrite)
        Me.Controls.Add(Me.btnSendErrorLog)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtPeriod)
        Me.Controls.Add(Me.btnBrowseForCerfile)
        Me.Controls.Add(Me.txtCerFile)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtDir)
        Me.Controls.Add(Me.LList)
        Me.Controls.Add(Me.txtRound)
        Me.Controls.Add(Me.txtSerialNumber)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GetCertificate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "קליטת פרטי כרטיס חכם"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtRound As System.Windows.Forms.TextBox
    Friend WithEvents txtDir As System.Windows.Forms.TextBox
    Friend WithEvents LList As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnBrowseForCerfile As System.Windows.Forms.Button
    Friend WithEvents txtCerFile As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPeriod As System.Windows.Forms.TextBox
    Friend WithEvents btnSendErrorLog As System.Windows.Forms.Button
    Friend WithEvents btnCheckWrite As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtStartHour As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEndHour As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
End Namespace
