' Main window of a tool that loads an encrypted list of submit/ping endpoints, shows them in a
' ListView, and sends one HTTP request per entry for a URL the user types. At load it reads a
' license file to choose full or demo mode. It then downloads a newer site list when the remote
' version marker differs from the saved one, and rebuilds SPM_DB, which maps each site ID to a URL
' template, next to ListView rows whose Tag holds the same ID. Submitting fills those templates
' and starts one worker thread per site, in batches capped by the thread_max setting. The UI
' thread polls the shared JOB_STATUS table to copy results into the list and into CSV reports, and
' JOB_Abort or PRG_Exit end that loop early.
Imports System.IO
Imports System.Web
Imports System.Threading
Imports System.ComponentModel
Imports System.Net

Public Class Form_Main

    ''' <summary>
    ''' Set by the abort button and polled by the submit loop's wait phase, which then stops
    ''' starting threads and writes the report for what has finished so far.
    ''' </summary>
    Private JOB_Abort As Boolean = False
    ''' <summary>
    ''' Maps each site ID in the current batch to its ListView row index, stored as a string. Only
    ''' the UI thread reads or writes it, and it is replaced after each completed batch.
    ''' </summary>
    Private JOB_URLs As New Hashtable
    ' The submit threads write their status here at the same time.
    Private JOB_STATUS As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' PRG_Exit is polled inside the submit loop, so closing the form during a job makes that loop
    ''' return instead of touching controls that are being disposed.
    ''' </summary>
    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        PRG_Exit = True

    End Sub

    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' PRG_Loading is only set here and is not cleared anywhere in this class.
        PRG_Loading = True

        ' Called first so that DAT_Path and the other program settings exist before the license
        ' file, config values and the DB file are read below.
        Init_PRG_Data(Application.ExecutablePath)

        Admin_Rights_Check()

        ' Placeholder text stays visible while the license and network checks below run.
        ' verify_License replaces it on every path.
        Label_License_Name.Text = "Inizitalizing"
        Label_License_Expire.Text = "Inizitalizing"

        Label_DB_Totals.Text = ""
        Label_DB_Totals2.Text = ""

        Label_DB_Update.Text = "-"

        'Init
        SPM_DB = New Hashtable

        'Show
        Me.Show()
        ' Showing the form and pumping messages paints the window before the blocking license,
        ' update and DB downloads that follow.
        Application.DoEvents()

        'Verify License
        verify_License()

        'Check updates
        PRG_CheckUpdates(False)

        ' Runs after the update check and before the DB load, which happen in strict sequence on
        ' the UI thread.
        WEB_Verify_MD5_EXE()

        'Update DB
        Update_Sites_DB()

        'Demo
        If PRG_Donate = False Then
            ' The limit named here is enforced in Button_Submit_Click, where rows after the tenth
            ' are marked as skipped when PRG_Donate is False.
            Label_Status.Text = "THE DEMO VERSION PING ONLY THE FIRST 10 SITES"
        End If

        'CMS Debug
        If DEBUG_DEV Then
            ' The debug menu gives access to TSM_DB_Click, the plain-text DB builder, so it is
            ' only attached when DEBUG_DEV is set.
            PictureBox_SEO.ContextMenuStrip = CMS_Debug
        End If

        ' The wait panel is also hidden by Update_Sites_DB. Hiding it here again covers the case
        ' where that method leaves it shown.
        GroupBox_Wait.Visible = False

    End Sub

    ''' <summary>
    ''' Decides PRG_Donate (full or demo mode) from the license file and sets the license labels and
    ''' the buy button to match. A missing file means demo. Each of the three encrypted fields must
    ''' decrypt to a non-empty string that starts with its own tag, and the number is also checked
    ''' against PRG_LIC_BlackList. Any exception falls back to demo mode with an error label.
    ''' </summary>
    Private Sub verify_License()
        'Read key from file

        Try

            ' Collects every failed check so that a single block at the end can switch to demo
            ' mode and show the error labels.
            Dim LIC_invalid As Boolean = False

            Dim LIC_numberFile As String = ""
            Dim LIC_name As String = ""
            Dim LIC_expire As String = ""

            Dim vfyLicRead As StreamReader
            Dim vfyLicData As String

            ' No license file is the normal demo case, not an error, so LIC_invalid stays False
            ' and the demo labels are set further down.
            If File.Exists(DAT_Path & "SEO_Ping_Master.lic") = False Then
                PRG_Donate = False
            Else
                'Read the license file
                vfyLicRead = New StreamReader(DAT_Path & "SEO_Ping_Master.lic")
                vfyLicData = vfyLicRead.ReadToEnd()
                vfyLicRead.Close()

                'Decrypt the license number
                LIC_numberFile = my_Decrypt(Parse_Page_Data(vfyLicData, "#license.number.start#|#license.number.end#", False, False, False, True), Nothing)

                'Decrypt the license name
                LIC_name = my_Decrypt(Parse_Page_Data(vfyLicData, "#license.name.start#|#license.name.end#", False, False, False, True), Nothing)

                'Decrypt the license expire date
                LIC_expire = my_Decrypt(Parse_Page_Data(vfyLicData, "#license.expire.start#|#license.expire.end#", False, False, False, True), Nothing)

                'Check if license or data is empty
                If LIC_numberFile = "" Or LIC_name = "" Or LIC_expire = "" Then
                    ' An empty result from any one field invalidates the whole license. This
                    ' covers a missing marker pair as well as a failed decryption.
                    Update_LOG("[ERROR] verify_License: file decrypt error", False, "", False)
                    ' PRG_Donate is left as it was, but the LIC_invalid block below forces it back
                    ' to False.
                    LIC_invalid = True
                Else

                    'Donate key found

                    PRG_Donate = True

                    'Check if is not tampered
                    If LIC_numberFile.StartsWith("#license.number#") Then
                        ' "#license.number#" is 16 characters long, so Mid from position 17 keeps
                        ' only what follows the tag. For example, "#license.number#ABC" becomes
                        ' "ABC".
                        LIC_numberFile = Mid(LIC_numberFile, 17)

                        'Verify Blacklist
                        If WEB_Site_DATA = "" Then WEB_Init_DATA(False)
                        ' Both the number and the list entries are wrapped in pipes, so only a
                        ' whole entry matches and a number that is merely part of another entry
                        ' does not.
                        If WEB_Site_DATA <> "" AndAlso PRG_LIC_BlackList.Contains("|" & LIC_numberFile & "|") Then

                            my_MsgBox("This license has been blacklisted", MessageBoxIcon.Error, False)

                            'REPORT BLACKLISTED KEY
                            Dim bl_Url As String = "http://www.fennomex.com/donateck.aspx?RID=SPM&PID=SPM&PRG=" & System.Web.HttpUtility.UrlEncode(PRG_Name.Replace(" ", "") & PRG_Version) & "&REPORT=SPM.LIC.BL." & LIC_numberFile
                            ' The result is ignored. The report is sent, and the license is marked
                            ' invalid whatever the request returns.
                            WEB_Get(bl_Url, False, False, False, False, False)

                            LIC_invalid = True
                        Else
                            'Update screen
                            Label_License_Name.Text = LIC_name
                        End If

                    Else
                        ' The decrypted number lacks its tag prefix, so it is treated as tampered.
                        Update_LOG("[ERROR] verify_License.number: decrypt error", False, "", False)
                        LIC_invalid = True
                    End If

                    'Check if is not tampered
                    If LIC_invalid = False Then
                        ' Checked only if the number passed. This way a bad license produces one
                        ' error path instead of several log entries.
                        If LIC_expire.StartsWith("#license.expire#") Then
                            ' "#license.expire#" is also 16 characters, so the rest of the string,
                            ' expected as year-month-day, starts at position 17.
                            LIC_expire = Mid(LIC_expire, 17)

                            'Verify the license expire
                            Dim licDateExp() As String
                            ' The three parts go into DateTime as year, month and day, in that
                            ' order. A part that is missing or not numeric throws, and the outer
                            ' Catch then switches to demo mode.
                            licDateExp = LIC_expire.Split("-")
                            Dim licExpire As New DateTime(licDateExp(0), licDateExp(1), licDateExp(2))

                            'Update screen
                            Label_License_Expire.Text = LIC_expire

                            ' Now includes the time of day, so the license already counts as
                            ' expired during its own expiry date.
                            If licExpire < Now Then

                                PRG_Donate = False
                                Label_License_Name.Text = "LICENSE EXPIRED"
                                Button_BUY.Visible = True
                                ' Returning here skips the name check and the final buy-button
                                ' block, which is why the button is made visible explicitly just
                                ' above.
                                Exit Sub

                            End If

                        Else
                            Update_LOG("[ERROR] verify_License.expire: decrypt error", False, "", False)
                            LIC_invalid = True
                        End If
                    End If

                    If LIC_invalid = False Then
                        ' "#license.name#" is 14 characters, so the name starts at position 15.
                        If LIC_name.StartsWith("#license.name#") Then
                            LIC_name = Mid(LIC_name, 15)
                            Label_License_Name.Text = LIC_name
                        Else
                            Update_LOG("[ERROR] verify_License.name: decrypt error", False, "", False)
                            LIC_invalid = True
                        End If
                    End If

                End If
            End If

            ' Every invalid outcome ends here, including a blacklisted number, which had set
            ' PRG_Donate to True before its checks ran.
            If LIC_invalid Then
                PRG_Donate = False
                Label_License_Name.Text = "LICENSE ERROR - VERIFY THE LOG"
                Label_License_Expire.Text = "ERROR"
            Else
                ' With no license file, PRG_Donate is False and LIC_invalid is False, so that case
                ' ends in the demo-label branch.
                If PRG_Donate Then

                    'REPORT RELEASE
                    If Config_Read("latestVerRep", "", True) <> PRG_Version Then

                        ' Saved before the request, so the report is attempted once per program
                        ' version even if the request fails.
                        Config_Save("latestVerRep", PRG_Version, "", False, True)

                        'REPORT DONATE
                        Dim rep_Url As String = "http://www.fennomex.com/donateck.aspx?RID=SPM&PID=SPM&PRG=" & System.Web.HttpUtility.UrlEncode(PRG_Name.Replace(" ", "") & PRG_Version) & "&REPORT=SPM." & PRG_Version & ".LIC.REP." & LIC_numberFile
                        ' Fire-and-forget call. The result is not read.
                        WEB_Get(rep_Url, False, False, False, False, False)

                    End If

                Else
                    Label_License_Name.Text = "DEMO VERSION"
                    Label_License_Expire.Text = "-"
                End If
            End If

            ' Runs for every path that reaches the end. The expired path has already returned and
            ' sets the button itself.
            If PRG_Donate Then
                Button_BUY.Visible = False
            Else
                Button_BUY.Visible = True
            End If

        Catch ex As Exception
            ' Any exception, such as an unreadable file, a bad date part or a network error,
            ' leaves the program in demo mode.
            Update_LOG("[ERROR] verify_License: " & ex.Message, False, "", False)
            PRG_Donate = False
            Label_License_Name.Text = "LICENSE ERROR - VERIFY THE LOG"
            Label_License_Expire.Text = "ERROR"
        End Try
    End Sub

