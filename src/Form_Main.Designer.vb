<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.PictureBox_SEO = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListView_PING = New System.Windows.Forms.ListView
        Me.ColumnHeader_ID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Site = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Type = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader_Status = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox_URL = New System.Windows.Forms.TextBox
        Me.Button_Submit = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label_DB_Totals2 = New System.Windows.Forms.Label
        Me.Button_Update_DB = New System.Windows.Forms.Button
        Me.Label_DB_Update = New System.Windows.Forms.Label
        Me.Label_DB_Totals = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button_Update_Software = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label_License_Expire = New System.Windows.Forms.Label
        Me.Label_License_Name = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox_Sponsor = New System.Windows.Forms.GroupBox
        Me.Label_Sponsor = New System.Windows.Forms.Label
        Me.Timer_Close = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Update = New System.Windows.Forms.Timer(Me.components)
        Me.WebBrowser_Stats = New System.Windows.Forms.WebBrowser
        Me.GroupBox_Wait = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label_About = New System.Windows.Forms.Label
        Me.CMS_Debug = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_DB = New System.Windows.Forms.ToolStripMenuItem
        Me.Label_Status = New System.Windows.Forms.Label
        Me.Button_Abort = New System.Windows.Forms.Button
        Me.Button_BUY = New System.Windows.Forms.Button
        CType(Me.PictureBox_SEO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox_Sponsor.SuspendLayout()
        Me.GroupBox_Wait.SuspendLayout()
        Me.CMS_Debug.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox_SEO
        '
        Me.PictureBox_SEO.Image = CType(resources.GetObject("PictureBox_SEO.Image"), System.Drawing.Image)
        Me.PictureBox_SEO.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox_SEO.Name = "PictureBox_SEO"
        Me.PictureBox_SEO.Size = New System.Drawing.Size(130, 45)
        Me.PictureBox_SEO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_SEO.TabIndex = 0
        Me.PictureBox_SEO.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(155, 9)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(504, 60)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(667, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 29)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "v1.10"
        '
        'ListView_PING
        '
        Me.ListView_PING.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_ID, Me.ColumnHeader_Site, Me.ColumnHeader_Type, Me.ColumnHeader_Status})
        Me.ListView_PING.Location = New System.Drawing.Point(6, 99)
        Me.ListView_PING.Name = "ListView_PING"
        Me.ListView_PING.Size = New System.Drawing.Size(772, 268)
        Me.ListView_PING.TabIndex = 3
        Me.ListView_PING.UseCompatibleStateImageBehavior = False
        Me.ListView_PING.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader_ID
        '
        Me.ColumnHeader_ID.Text = "#"
        '
        'ColumnHeader_Site
        '
        Me.ColumnHeader_Site.Text = "Site"
        Me.ColumnHeader_Site.Width = 357
        '
        'ColumnHeader_Type
        '
        Me.ColumnHeader_Type.Text = "Type"
        Me.ColumnHeader_Type.Width = 192
        '
        'ColumnHeader_Status
        '
        Me.ColumnHeader_Status.Text = "Status"
        Me.ColumnHeader_Status.Width = 126
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(9, 400)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(167, 22)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Site URL to submit"
        '
        'TextBox_URL
        '
        Me.TextBox_URL.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_URL.Location = New System.Drawing.Point(182, 396)
        Me.TextBox_URL.Name = "TextBox_URL"
        Me.TextBox_URL.Size = New System.Drawing.Size(473, 29)
        Me.TextBox_URL.TabIndex = 5
        '
        'Button_Submit
        '
        Me.Button_Submit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Submit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Submit.Location = New System.Drawing.Point(661, 396)
        Me.Button_Submit.Name = "Button_Submit"
        Me.Button_Submit.Size = New System.Drawing.Size(117, 29)
        Me.Button_Submit.TabIndex = 6
        Me.Button_Submit.Text = "SUBMIT"
        Me.Button_Submit.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label_DB_Totals2)
        Me.GroupBox1.Controls.Add(Me.Button_Update_DB)
        Me.GroupBox1.Controls.Add(Me.Label_DB_Update)
        Me.GroupBox1.Controls.Add(Me.Label_DB_Totals)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 427)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(340, 92)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'Label_DB_Totals2
        '
        Me.Label_DB_Totals2.AutoSize = True
        Me.Label_DB_Totals2.BackColor = System.Drawing.Color.Transparent
        Me.Label_DB_Totals2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DB_Totals2.ForeColor = System.Drawing.Color.Black
        Me.Label_DB_Totals2.Location = New System.Drawing.Point(6, 65)
        Me.Label_DB_Totals2.Name = "Label_DB_Totals2"
        Me.Label_DB_Totals2.Size = New System.Drawing.Size(202, 16)
        Me.Label_DB_Totals2.TabIndex = 11
        Me.Label_DB_Totals2.Text = "Social media / bookmarking [130]"
        '
        'Button_Update_DB
        '
        Me.Button_Update_DB.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Update_DB.Location = New System.Drawing.Point(249, 13)
        Me.Button_Update_DB.Name = "Button_Update_DB"
        Me.Button_Update_DB.Size = New System.Drawing.Size(85, 23)
        Me.Button_Update_DB.TabIndex = 10
        Me.Button_Update_DB.Text = "Update DB"
        Me.Button_Update_DB.UseVisualStyleBackColor = True
        '
        'Label_DB_Update
        '
        Me.Label_DB_Update.AutoSize = True
        Me.Label_DB_Update.BackColor = System.Drawing.Color.Transparent
        Me.Label_DB_Update.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DB_Update.ForeColor = System.Drawing.Color.Black
        Me.Label_DB_Update.Location = New System.Drawing.Point(110, 14)
        Me.Label_DB_Update.Name = "Label_DB_Update"
        Me.Label_DB_Update.Size = New System.Drawing.Size(133, 18)
        Me.Label_DB_Update.TabIndex = 9
        Me.Label_DB_Update.Text = "v0.1 (2014-06-04)"
        '
        'Label_DB_Totals
        '
        Me.Label_DB_Totals.AutoSize = True
        Me.Label_DB_Totals.BackColor = System.Drawing.Color.Transparent
        Me.Label_DB_Totals.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DB_Totals.ForeColor = System.Drawing.Color.Black
        Me.Label_DB_Totals.Location = New System.Drawing.Point(6, 43)
        Me.Label_DB_Totals.Name = "Label_DB_Totals"
        Me.Label_DB_Totals.Size = New System.Drawing.Size(246, 16)
        Me.Label_DB_Totals.TabIndex = 7
        Me.Label_DB_Totals.Text = "Websites [2356]     Search engines [123]"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(6, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 18)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Sites list DB:"
        '
        'Button_Update_Software
        '
        Me.Button_Update_Software.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Update_Software.Location = New System.Drawing.Point(661, 73)
        Me.Button_Update_Software.Name = "Button_Update_Software"
        Me.Button_Update_Software.Size = New System.Drawing.Size(117, 23)
        Me.Button_Update_Software.TabIndex = 8
        Me.Button_Update_Software.Text = "Check for updates"
        Me.Button_Update_Software.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button_BUY)
        Me.GroupBox2.Controls.Add(Me.Label_License_Expire)
        Me.GroupBox2.Controls.Add(Me.Label_License_Name)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(363, 427)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(415, 92)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'Label_License_Expire
        '
        Me.Label_License_Expire.AutoSize = True
        Me.Label_License_Expire.BackColor = System.Drawing.Color.Transparent
        Me.Label_License_Expire.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_License_Expire.ForeColor = System.Drawing.Color.Navy
        Me.Label_License_Expire.Location = New System.Drawing.Point(147, 65)
        Me.Label_License_Expire.Name = "Label_License_Expire"
        Me.Label_License_Expire.Size = New System.Drawing.Size(90, 18)
        Me.Label_License_Expire.TabIndex = 10
        Me.Label_License_Expire.Text = "2014-09-04"
        '
        'Label_License_Name
        '
        Me.Label_License_Name.AutoSize = True
        Me.Label_License_Name.BackColor = System.Drawing.Color.Transparent
        Me.Label_License_Name.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_License_Name.ForeColor = System.Drawing.Color.Navy
        Me.Label_License_Name.Location = New System.Drawing.Point(6, 39)
        Me.Label_License_Name.Name = "Label_License_Name"
        Me.Label_License_Name.Size = New System.Drawing.Size(264, 18)
        Me.Label_License_Name.TabIndex = 7
        Me.Label_License_Name.Text = "[DEMO VERSION DEMO VERSION]"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(6, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 18)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "License expire on:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(6, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 18)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Software licensed to:"
        '
        'GroupBox_Sponsor
        '
        Me.GroupBox_Sponsor.Controls.Add(Me.Label_Sponsor)
        Me.GroupBox_Sponsor.Location = New System.Drawing.Point(6, 525)
        Me.GroupBox_Sponsor.Name = "GroupBox_Sponsor"
        Me.GroupBox_Sponsor.Size = New System.Drawing.Size(772, 71)
        Me.GroupBox_Sponsor.TabIndex = 9
        Me.GroupBox_Sponsor.TabStop = False
        Me.GroupBox_Sponsor.Text = "SPONSORED BY www.bravelio.net"
        '
        'Label_Sponsor
        '
        Me.Label_Sponsor.BackColor = System.Drawing.Color.Transparent
        Me.Label_Sponsor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label_Sponsor.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Sponsor.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label_Sponsor.Location = New System.Drawing.Point(6, 16)
        Me.Label_Sponsor.Name = "Label_Sponsor"
        Me.Label_Sponsor.Size = New System.Drawing.Size(760, 49)
        Me.Label_Sponsor.TabIndex = 7
        Me.Label_Sponsor.Text = "Buy Facebook likes, Twitter followers and Instagram followers!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ">>> CLICK HERE TO VISIT BRAVELIO.NET " & _
            "<<<"
        Me.Label_Sponsor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer_Close
        '
        Me.Timer_Close.Interval = 10000
        '
        'Timer_Update
        '
        Me.Timer_Update.Interval = 30000
        '
        'WebBrowser_Stats
        '
        Me.WebBrowser_Stats.Location = New System.Drawing.Point(704, 9)
        Me.WebBrowser_Stats.Margin = New System.Windows.Forms.Padding(0)
        Me.WebBrowser_Stats.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_Stats.Name = "WebBrowser_Stats"
        Me.WebBrowser_Stats.ScriptErrorsSuppressed = True
        Me.WebBrowser_Stats.ScrollBarsEnabled = False
        Me.WebBrowser_Stats.Size = New System.Drawing.Size(48, 21)
        Me.WebBrowser_Stats.TabIndex = 107
        Me.WebBrowser_Stats.Visible = False
        '
        'GroupBox_Wait
        '
        Me.GroupBox_Wait.Controls.Add(Me.Label12)
        Me.GroupBox_Wait.Location = New System.Drawing.Point(83, 133)
        Me.GroupBox_Wait.Name = "GroupBox_Wait"
        Me.GroupBox_Wait.Size = New System.Drawing.Size(602, 221)
        Me.GroupBox_Wait.TabIndex = 108
        Me.GroupBox_Wait.TabStop = False
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Label12.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label12.Location = New System.Drawing.Point(6, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(609, 194)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "INITIALIZING DATABASE" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PLEASE WAIT"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_About
        '
        Me.Label_About.BackColor = System.Drawing.Color.Transparent
        Me.Label_About.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_About.ForeColor = System.Drawing.Color.Navy
        Me.Label_About.Location = New System.Drawing.Point(155, 74)
        Me.Label_About.Name = "Label_About"
        Me.Label_About.Size = New System.Drawing.Size(504, 22)
        Me.Label_About.TabIndex = 109
        Me.Label_About.Text = "(C) 2014 FennoMex - www.fennomex.com"
        Me.Label_About.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CMS_Debug
        '
        Me.CMS_Debug.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_DB})
        Me.CMS_Debug.Name = "CMS_Debug"
        Me.CMS_Debug.Size = New System.Drawing.Size(128, 26)
        '
        'TSM_DB
        '
        Me.TSM_DB.Name = "TSM_DB"
        Me.TSM_DB.Size = New System.Drawing.Size(127, 22)
        Me.TSM_DB.Text = "Debug DB"
        '
        'Label_Status
        '
        Me.Label_Status.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Label_Status.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label_Status.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Status.ForeColor = System.Drawing.Color.Black
        Me.Label_Status.Location = New System.Drawing.Point(6, 366)
        Me.Label_Status.Name = "Label_Status"
        Me.Label_Status.Size = New System.Drawing.Size(772, 23)
        Me.Label_Status.TabIndex = 111
        Me.Label_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_Abort
        '
        Me.Button_Abort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_Abort.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Abort.Location = New System.Drawing.Point(542, 383)
        Me.Button_Abort.Name = "Button_Abort"
        Me.Button_Abort.Size = New System.Drawing.Size(117, 29)
        Me.Button_Abort.TabIndex = 112
        Me.Button_Abort.Text = "ABORT"
        Me.Button_Abort.UseVisualStyleBackColor = True
        Me.Button_Abort.Visible = False
        '
        'Button_BUY
        '
        Me.Button_BUY.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_BUY.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_BUY.Location = New System.Drawing.Point(292, 16)
        Me.Button_BUY.Name = "Button_BUY"
        Me.Button_BUY.Size = New System.Drawing.Size(117, 62)
        Me.Button_BUY.TabIndex = 113
        Me.Button_BUY.Text = "BUY FULL VERSION"
        Me.Button_BUY.UseVisualStyleBackColor = True
        Me.Button_BUY.Visible = False
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(784, 600)
        Me.Controls.Add(Me.Button_Update_Software)
        Me.Controls.Add(Me.Button_Abort)
        Me.Controls.Add(Me.Label_Status)
        Me.Controls.Add(Me.GroupBox_Wait)
        Me.Controls.Add(Me.ListView_PING)
        Me.Controls.Add(Me.Label_About)
        Me.Controls.Add(Me.WebBrowser_Stats)
        Me.Controls.Add(Me.GroupBox_Sponsor)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox_URL)
        Me.Controls.Add(Me.Button_Submit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox_SEO)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(800, 638)
        Me.MinimumSize = New System.Drawing.Size(800, 638)
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEO Ping Master"
        CType(Me.PictureBox_SEO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox_Sponsor.ResumeLayout(False)
        Me.GroupBox_Wait.ResumeLayout(False)
        Me.CMS_Debug.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox_SEO As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView_PING As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader_ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader_Site As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_URL As System.Windows.Forms.TextBox
    Friend WithEvents Button_Submit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label_DB_Totals As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Sponsor As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Sponsor As System.Windows.Forms.Label
    Friend WithEvents Button_Update_Software As System.Windows.Forms.Button
    Friend WithEvents Label_DB_Update As System.Windows.Forms.Label
    Friend WithEvents Label_License_Expire As System.Windows.Forms.Label
    Friend WithEvents Label_License_Name As System.Windows.Forms.Label
    Friend WithEvents Timer_Close As System.Windows.Forms.Timer
    Friend WithEvents Timer_Update As System.Windows.Forms.Timer
    Friend WithEvents WebBrowser_Stats As System.Windows.Forms.WebBrowser
    Friend WithEvents GroupBox_Wait As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label_About As System.Windows.Forms.Label
    Friend WithEvents Button_Update_DB As System.Windows.Forms.Button
    Friend WithEvents Label_DB_Totals2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader_Type As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader_Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents CMS_Debug As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_DB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_Status As System.Windows.Forms.Label
    Friend WithEvents Button_Abort As System.Windows.Forms.Button
    Friend WithEvents Button_BUY As System.Windows.Forms.Button

End Class
