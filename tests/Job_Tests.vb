' One test for each job of the program, through Form_Main as the program shows it.
Public Class Job_Tests

    ''' <summary>
    ''' Column 3 of a sites-list row holds that service's submit status.
    ''' </summary>
    Private Function Status_Of(ByVal frm As Form_Main, ByVal row As Integer) As String
        Return frm.ListView_PING.Items(row).SubItems(3).Text
    End Function

    <Fact>
    Public Sub Start_Opens_The_Window_In_Demo_Mode_With_No_Server()

        ' Without the server every request fails at once and no DB file exists, so start-up runs
        ' its offline and demo paths.
        Prepare(False)
        Dim frm As Form_Main = Show_Form()

        Assert.True(frm.Visible)
        Assert.Equal("DEMO VERSION", frm.Label_License_Name.Text)
        Assert.True(frm.Button_BUY.Visible)
        ' The missing DB is the only message box start-up shows here.
        Assert.Equal({"ERROR: seo_ping_master.db not found"}, Messages)
        Assert.Equal("ERROR", frm.Label_DB_Update.Text)
        Assert.Equal("THE DEMO VERSION PING ONLY THE FIRST 10 SITES", frm.Label_Status.Text)
        Assert.False(frm.GroupBox_Wait.Visible)
        ' The update timer is started even when the site cannot be reached.
        Assert.True(frm.Timer_Update.Enabled)
        frm.Close()

    End Sub

    <Fact>
    Public Sub Licence_File_That_Does_Not_Decrypt_Gives_A_Licence_Error()

        Prepare(False)
        ' The marker pairs are present but their values are not encrypted text, so the licence
        ' check fails at decryption.
        IO.File.WriteAllText(DAT_Path & "SEO_Ping_Master.lic", "#license.number.start#ABC#license.number.end##license.name.start#DEF#license.name.end##license.expire.start#GHI#license.expire.end#")
        Dim frm As Form_Main = Show_Form()

        Assert.Equal("LICENSE ERROR - VERIFY THE LOG", frm.Label_License_Name.Text)
        Assert.Equal("ERROR", frm.Label_License_Expire.Text)
        Assert.True(frm.Button_BUY.Visible)
        Assert.False(PRG_Donate)
        Assert.Contains("[ERROR] verify_License: file decrypt error", Read_Log())
        frm.Close()

    End Sub

    <Fact>
    Public Sub Sites_List_DB_Is_Downloaded_And_Listed_By_Type()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()

        ' Thirteen services in the served DB, one row each.
        Assert.Equal(13, frm.ListView_PING.Items.Count)
        Assert.Equal("search-one.example [URL 02]", frm.ListView_PING.Items(1).SubItems(1).Text)
        ' Rows 2, 3, 6 and 8 each fall under a different type section of the DB.
        Assert.Equal({"Search engine", "Social media / bookmark", "EDU / GOV", "Website"}, {2, 3, 6, 8}.Select(Function(row) frm.ListView_PING.Items(row).SubItems(2).Text))
        Assert.Equal("Websites [5]   Search engines [3]", frm.Label_DB_Totals.Text)
        Assert.Equal("Social media / bookmarking [3]   EDU / GOV [2]", frm.Label_DB_Totals2.Text)
        Assert.Equal("v1.0 (2026-12-14)", frm.Label_DB_Update.Text)
        Assert.Equal("SEO Ping Master v1.10 - 13 sites", frm.Text)
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "seo_ping_master.db")))
        ' The download date is saved plain under db_upd, so later DB updates can compare it.
        Assert.Equal("2026-12-14", Config_Read("db_upd", "", True))
        Assert.Empty(Messages)
        frm.Close()

    End Sub

    <Fact>
    Public Sub Submit_Pings_The_First_10_Services_And_Writes_The_Reports()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        ' The mixed-case URL is lowercased in every request made.
        frm.TextBox_URL.Text = "http://MySite.com"
        frm.Button_Submit.PerformClick()

        Assert.Equal("Job completed - report created", frm.Label_Status.Text)
        For row As Integer = 0 To 9
            ' The sixth service in the served data does not answer, so only row 5 times out.
            If row = 5 Then
                Assert.Equal("ERR: TIMEOUT", Status_Of(frm, row))
            Else
                Assert.Matches("^OK \d\d:\d\d:\d\d$", Status_Of(frm, row))
            End If
        Next
        ' Demo mode stops after the first 10 services and marks the rest without requesting them.
        Assert.Equal({"DEMO, SKIPPED", "DEMO, SKIPPED", "DEMO, SKIPPED"}, {10, 11, 12}.Select(Function(row) Status_Of(frm, row)))
        Assert.Contains("GET http://search-one.example/submit?url=mysite.com", Requests.ToString)
        Assert.Contains("GET http://search-two.example/ping?url=http://mysite.com", Requests.ToString)
        Assert.DoesNotContain("rank-check.example", Requests.ToString)

        ' Sorting puts "report_errors_" ahead of "report_mysite_", since "e" comes before "m".
        Dim reportFiles() As String = IO.Directory.GetFiles(DAT_Path & "report").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
        Assert.Equal(2, reportFiles.Length)
        Assert.StartsWith("report_errors_mysite_com_", reportFiles(0))
        ' One line per failed service: its 1-based position padded to five digits (row 5 gives
        ' 00006), its name and its status.
        Assert.Equal("00006,offline-service.example,ERR: TIMEOUT", IO.File.ReadAllText(DAT_Path & "report/" & reportFiles(0)).Trim)
        Assert.Matches("^report_mysite_com_\d{4}-\d\d-\d\d_\d{6}\.csv$", reportFiles(1))
        ' Nine lines, the same count as the rows that ended OK.
        Assert.Equal(9, IO.File.ReadAllLines(DAT_Path & "report/" & reportFiles(1)).Length)

        ' A page below the domain still gives a report in report/.
        frm.TextBox_URL.Text = "mysite.com/blog?p=1"
        frm.Button_Submit.PerformClick()
        Assert.Empty(Messages)
        ' Each character of the page URL that is not a letter or digit becomes "_", so
        ' "mysite.com/blog?p=1" gives "mysite_com_blog_p_1".
        Assert.Single(IO.Directory.GetFiles(DAT_Path & "report", "report_mysite_com_blog_p_1_*.csv"))
        frm.Close()

    End Sub

    <Fact>
    Public Sub Abort_Stops_The_Submit_And_Writes_The_Report()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        ' Clicks Abort as soon as the first service is being submitted, so only row 0 is
        ' requested.
        AddHandler frm.Label_Status.TextChanged, Sub()
                                                    If frm.Label_Status.Text.Contains("Submit / ping:") And frm.Button_Abort.Enabled Then frm.Button_Abort.PerformClick()
                                                End Sub
        frm.TextBox_URL.Text = "mysite.com"
        frm.Button_Submit.PerformClick()

        Assert.Equal("Job aborted - report created", frm.Label_Status.Text)
        Assert.Equal("", Status_Of(frm, 1))
        Assert.DoesNotContain("search-two.example", Requests.ToString)
        Assert.Single(IO.Directory.GetFiles(DAT_Path & "report", "report_mysite_com_*.csv"))
        ' After an abort the buttons return to their idle state.
        Assert.True(frm.Button_Submit.Visible And frm.Button_Submit.Enabled)
        Assert.False(frm.Button_Abort.Visible)
        frm.Close()

    End Sub

    <Fact>
    Public Sub Check_For_Updates_Says_Current_And_The_Timer_Checks_Then_Opens_Stats()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        frm.Button_Update_Software.PerformClick()
        ' The manual check is not silent, so it reports being up to date.
        Assert.Equal({"You have the latest version of SEO Ping Master (1.10)"}, Messages)

        ' The first tick is a silent check, the next ones open the stats page once.
        Requests.GetStringBuilder.Clear()
        ' The first tick flips GLB_Timer_CK_onlyStats, after a request for the site data.
        Assert.True(Wait_For(Function() GLB_Timer_CK_onlyStats, 10))
        Assert.Contains("seo_ping_master-info.txt", Requests.ToString)
        Assert.True(Wait_For(Function()
                                 ' Once the usual 30-second interval is set, it is cut to 50 ms so
                                 ' the later ticks come fast; the wait ends when the timer stops
                                 ' itself.
                                 If frm.Timer_Update.Interval = 30000 Then frm.Timer_Update.Interval = 50
                                 Return Not frm.Timer_Update.Enabled
                             End Function, 10))
        ' Still only the manual check's message: the timer's checks show nothing.
        Assert.Single(Messages)
        ' DEMO because no licence made PRG_Donate True.
        Assert.Equal("http://www.fennomex.com/stats.aspx?RID=SPM&PID=SPM&PRG=SEOPingMaster1.10&LIC=DEMO", WEB_Generate_Stats_URL())
        frm.Close()

    End Sub

    <Fact>
    Public Sub Buy_Button_Opens_The_Page_The_DB_Names()

        Prepare(True)
        ' Cleared, so the value checked afterwards can only come from the downloaded DB.
        SPM_Site_URL = Nothing
        Dim frm As Form_Main = Show_Form()

        Assert.Equal("http://www.fennomex.com/?adsource=spmbuy", SPM_Site_URL)
        ' Mono's Process.Start cannot open a URL here and throws: that it throws shows the click got
        ' as far as opening the page.
        Assert.IsType(Of ComponentModel.Win32Exception)(Record.Exception(Sub() frm.Button_BUY.PerformClick()))
        frm.Close()

    End Sub

    <Fact>
    Public Sub Debug_DB_Builds_The_Encrypted_DB()

        Prepare(False)
        Dim plainLines As List(Of String) = IO.File.ReadAllLines(IO.Path.Combine(Source_Path(), "stubs", "seo_ping_master-plain.txt")).ToList
        ' Inserts an uppercase copy of search-two's entry before the social bookmark section.
        plainLines.Insert(plainLines.IndexOf("#type.socialbookmark#"), "HTTP://SEARCH-TWO.EXAMPLE/PING?URL=[HTTPURL]")
        IO.File.WriteAllLines(DAT_Path & "seo_ping_master-plain.txt", plainLines)
        Dim frm As Form_Main = Show_Form()
        Assert.Same(frm.CMS_Debug, frm.PictureBox_SEO.ContextMenuStrip)

        ' Yes confirms the prompt before the DB is built.
        Answer = DialogResult.Yes
        frm.TSM_DB.PerformClick()

        ' The duplicate is dropped, so the result is the DB that stubs/ serves.
        Dim encLines() As String = IO.File.ReadAllLines(DAT_Path & "seo_ping_master-enc.txt")
        Assert.Equal(IO.File.ReadAllLines(IO.Path.Combine(Stub_Root, "www.fennomex.com", "data", "seo_ping_master-db.txt")), encLines)
        ' Header lines stay plain; the site lines below them are encrypted.
        Assert.Equal("#db.version#v1.0 (2026-12-14)#", encLines(0))
        ' Encryption with the default key is deterministic, which is why the built file can equal
        ' the served one line for line.
        Assert.Equal("search-one.example [URL 02]|http://search-one.example/submit?url=[url]", my_Decrypt(encLines(5), Nothing))
        Assert.Equal("1 dup urls", Messages.Last)
        ' The uppercase copy is reported as a duplicate of the lowercase entry and left out of the
        ' result.
        Assert.Contains("Duplicate url: HTTP://SEARCH-TWO.EXAMPLE/PING?URL=[HTTPURL]", Read_Log())
        frm.Close()

    End Sub

    <Fact>
    Public Sub Closing_The_Window_Ends_A_Running_Submit()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        AddHandler frm.Label_Status.TextChanged, Sub()
                                                    ' Closes the window while the first service is being
                                                    ' submitted.
                                                    If frm.Label_Status.Text.Contains("Submit / ping:") And Not frm.IsDisposed Then frm.Close()
                                                End Sub
        frm.TextBox_URL.Text = "mysite.com"
        frm.Button_Submit.PerformClick()

        Assert.True(PRG_Exit)
        Assert.True(frm.IsDisposed)
        ' Closing before the job ends writes no report at all.
        Assert.False(IO.Directory.Exists(DAT_Path & "report"))
        ' Only the first service was requested before the submit ended.
        Assert.DoesNotContain("search-two.example", Requests.ToString)

    End Sub

End Class
