Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Button3 = New System.Windows.Forms.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBox17 = New System.Windows.Forms.TextBox
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 48)
        Me.Label1.TabIndex = 300
        Me.Label1.Text = "LogClarity Database Creation Wizard 4.5"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(272, 21)
        Me.TextBox1.TabIndex = 100
        Me.TextBox1.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 304
        Me.Label3.Text = "SQL Server Address:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(680, 616)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 23)
        Me.Label4.TabIndex = 305
        Me.Label4.Text = "4. Database Name:"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(336, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(208, 16)
        Me.Label5.TabIndex = 306
        Me.Label5.Text = "Operational Database File Location:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(336, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 23)
        Me.Label6.TabIndex = 307
        Me.Label6.Text = "Operational Database Log File Location:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(680, 632)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(232, 21)
        Me.TextBox2.TabIndex = 308
        Me.TextBox2.Text = "lfEvents"
        Me.TextBox2.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(336, 128)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(232, 21)
        Me.TextBox3.TabIndex = 114
        Me.TextBox3.TabStop = False
        Me.TextBox3.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(336, 168)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(232, 21)
        Me.TextBox4.TabIndex = 115
        Me.TextBox4.TabStop = False
        Me.TextBox4.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(8, 168)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(232, 21)
        Me.TextBox5.TabIndex = 117
        Me.TextBox5.TabStop = False
        Me.TextBox5.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(8, 128)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(232, 21)
        Me.TextBox6.TabIndex = 116
        Me.TextBox6.TabStop = False
        Me.TextBox6.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(680, 432)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(232, 21)
        Me.TextBox7.TabIndex = 204
        Me.TextBox7.TabStop = False
        Me.TextBox7.Text = "lfEventsArchive"
        Me.TextBox7.Visible = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 23)
        Me.Label7.TabIndex = 313
        Me.Label7.Text = "Archive Database Log File Location:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(200, 16)
        Me.Label8.TabIndex = 312
        Me.Label8.Text = "Archive Database File Location:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(680, 416)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 23)
        Me.Label9.TabIndex = 311
        Me.Label9.Text = "7. Archive Database Name:"
        Me.Label9.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(24, 288)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(272, 40)
        Me.RadioButton1.TabIndex = 104
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "If database exists, only restore system variables."
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(24, 328)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(272, 48)
        Me.RadioButton2.TabIndex = 105
        Me.RadioButton2.Text = "Overwrite existing database.                         Caution: All existing informatio" & _
            "n in the existing database will be lost."
        Me.RadioButton2.Visible = False
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(24, 168)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(136, 21)
        Me.TextBox9.TabIndex = 101
        Me.TextBox9.Text = "sa"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 152)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 16)
        Me.Label12.TabIndex = 323
        Me.Label12.Text = "Username"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(224, 400)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 108
        Me.Button1.Text = "Exit"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(168, 168)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox11.Size = New System.Drawing.Size(128, 21)
        Me.TextBox11.TabIndex = 102
        Me.TextBox11.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(168, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 16)
        Me.Label13.TabIndex = 328
        Me.Label13.Text = "Password"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(24, 192)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(272, 56)
        Me.CheckBox1.TabIndex = 103
        Me.CheckBox1.Text = "Use Integrated Windows Authentication instead. You must be currently logged on wi" & _
            "th rights to create databases in your SQL Server.)"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(936, 560)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(136, 16)
        Me.Label14.TabIndex = 330
        Me.Label14.Text = "13. SQL Service Account:"
        Me.Label14.Visible = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(1072, 560)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 333
        Me.Label15.Text = "14. Password:"
        Me.Label15.Visible = False
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(1072, 576)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox12.Size = New System.Drawing.Size(96, 21)
        Me.TextBox12.TabIndex = 320
        Me.TextBox12.Text = "lfsa_Password"
        Me.TextBox12.Visible = False
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(936, 576)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(128, 21)
        Me.TextBox13.TabIndex = 319
        Me.TextBox13.Text = "lfsa"
        Me.TextBox13.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(136, 400)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 107
        Me.Button2.Text = "Create"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(936, 600)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(232, 48)
        Me.Label16.TabIndex = 337
        Me.Label16.Text = "This SQL service account will be created on your SQL server that only has limited " & _
            "access to it's own database."
        Me.Label16.Visible = False
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(808, 376)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox10.Size = New System.Drawing.Size(136, 21)
        Me.TextBox10.TabIndex = 202
        Me.TextBox10.TabStop = False
        Me.TextBox10.Text = ""
        Me.TextBox10.Visible = False
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(808, 352)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(136, 21)
        Me.TextBox14.TabIndex = 200
        Me.TextBox14.TabStop = False
        Me.TextBox14.Text = ""
        Me.TextBox14.Visible = False
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(672, 376)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(136, 16)
        Me.Label18.TabIndex = 341
        Me.Label18.Text = "Log Fidelity Password:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label18.Visible = False
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(664, 352)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(144, 16)
        Me.Label19.TabIndex = 342
        Me.Label19.Text = "Log Fidelity Username:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label19.Visible = False
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(960, 352)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 16)
        Me.Label20.TabIndex = 343
        Me.Label20.Text = "Configuration:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label20.Visible = False
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(960, 376)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 16)
        Me.Label21.TabIndex = 344
        Me.Label21.Text = "Make Default:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label21.Visible = False
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(1048, 352)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(16, 21)
        Me.TextBox15.TabIndex = 201
        Me.TextBox15.TabStop = False
        Me.TextBox15.Text = "1"
        Me.TextBox15.Visible = False
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(1048, 376)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(16, 16)
        Me.CheckBox2.TabIndex = 203
        Me.CheckBox2.TabStop = False
        Me.CheckBox2.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 168)
        Me.GroupBox1.TabIndex = 345
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MS SQL Database Information"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(16, 272)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 112)
        Me.GroupBox2.TabIndex = 346
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Database Creation Options"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-136, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(504, 72)
        Me.PictureBox1.TabIndex = 347
        Me.PictureBox1.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 440)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(320, 23)
        Me.ProgressBar1.TabIndex = 348
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(48, 400)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 106
        Me.Button3.Text = "Advanced"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(360, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(248, 72)
        Me.PictureBox2.TabIndex = 350
        Me.PictureBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBox17)
        Me.GroupBox3.Controls.Add(Me.TextBox16)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.TextBox18)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Location = New System.Drawing.Point(328, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(248, 376)
        Me.GroupBox3.TabIndex = 351
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Advanced Options"
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(8, 344)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(232, 21)
        Me.TextBox17.TabIndex = 121
        Me.TextBox17.TabStop = False
        Me.TextBox17.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(8, 256)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(232, 21)
        Me.TextBox16.TabIndex = 119
        Me.TextBox16.TabStop = False
        Me.TextBox16.Text = "C:\Program Files\Log Fidelity"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 240)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 23)
        Me.Label2.TabIndex = 355
        Me.Label2.Text = "Syslog Database Log File Location:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 200)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(200, 16)
        Me.Label10.TabIndex = 352
        Me.Label10.Text = "Syslog Database File Location:"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(8, 216)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(232, 21)
        Me.TextBox8.TabIndex = 118
        Me.TextBox8.TabStop = False
        Me.TextBox8.Text = "C:\Program Files\Log Fidelity"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(8, 304)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(232, 21)
        Me.TextBox18.TabIndex = 120
        Me.TextBox18.TabStop = False
        Me.TextBox18.Text = "C:\Program Files\Log Fidelity"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 288)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(184, 16)
        Me.Label22.TabIndex = 356
        Me.Label22.Text = "SQL Database File Location:"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 328)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(208, 23)
        Me.Label17.TabIndex = 359
        Me.Label17.Text = "SQL Database Log File Location:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(256, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 352
        Me.Label11.Text = "v4.5.3"
        '
        'CheckBox3
        '
        Me.CheckBox3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(400, 0)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 109
        Me.CheckBox3.TabStop = False
        Me.CheckBox3.Text = "Operational"
        '
        'CheckBox4
        '
        Me.CheckBox4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(400, 24)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 110
        Me.CheckBox4.TabStop = False
        Me.CheckBox4.Text = "Archive"
        '
        'CheckBox5
        '
        Me.CheckBox5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Location = New System.Drawing.Point(496, 0)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.TabIndex = 111
        Me.CheckBox5.TabStop = False
        Me.CheckBox5.Text = "Syslog"
        '
        'CheckBox6
        '
        Me.CheckBox6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(496, 24)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.TabIndex = 112
        Me.CheckBox6.TabStop = False
        Me.CheckBox6.Text = "SQL"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label23.Location = New System.Drawing.Point(344, 8)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(48, 16)
        Me.Label23.TabIndex = 357
        Me.Label23.Text = "Create:"
        '
        'CheckBox7
        '
        Me.CheckBox7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CheckBox7.Checked = True
        Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox7.Location = New System.Drawing.Point(400, 48)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(152, 16)
        Me.CheckBox7.TabIndex = 113
        Me.CheckBox7.TabStop = False
        Me.CheckBox7.Text = "Set Full Text Indexing"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(322, 472)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.TextBox15)
        Me.Controls.Add(Me.TextBox14)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.TextBox13)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "LogClarity Database Creation Wizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