#Region "Sites list"

    ''' <summary>
    ''' Manual refresh. It runs the same download-and-reload path as startup.
    ''' </summary>
    Private Sub Button_Update_DB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Update_DB.Click

        Update_Sites_DB()

    End Sub

    ''' <summary>
    ''' Refreshes the site database and rebuilds both SPM_DB and the ListView from it. The remote
    ''' version marker is compared with the "db_upd" config value, and the full DB is downloaded
    ''' only when they differ or the local file is missing. The local file is always reloaded
    ''' afterwards, so a failed download still leaves the previous copy in use. Buttons are disabled
    ''' for the whole run and re-enabled at the end.
    ''' </summary>
    Private Sub Update_Sites_DB()

        'Enable wait
        GroupBox_Wait.Visible = True

        'Disable buttons
        Enable_Buttons(False)

        'Check updated version
        Dim my_URL As String = "http://www.fennomex.com/data/seo_ping_master-upd.txt"
        ' A Nothing or empty reply, for example when offline, skips the download and goes straight
        ' to loading the local file.
        Dim site_data As String = WEB_Get(my_URL, False, False, False, False, False)

        If site_data IsNot Nothing AndAlso site_data <> "" Then

            Dim dbLatestVersion As String = Config_Read("db_upd", "", True)
            ' Kept in a variable so the same value can be stored as "db_upd" only after the new
            ' file has been written.
            Dim dbOnlineVersion As String = Parse_Page_Data(site_data, "#last-upd:|#", False, True, False, True)

            ' The missing-file check forces a download even when the config says the current
            ' version is installed.
            If dbLatestVersion <> dbOnlineVersion Or File.Exists(DAT_Path & "seo_ping_master.db") = False Then

                'Download DB
                my_URL = "http://www.fennomex.com/data/seo_ping_master-db.txt"
                site_data = WEB_Get(my_URL, False, False, False, False, False)

                ' Saved only if both block markers are present, so a truncated or error page does
                ' not overwrite the existing database.
                If site_data IsNot Nothing AndAlso (site_data.Contains("#db.start#") And site_data.Contains("#db.end#")) Then

                    'Parse the default website url
                    Dim dbOnlineSiteURL As String = Parse_Page_Data(site_data, "#website.url#|#", False, False, False, True)
                    ' An empty value leaves SPM_Site_URL unchanged. Button_BUY_Click opens this
                    ' URL.
                    If dbOnlineSiteURL <> "" Then SPM_Site_URL = dbOnlineSiteURL

                    'Save the DB
                    Dim dbSave As New StreamWriter(DAT_Path & "seo_ping_master.db")
                    ' The downloaded text is written unchanged. Decryption happens line by line
                    ' when the file is loaded below.
                    dbSave.Write(site_data)
                    dbSave.Close()

                    ' Written after the file is saved. If saving throws, the old version stays
                    ' recorded and the next run downloads again.
                    Config_Save("db_upd", dbOnlineVersion, "", False, True)

                End If

            End If

        End If

        ' Reached both after a download and when the download was skipped, so this branch always
        ' works on the local copy.
        If Not File.Exists(DAT_Path & "seo_ping_master.db") Then
            Label_DB_Update.Text = "ERROR"
            my_MsgBox("ERROR: seo_ping_master.db not found", MessageBoxIcon.Error, False)
        Else

            Dim seoFile As New StreamReader(DAT_Path & "seo_ping_master.db")
            Dim seoEncVer As String = ""
            Dim seoEncBlock As String = seoFile.ReadToEnd()
            seoFile.Close()

            'Verify the db version
            seoEncVer = Parse_Page_Data(seoEncBlock, "#db.version#|#", False, True, False, True)

            seoEncBlock = Parse_Page_Data(seoEncBlock, "#db.start#|#db.end#", False, True, False, True)
            ' An empty block means the markers are missing or nothing lies between them. In that
            ' case the existing list and SPM_DB are left as they were.
            If seoEncBlock = "" Then
                Label_DB_Update.Text = "ERROR"
                my_MsgBox("ERROR: seo_ping_master.db is corrupted", MessageBoxIcon.Error, False)
            Else

                If seoEncVer = "" Then
                    Label_DB_Update.Text = "Version not found"
                Else
                    Label_DB_Update.Text = seoEncVer
                End If

                Dim seoDecBlockS() As String
                ' Removing CR before splitting on LF handles both CRLF and LF line endings, so no
                ' line keeps a trailing CR that would break decryption.
                seoDecBlockS = seoEncBlock.Replace(vbCr, "").Split(vbLf)

                Dim seoDecBlock As String = ""
                Dim seoDecLine As String = ""

                Dim my_Counter As Integer = 0
                Dim counterSe As Integer = 0
                Dim counterSo As Integer = 0
                Dim counterEG As Integer = 0
                Dim counterWs As Integer = 0

                ' Stays empty until the first type marker is read. Entries that come before any
                ' marker fall into the Else branch below and are counted as websites.
                Dim detectedType As String = ""

                ListView_PING.Items.Clear()

                ' Rebuilt from scratch so that entries dropped from a new DB disappear. The
                ' ListView is cleared just above for the same reason.
                SPM_DB = New Hashtable
                For Each seoDecBlock In seoDecBlockS
                    If seoDecBlock <> "" Then
                        ' Lines that decrypt to an empty string are skipped without an error.
                        seoDecLine = my_Decrypt(seoDecBlock, Nothing)
                        If seoDecLine <> "" Then

                            ' A type marker line only sets the category for the data lines that
                            ' follow, until the next marker. It never creates a row.
                            If seoDecLine = "#type.searchengine#" Then
                                detectedType = "SE"
                            ElseIf seoDecLine = "#type.socialbookmark#" Then
                                detectedType = "SB"
                            ElseIf seoDecLine = "#type.edugov#" Then
                                detectedType = "EG"
                            ElseIf seoDecLine = "#type.website#" Then
                                detectedType = "WB"
                            Else

                                'Split PING data
                                Dim seoLine() As String
                                ' Data lines have the form "siteID|template". Text after a second
                                ' pipe is ignored, and a line with no pipe is skipped.
                                seoLine = seoDecLine.Split("|")

                                If seoLine.Length > 1 Then

                                    ' The first entry for a site ID wins, and later duplicates are
                                    ' skipped. This keeps SPM_DB and the ListView rows one-to-one.
                                    If SPM_DB.ContainsKey(seoLine(0)) = False Then

                                        my_Counter += 1

                                        Dim my_Item As New ListViewItem
                                        ' Zero-padding to five digits, for example 7 becoming
                                        ' "00007", lets the report's plain string sort match row
                                        ' order for up to 99999 rows.
                                        my_Item.Text = my_Counter.ToString.PadLeft(5, "0")
                                        ' The Tag holds the site ID, the key the submit loop uses
                                        ' to find the template in SPM_DB.
                                        my_Item.Tag = seoLine(0)
                                        my_Item.SubItems.Add(seoLine(0))

                                        If detectedType = "SE" Then
                                            counterSe += 1
                                            my_Item.SubItems.Add("Search engine")
                                        ElseIf detectedType = "SB" Then
                                            counterSo += 1
                                            my_Item.SubItems.Add("Social media / bookmark")
                                        ElseIf detectedType = "EG" Then
                                            counterEG += 1
                                            my_Item.SubItems.Add("EDU / GOV")
                                        Else
                                            counterWs += 1
                                            my_Item.SubItems.Add("Website")
                                        End If

                                        ' Empty status column (index 3), which the submit loop
                                        ' fills with WORKING, OK or ERR text.
                                        my_Item.SubItems.Add("")

                                        ListView_PING.Items.Add(my_Item)

                                        ' Safe from duplicate-key errors because ContainsKey was
                                        ' checked above. The value is the URL template with its
                                        ' [url] and [httpurl] placeholders.
                                        SPM_DB.Add(seoLine(0), seoLine(1))

                                    End If

                                End If
                            End If
                        End If
                    End If
                Next

                ' The four counters add up to my_Counter, because every added row increments
                ' exactly one of them.
                Label_DB_Totals.Text = "Websites [" & counterWs & "]   Search engines [" & counterSe & "]"
                Label_DB_Totals2.Text = "Social media / bookmarking [" & counterSo & "]   EDU / GOV [" & counterEG & "]"

                Me.Text = PRG_Title & " - " & my_Counter & " sites"

            End If
        End If

        'Enable buttons
        Enable_Buttons()

        GroupBox_Wait.Visible = False

    End Sub

