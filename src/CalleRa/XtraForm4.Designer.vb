Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class XtraForm4
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XtraForm4))
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CboGroupType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtNewNum = New System.Windows.Forms.TextBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.TxtOldNum = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CboTikType = New System.Windows.Forms.ComboBox()
        Me.CboOldCourt = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSaveNewTikNum = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radOpen = New System.Windows.Forms.RadioButton()
        Me.radClose = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(525, 30)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(89, 17)
        Me.RadioButton1.TabIndex = 30
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "שיטה חדשה"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.Location = New System.Drawing.Point(510, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "שנה-חודש-מספר"
        '
        'CboGroupType
        '
        Me.CboGroupType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CboGroupType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGroupType.FormattingEnabled = True
        Me.CboGroupType.Location = New System.Drawing.Point(394, 64)
        Me.CboGroupType.Name = "CboGroupType"
        Me.CboGroupType.Size = New System.Drawing.Size(150, 21)
        Me.CboGroupType.TabIndex = 28
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.Location = New System.Drawing.Point(549, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "סיווג התיק"
        '
        'TxtNewNum
        '
        Me.TxtNewNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TxtNewNum.Location = New System.Drawing.Point(394, 94)
        Me.TxtNewNum.Name = "TxtNewNum"
        Me.TxtNewNum.Size = New System.Drawing.Size(111, 21)
        Me.TxtNewNum.TabIndex = 26
        Me.TxtNewNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RadioButton2
        '
        Me.RadioButton2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(218, 30)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(80, 17)
        Me.RadioButton2.TabIndex = 38
        Me.RadioButton2.Text = "שיטה ישנה"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'TxtOldNum
        '
        Me.TxtOldNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TxtOldNum.Location = New System.Drawing.Point(139, 126)
        Me.TxtOldNum.Name = "TxtOldNum"
        Me.TxtOldNum.Size = New System.Drawing.Size(94, 21)
        Me.TxtOldNum.TabIndex = 37
        Me.TxtOldNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label8.Location = New System.Drawing.Point(233, 129)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "שנה-מספר"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.Location = New System.Drawing.Point(263, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "סיווג"
        '
        'CboTikType
        '
        Me.CboTikType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CboTikType.FormattingEnabled = True
        Me.CboTikType.Location = New System.Drawing.Point(39, 96)
        Me.CboTikType.Name = "CboTikType"
        Me.CboTikType.Size = New System.Drawing.Size(194, 21)
        Me.CboTikType.TabIndex = 34
        '
        'CboOldCourt
        '
        Me.CboOldCourt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CboOldCourt.FormattingEnabled = True
        Me.CboOldCourt.Location = New System.Drawing.Point(39, 66)
        Me.CboOldCourt.Name = "CboOldCourt"
        Me.CboOldCourt.Size = New System.Drawing.Size(194, 21)
        Me.CboOldCourt.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.Location = New System.Drawing.Point(226, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "בימ""ש ישן"
        '
        'btnSaveNewTikNum
        '
        Me.btnSaveNewTikNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSaveNewTikNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSaveNewTikNum.ForeColor = System.Drawing.Color.Blue
        Me.btnSaveNewTikNum.Image = CType(resources.GetObject("btnSaveNewTikNum.Image"), System.Drawing.Image)
        Me.btnSaveNewTikNum.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveNewTikNum.Location = New System.Drawing.Point(113, 210)
        Me.btnSaveNewTikNum.Name = "btnSaveNewTikNum"
        Me.btnSaveNewTikNum.Size = New System.Drawing.Size(458, 31)
        Me.btnSaveNewTikNum.TabIndex = 31
        Me.btnSaveNewTikNum.Text = "אשר הוספת תיק חדש"
        Me.btnSaveNewTikNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSaveNewTikNum.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveNewTikNum.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radClose)
        Me.GroupBox1.Controls.Add(Me.radOpen)
        Me.GroupBox1.Location = New System.Drawing.Point(139, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(366, 46)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "סטטוס התיק"
        '
        'radOpen
        '
        Me.radOpen.Checked = True
        Me.radOpen.Location = New System.Drawing.Point(213, 23)
        Me.radOpen.Name = "radOpen"
        Me.radOpen.Size = New System.Drawing.Size(120, 17)
        Me.radOpen.TabIndex = 0
        Me.radOpen.TabStop = True
        Me.radOpen.Text = "סטטוס פתוח"
        Me.radOpen.UseVisualStyleBackColor = True
        '
        'radClose
        '
        Me.radClose.Location = New System.Drawing.Point(49, 23)
        Me.radClose.Name = "radClose"
        Me.radClose.Size = New System.Drawing.Size(120, 17)
        Me.radClose.TabIndex = 1
        Me.radClose.Text = "סטטוס סגור"
        Me.radClose.UseVisualStyleBackColor = True
        '
        'XtraForm4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(654, 248)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.TxtOldNum)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CboTikType)
        Me.Controls.Add(Me.CboOldCourt)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSaveNewTikNum)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.CboGroupType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtNewNum)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(670, 280)
        Me.MinimumSize = New System.Drawing.Size(656, 273)
        Me.Name = "XtraForm4"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "הוספת תיק למערכת"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton1 As Windows.Forms.RadioButton
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents CboGroupType As Windows.Forms.ComboBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents TxtNewNum As Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As Windows.Forms.RadioButton
    Friend WithEvents TxtOldNum As Windows.Forms.TextBox
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents CboTikType As Windows.Forms.ComboBox
    Friend WithEvents CboOldCourt As Windows.Forms.ComboBox
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents btnSaveNewTikNum As Windows.Forms.Button
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents radClose As Windows.Forms.RadioButton
    Friend WithEvents radOpen As Windows.Forms.RadioButton
End Class
End Namespace