#End Region

#Region "My functions"

    ''' <summary>
    ''' Toggles the three action buttons together. Calling it with no argument enables them.
    ''' Button_Abort is managed separately by the submit code.
    ''' </summary>
    Private Sub Enable_Buttons(Optional ByVal my_Enable As Boolean = True)

        Button_Submit.Enabled = my_Enable
        Button_Update_DB.Enabled = my_Enable
        Button_Update_Software.Enabled = my_Enable

    End Sub

    ''' <summary>
    ''' Any exception during shutdown is ignored, so this tick cannot raise an error dialog while
    ''' the application is exiting.
    ''' </summary>
    Private Sub Timer_Close_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Close.Tick

        Try
            PRG_Exit = True
            Application.Exit()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Background timer that retries the update check and then loads a stats page. The timer is
    ''' stopped while a tick runs, and the interval is set to 30 seconds from the first tick on. In
    ''' update mode it calls WEB_CheckUpdate on every tick until it succeeds or more than 10 ticks
    ''' have passed, then switches to stats mode. In stats mode it navigates once the network is
    ''' available or after more than 5 ticks, and then leaves the timer off.
    ''' </summary>
    Private Sub Timer_Update_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Update.Tick

        Try
            Timer_Update.Enabled = False
            Timer_Update.Interval = 30000

            Dim resetTimer As Boolean = True

            ' The count is shared by both phases and never reset. If the update phase ends after
            ' 11 ticks, the "> 5" test in stats mode is already true on the next tick.
            GLB_Timer_CK_count += 1

            If GLB_Timer_CK_onlyStats Then

                If My.Computer.Network.IsAvailable Or GLB_Timer_CK_count > 5 Then
                    resetTimer = False
                    WebBrowser_Stats.Navigate(WEB_Generate_Stats_URL())

                End If
            Else
                If WEB_CheckUpdate(True, Nothing) Then
                    GLB_Timer_CK_onlyStats = True
                Else
                    If GLB_Timer_CK_count > 10 Then GLB_Timer_CK_onlyStats = True
                End If
            End If

            ' Stays off only after the stats navigation, so that page is requested at most once
            ' per run.
            Timer_Update.Enabled = resetTimer

        Catch ex As Exception
            Update_LOG("ERROR [Timer_Update_Tick] [" & ex.Message & "]", False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Debug-only tool, reached through CMS_Debug. It builds an encrypted DB text from the
    ''' plain-text list in DAT_Path and writes the result to a separate "-enc" file, not to the live
    ''' .db file. Lines before "#db.start#" are copied unchanged. After the marker, "#desc:" lines
    ''' are dropped, other "#" lines such as type markers are encrypted as they are, and every other
    ''' line is treated as a URL and encrypted as "label|URL". Reading stops at "#db.end#".
    ''' </summary>
    Private Sub TSM_DB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_DB.Click

        If Not File.Exists(DAT_Path & "seo_ping_master-plain.txt") Then Exit Sub
        If my_MsgBox("Recreate DB?", MessageBoxIcon.Question, True) = DialogResult.No Then Exit Sub

        Label_Status.Text = "Encrypting..."
        Enable_Buttons(False)

        Update_LOG("*** BUILDING DB ***", False, "", False)

        Dim myReadFile As New StreamReader(DAT_Path & "seo_ping_master-plain.txt")
        ' Stripping CR before splitting on LF gives identical results for CRLF and LF input files.
        Dim str_Text = myReadFile.ReadToEnd.Replace(vbCr, "")
        Dim str_Text_Array() As String
        str_Text_Array = str_Text.Split(vbLf)
        myReadFile.Close()

        Dim myWriteFile As New StreamWriter(DAT_Path & "seo_ping_master-enc.txt", False)
        Dim myLine As String = ""
        Dim myLineEnc As String = ""
        Dim myDBstart As Boolean = False

        Dim hashDupURLdomain As New Hashtable
        Dim hashtable_dup As New Hashtable
        Dim dupURL As Integer = 0
        For Each myLine In str_Text_Array
            If myLine <> "" Then
                If myLine = "#db.start#" Then
                    myDBstart = True
                    myWriteFile.WriteLine("#db.start#")
                ElseIf myLine = "#db.end#" Then
                    myWriteFile.WriteLine("#db.end#")
                    ' Nothing after the end marker is copied to the output.
                    Exit For
                ElseIf myDBstart = True Then
                    If myLine.StartsWith("#") Then
                        If Not myLine.StartsWith("#desc:") Then
                            myLineEnc = my_Encrypt(myLine, Nothing)
                            If myLineEnc = "" Then
                                my_MsgBox("Encrypt error: " & myLine, MessageBoxIcon.Error, False)
                                ' Any encrypt or domain error stops the loop. The output file is
                                ' still closed below, but it is left incomplete.
                                Exit For
                            Else
                                myWriteFile.WriteLine(myLineEnc)
                            End If
                        End If
                    Else
                        ' URLs are compared upper-cased, so the same URL written with different
                        ' letter case counts as a duplicate. Duplicates are logged and left out.
                        If hashtable_dup.ContainsKey(myLine.ToUpper) Then
                            dupURL += 1
                            Update_LOG("Duplicate url: " & myLine, False, "", False)
                        Else
                            hashtable_dup.Add(myLine.ToUpper, myLine.ToUpper)

                            ' Counts URLs per domain to make the label unique. The first URL of a
                            ' domain keeps the plain domain as its label. The second becomes
                            ' "domain [URL 02]", the third "[URL 03]", and so on.
                            Dim dupURLdomain As Integer = 0
                            Dim dupDomain As String = Parse_Page_Data(myLine, "http://|/", False, False, False, True)
                            ' Falls back to the https marker when the http pair gives nothing. A
                            ' line matching neither stops the build.
                            If dupDomain = "" Then dupDomain = Parse_Page_Data(myLine, "https://|/", False, False, False, True)
                            If dupDomain = "" Then
                                my_MsgBox("Domain name not found: " & myLine, MessageBoxIcon.Error, False)
                                Exit For
                            Else
                                If Not hashDupURLdomain.ContainsKey(dupDomain.ToLower) Then
                                    hashDupURLdomain.Add(dupDomain.ToLower, 1)
                                Else
                                    ' The first URL stored 1 for this domain, so the second URL is
                                    ' numbered 2. This is why there is no "[URL 01]" label.
                                    dupURLdomain = hashDupURLdomain(dupDomain.ToLower) + 1
                                    hashDupURLdomain(dupDomain.ToLower) = dupURLdomain
                                End If

                                If dupURLdomain <> 0 Then dupDomain &= " [URL " & dupURLdomain.ToString.PadLeft(2, "0") & "]"
                                ' This label becomes the site ID, the part before the pipe that
                                ' Update_Sites_DB uses as the SPM_DB key and the Tag of the
                                ' ListView row.
                                myLineEnc = my_Encrypt(dupDomain & "|" & myLine, Nothing)
                                If myLineEnc = "" Then
                                    my_MsgBox("Encrypt error: " & myLine, MessageBoxIcon.Error, False)
                                    Exit For
                                Else
                                    myWriteFile.WriteLine(myLineEnc)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Header lines before "#db.start#", such as version and site-URL markers, stay
                    ' in plain text so that Parse_Page_Data can read them without decryption.
                    myWriteFile.WriteLine(myLine)
                End If
            End If
        Next
        myWriteFile.Close()

        ' The duplicate total is shown only after the file is complete.
        If dupURL > 0 Then my_MsgBox(dupURL & " dup urls", MessageBoxIcon.Exclamation, False)

        Update_LOG("*** BUILDING DB - FINISHED ***", False, "", False)

        Label_Status.Text = ""
        Enable_Buttons(True)

    End Sub

#End Region

#Region "Submit URL"

    ''' <summary>
    ''' Runs a full submit job on the UI thread. For each ListView row it fills that site's template
    ''' with the typed URL and starts a worker thread. After each batch it waits, pumping messages,
    ''' for the workers to report through JOB_STATUS, and at the end it writes sorted CSV reports.
    ''' Batches end at threadsMAX started threads, on abort, or at the last row.
    ''' </summary>
    Private Sub Button_Submit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Submit.Click

        'Parse the url
        Dim my_URL As String = TextBox_URL.Text.ToLower
        my_URL = my_URL.Replace("http://", "").Replace("https://", "")
        TextBox_URL.Text = my_URL

        If my_URL = "" Then
            my_MsgBox("Insert an url", MessageBoxIcon.Exclamation, False)
            Exit Sub
        End If

        ' An empty SPM_DB means no DB was loaded. This also keeps the loop below from running over
        ' an empty list.
        If SPM_DB.Count = 0 Then
            my_MsgBox("ERROR: db not found.", MessageBoxIcon.Error, False)
            Exit Sub
        End If

        'No double click
        Enable_Buttons(False)

        'Avoid double click
        Button_Abort.Location = Button_Submit.Location
        ' Abort takes Submit's place on screen and stays visible until the job ends, where the two
        ' are swapped back.
        Button_Abort.Visible = True
        Button_Abort.Enabled = True
        Button_Abort.Text = "ABORT"
        Button_Submit.Visible = False

        JOB_Abort = False
        JOB_URLs = New Hashtable
        ' Fresh tables for each job, so statuses from a previous run cannot be counted as
        ' finished.
        JOB_STATUS = Hashtable.Synchronized(New Hashtable)

        Dim my_PingCount As Integer = 0
        Dim my_TOTAL As Integer = ListView_PING.Items.Count

        Dim my_percent As Integer = 0

        Dim list_RawData As New System.Collections.ArrayList
        Dim list_RawDataERR As New System.Collections.ArrayList

        Dim threadsSTARTED As Integer = 0
        Dim threadsMAX As Integer = 0
        Try
            ' A missing or non-numeric setting throws and falls back to 4. Values are clamped to
            ' the range 1–10: 0 becomes 4, 25 becomes 10.
            threadsMAX = Convert.ToInt32(Config_Read("thread_max", "", True))
        Catch ex As Exception
            threadsMAX = 4
        End Try
        If threadsMAX < 1 Then
            threadsMAX = 4
        ElseIf threadsMAX > 10 Then
            threadsMAX = 10
        End If

        'Clean data
        For Each my_Item As ListViewItem In ListView_PING.Items
            ' Column 3 is cleared for every row first, so rows that are skipped by an abort end up
            ' blank instead of keeping an old status.
            my_Item.SubItems(3).Text = ""
        Next

        'Let's start
        For Each my_Item As ListViewItem In ListView_PING.Items

            ' Returns without restoring the buttons or writing a report, because the form is
            ' closing.
            If PRG_Exit Then Exit Sub

            Dim my_SITE_ID As String = my_Item.Tag

            'Job started
            my_PingCount += 1

            'Calculate percent
            Try
                ' Integer assignment rounds the result. For example, 3 of 8 rows gives 37.5, which
                ' is stored as 38.
                my_percent = ((my_PingCount * 100) / my_TOTAL)
            Catch ex As Exception
                my_percent = 100
            End Try

            If SPM_DB.ContainsKey(my_SITE_ID) Then

                'Start Thread_Submit_URL
                If my_PingCount > 10 And PRG_Donate = False Then
                    my_Item.SubItems(3).Text = "DEMO, SKIPPED"
                Else
                    my_Item.SubItems(3).Text = "WORKING"
                    Dim my_DB_URL_Data As String = SPM_DB(my_SITE_ID).ToString
                    my_DB_URL_Data = my_DB_URL_Data.Replace("[httpurl]", "http://" & my_URL).Replace("[url]", my_URL)
                    ' The row index is recorded so the wait loop can write the status back to the
                    ' right row.
                    If Not JOB_URLs.ContainsKey(my_SITE_ID) Then JOB_URLs.Add(my_SITE_ID, my_Item.Index.ToString)
                    ' Seeded with "WORKING" before the thread starts, so the wait loop never reads
                    ' a missing key. The worker replaces this value.
                    If Not JOB_STATUS.ContainsKey(my_SITE_ID) Then JOB_STATUS.Add(my_SITE_ID, "WORKING")
                    ' Passed to the thread as one object: element 0 is the site ID used as the
                    ' status key, element 1 is the final URL.
                    Dim my_URL_Data() As String = {my_SITE_ID, my_DB_URL_Data}
                    Dim thread_Current As New Thread(AddressOf Thread_Submit_URL)
                    thread_Current.Priority = ThreadPriority.Normal
                    ' Each row gets its own Thread object. The row count and threadsMAX are the
                    ' only limits on how many run.
                    thread_Current.Start(my_URL_Data)
                    threadsSTARTED += 1
                End If
            Else
                'Error
                my_Item.SubItems(3).Text = "DB ERROR"
                Update_LOG("[ERROR] db entry not found: " & my_SITE_ID, False, "", False)
            End If

            Label_Status.Text = "[" & threadsSTARTED & " threads]" & " [ " & (my_Item.Index + 1) & "/" & my_TOTAL & " | " & my_percent & "%" & " ]" & " Submit / ping: " & my_SITE_ID
            ' Pumping messages lets the Abort click and the status text update while rows are
            ' being started.
            Application.DoEvents()

            'If pause is needed for slow machine
            If threadsSTARTED >= threadsMAX Or JOB_Abort Or my_PingCount = ListView_PING.Items.Count Then

                Dim timeSTART As DateTime = Now

                While True

                    Dim jobTotDone As Integer = 0

                    ' Walks every job of the batch on each pass. A row is copied to the list and
                    ' the report only once, while its cell still reads WORKING, so later passes do
                    ' not add it again.
                    For Each kvp As Object In JOB_URLs
                        If JOB_Abort Then Exit While
                        If PRG_Exit Then Exit Sub
                        ' Any value other than "WORKING" counts as finished. This includes the "OK
                        ' hh:mm:ss" and "ERR:" strings set by Thread_Submit_URL.
                        If JOB_STATUS(kvp.key.ToString).ToString <> "WORKING" Then
                            jobTotDone += 1
                            If ListView_PING.Items(Convert.ToInt32(JOB_URLs(kvp.key.ToString))).SubItems(3).Text = "WORKING" Then
                                ListView_PING.Items(Convert.ToInt32(JOB_URLs(kvp.key.ToString))).SubItems(3).Text = JOB_STATUS(kvp.key.ToString).ToString
                                'Build report
                                If JOB_STATUS(kvp.key.ToString).ToString.StartsWith("ERR:") Then
                                    ' Report line format is "rowNumber,siteID,status", for example
                                    ' "00012,site.com,ERR: TIMEOUT".
                                    list_RawDataERR.Add(ListView_PING.Items(Convert.ToInt32(JOB_URLs(kvp.key.ToString))).Text & "," & kvp.key.ToString & "," & JOB_STATUS(kvp.key.ToString).ToString)
                                Else
                                    list_RawData.Add(ListView_PING.Items(Convert.ToInt32(JOB_URLs(kvp.key.ToString))).Text & "," & kvp.key.ToString & "," & JOB_STATUS(kvp.key.ToString).ToString)
                                End If
                            End If
                        End If
                    Next

                    ' The tables are cleared only when every job of the batch has finished. Then
                    ' the counter restarts at 0 and a full new batch may begin.
                    If jobTotDone = JOB_URLs.Count Then
                        threadsSTARTED = 0
                        JOB_STATUS = Hashtable.Synchronized(New Hashtable)
                        JOB_URLs = New Hashtable
                        Exit While

                    ElseIf timeSTART.AddSeconds(10) < Now And jobTotDone > 0 Then
                        'Something went wrong
                        threadsSTARTED = threadsMAX - 1
                        Exit While
                    Else
                        ' Keeps the window responsive while waiting, and lets the Abort click set
                        ' JOB_Abort so the next pass can leave.
                        Application.DoEvents()
                    End If

                End While

                ' After an abort no further rows are started. Rows that were never reached keep
                ' the blank status set earlier.
                If JOB_Abort Then Exit For
            End If

        Next

        'Create report
        Label_Status.Text = "Writing report"
        Try
            If Not Directory.Exists(DAT_Path & "report") Then Directory.CreateDirectory(DAT_Path & "report")
            ' Plain string sort, which is in row order because of the five-digit zero-padded first
            ' field.
            list_RawData.Sort()
            ' The file name is made from the URL with every character that is not a word character
            ' or hyphen turned into "_", plus the date and the time without colons. For example,
            ' "site.com/a" gives "report_site_com_a_<date>_<time>.csv".
            Dim report_Write As New StreamWriter(DAT_Path & "report\report_" & System.Text.RegularExpressions.Regex.Replace(my_URL, "[^\w-]", "_") & "_" & my_Get_Date(DateTime.MinValue) & "_" & my_Get_Time(DateTime.MinValue).Replace(":", "") & ".csv", False)
            ' The rows are joined with CRLF, and WriteLine adds a final line break.
            report_Write.WriteLine(Join(list_RawData.ToArray, vbCrLf))
            report_Write.Close()

            ' The errors file is written only when at least one row failed.
            If list_RawDataERR.Count > 0 Then
                list_RawDataERR.Sort()
                Dim report_WriteERR As New StreamWriter(DAT_Path & "report\report_errors_" & System.Text.RegularExpressions.Regex.Replace(my_URL, "[^\w-]", "_") & "_" & my_Get_Date(DateTime.MinValue) & "_" & my_Get_Time(DateTime.MinValue).Replace(":", "") & ".csv", False)
                report_WriteERR.WriteLine(Join(list_RawDataERR.ToArray, vbCrLf))
                report_WriteERR.Close()
            End If
        Catch ex As Exception
            Update_LOG("[ERROR] create_Report() " & ex.Message, False, "", False)
            my_MsgBox("ERROR: cannot create report." & vbCrLf & vbCrLf & ex.Message, MessageBoxIcon.Error, False)
        End Try

        If JOB_Abort Then
            Label_Status.Text = "Job aborted - report created"
        Else
            Label_Status.Text = "Job completed - report created"
        End If

        ' Reset so that the next job does not start already aborted. Button_Abort's text and
        ' enabled state are set again when a job starts.
        JOB_Abort = False
        Button_Abort.Visible = False
        Button_Submit.Visible = True
        Enable_Buttons(True)

    End Sub

    '----------MULTI THREAD

    Private Sub Thread_Submit_URL(ByVal my_URL_Data() As String)

        Try

            ' Runs on a worker thread and does not touch controls. Its only output is the string
            ' it stores in the synchronized JOB_STATUS under the site ID.
            Dim my_Request As WebRequest = Nothing
            Dim my_Response As WebResponse = Nothing

            Try

                my_Request = WebRequest.Create(my_URL_Data(1))
                ' 10000 ms limit. A request that throws, whether by timeout, DNS failure or HTTP
                ' error status, is reported as "ERR: TIMEOUT".
                my_Request.Timeout = 10000
                my_Response = my_Request.GetResponse()

            Catch ex As Exception

                If DEBUG_DEV Then
                    Update_LOG("[ERROR] Thread_Submit_URL.Timeout" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
                End If

                Try
                    JOB_STATUS(my_URL_Data(0)) = "ERR: TIMEOUT"
                Catch ex2 As Exception
                    Update_LOG("[ERROR] Thread_Submit_URL.StatusSetErr.Timeout" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
                End Try

                ' Leaves before the response is read, so the status stays "ERR: TIMEOUT".
                Exit Sub
            End Try


            Dim receiveStream As IO.Stream = Nothing

            Try
                receiveStream = my_Response.GetResponseStream
                Dim reader As BinaryReader
                reader = New BinaryReader(receiveStream)
                ' The body is read up to ContentLength only to complete the request, and the bytes
                ' are not used. A read error is logged in debug mode, and the site still counts as
                ' OK.
                reader.ReadBytes(my_Response.ContentLength)
            Catch ex As Exception

                If DEBUG_DEV Then
                    Update_LOG("[ERROR] Thread_Submit_URL.GetResponseStream" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
                End If

            End Try

            Try
                ' If GetResponseStream threw, receiveStream is Nothing. Close then throws and is
                ' caught here, and the OK status below is still set.
                receiveStream.Close()
            Catch ex As Exception
                If DEBUG_DEV Then
                    Update_LOG("[ERROR] Thread_Submit_URL.StreamClose" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
                End If
            End Try

            Try
                ' The status is "OK" plus the local time padded to hh:mm:ss, for example "OK
                ' 09:05:03". The wait loop copies it into the list.
                JOB_STATUS(my_URL_Data(0)) = "OK " & Now.Hour.ToString.PadLeft(2, "0") & ":" & Now.Minute.ToString.PadLeft(2, "0") & ":" & Now.Second.ToString.PadLeft(2, "0")
            Catch ex As Exception
                Update_LOG("[ERROR] Thread_Submit_URL.StatusSet" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
            End Try

        Catch ex As Exception
            Update_LOG("[ERROR] Thread_Submit_URL: " & ex.Message, False, "", False)

            Try
                ' Catches anything not handled inside. The status then leaves "WORKING", so the
                ' wait loop does not wait on this job forever.
                JOB_STATUS(my_URL_Data(0)) = "ERR: WEBSITE DOWN?"
            Catch ex2 As Exception
                Update_LOG("[ERROR] Thread_Submit_URL.StatusSetErr" & "(" & my_URL_Data(0) & "): " & ex.Message, False, "", False)
            End Try

        End Try

    End Sub

    '----------END THREAD

    Private Sub Button_Abort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Abort.Click

        ' Disabled and relabelled so the user can see the request was taken. The submit loop acts
        ' on the flag only at its next wait pass.
        Button_Abort.Enabled = False
        Button_Abort.Text = "WAIT"

        'Abort
        JOB_Abort = True

    End Sub

#End Region

#Region "Open web pages"


    Private Sub Label_Sponsor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_Sponsor.Click

        ' Opens the page with the shell's default handler.
        Process.Start("http://www.bravelio.net/?adsource=spmapp")

    End Sub

    Private Sub Label_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_About.Click

        Process.Start("http://www.fennomex.com/?adsource=spmapp")

    End Sub

    Private Sub Button_Update_Software_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Update_Software.Click

        ' The first argument is False here, while the background timer passes True. What each mode
        ' does is decided inside WEB_CheckUpdate.
        WEB_CheckUpdate(False, Nothing)

    End Sub

    Private Sub Button_BUY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_BUY.Click

        'Open the default credit link
        If SPM_Site_URL IsNot Nothing AndAlso (SPM_Site_URL.ToLower.StartsWith("http://") OrElse SPM_Site_URL.ToLower.StartsWith("https://")) Then
            Process.Start(SPM_Site_URL)
        End If

    End Sub

#End Region

End Class
