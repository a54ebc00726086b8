' The rules, branches and error paths that the jobs rest on.
Public Class Rule_Tests

    ''' <summary>
    ''' Writes the settings file, runs one submit, and returns the largest N from the "[N threads]"
    ''' status prefixes seen during it.
    ''' </summary>
    Private Function Max_Threads(ByVal frm As Form_Main, ByVal cfg_Text As String) As Integer

        ' Replaces the whole settings file, so each call sees only its own thread_max.
        IO.File.WriteAllText(DAT_Path & "SEO_Ping_Master.cfg", cfg_Text)
        Dim threadCounts As New List(Of Integer)
        Dim statusHandler As EventHandler = Sub()
                                                Dim threadMatch = Text.RegularExpressions.Regex.Match(frm.Label_Status.Text, "^\[(\d+) threads\]")
                                                If threadMatch.Success Then threadCounts.Add(CInt(threadMatch.Groups(1).Value))
                                            End Sub
        AddHandler frm.Label_Status.TextChanged, statusHandler
        frm.Button_Submit.PerformClick()
        ' Removed so the handler of this call does not also record the next call's statuses.
        RemoveHandler frm.Label_Status.TextChanged, statusHandler
        Return threadCounts.Max

    End Function

    Private Sub Write_DB(ByVal db_Head As String, ByVal ParamArray db_Lines() As String)

        ' Same shape as a downloaded DB: plain header lines, each site line encrypted with the
        ' default key, a "#db.end#" terminator, LF line ends.
        IO.File.WriteAllText(DAT_Path & "seo_ping_master.db", db_Head & vbLf & String.Join(vbLf, db_Lines.Select(Function(dbLine) my_Encrypt(dbLine, Nothing))) & vbLf & "#db.end#" & vbLf)

    End Sub

    <Fact>
    Public Sub Encrypt_And_Decrypt_Round_Trip_And_Reject_Garbage()

        Dim encLine As String = my_Encrypt("a.example [URL 02]|http://a.example/?u=[url]", Nothing)
        ' Base64 output has no line feed, so one value fits one line.
        Assert.DoesNotContain(vbLf, encLine)
        Assert.NotEqual("", encLine)
        Assert.Equal("a.example [URL 02]|http://a.example/?u=[url]", my_Decrypt(encLine, Nothing))
        ' Not Base64, so decryption throws and gives "".
        Assert.Equal("", my_Decrypt("not a cipher text", Nothing))
        ' A different key fails to give back the text and returns "".
        Assert.Equal("", my_Decrypt(encLine, "another key"))

    End Sub

    <Fact>
    Public Sub Parse_Page_Data_Gives_Nothing_When_A_Marker_Is_Missing()

        Assert.Equal("2026-12-14", Parse_Page_Data("x #last-upd: 2026-12-14 # #y#", "#last-upd:|#", False, True, False, True))
        ' The start marker is there but no end marker follows it.
        Assert.Equal("", Parse_Page_Data("#last-upd:2026-12-14", "#last-upd:|#", False, True, False, True))
        ' No start marker at all.
        Assert.Equal("", Parse_Page_Data("2026-12-14#", "#last-upd:|#", False, True, False, True))
        Assert.Equal("a.example", Parse_Page_Data("http://a.example/ping", "http://|/", False, False, False, True))

    End Sub

    <Fact>
    Public Sub Thread_Max_Missing_Or_Out_Of_Range_Falls_Back()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        frm.TextBox_URL.Text = "mysite.com"

        ' A missing key falls back to 4 threads, as does 0; 50 comes down to 10.
        Assert.Equal(4, Max_Threads(frm, ""))
        Assert.Equal(4, Max_Threads(frm, "thread_max=0"))
        Assert.Equal(10, Max_Threads(frm, "thread_max=50"))
        frm.Close()

    End Sub

    <Fact>
    Public Sub Offline_The_DB_On_Disk_Is_Used_And_A_Corrupted_One_Refused()

        Prepare(False)
        ' The first site precedes any type marker and counts as a website; "#type.edugov#" puts
        ' the rest under EDU / GOV; the line without a pipe is skipped; a.example appears twice.
        Write_DB("#db.version#v9#" & vbLf & "#db.start#", "w.example|http://w.example/w", "#type.edugov#", "line without a pipe", "a.example|http://a.example/x?u=[url]", "a.example|http://a.example/y", "b.example|http://b.example/z")
        Dim frm As Form_Main = Show_Form()

        Assert.Equal({"w.example", "a.example", "b.example"}, frm.ListView_PING.Items.Cast(Of ListViewItem).Select(Function(dbItem) dbItem.SubItems(1).Text))
        Assert.Equal("Website", frm.ListView_PING.Items(0).SubItems(2).Text)
        ' Only the first URL of the repeated name is kept.
        Assert.Equal("http://a.example/x?u=[url]", SPM_DB("a.example"))
        Assert.Equal("Social media / bookmarking [0]   EDU / GOV [2]", frm.Label_DB_Totals2.Text)
        Assert.Equal("v9", frm.Label_DB_Update.Text)
        Assert.Equal("SEO Ping Master v1.10 - 3 sites", frm.Text)
        Assert.Empty(Messages)

        ' A file cut off before "#db.end#" must be refused.
        IO.File.WriteAllText(DAT_Path & "seo_ping_master.db", "#db.version#v9#" & vbLf & "#db.start#" & vbLf & "cut short")
        frm.Button_Update_DB.PerformClick()
        Assert.Equal({"ERROR: seo_ping_master.db is corrupted"}, Messages)
        Assert.Equal("ERROR", frm.Label_DB_Update.Text)
        frm.Close()

    End Sub

    <Fact>
    Public Sub Update_DB_Downloads_Again_Only_When_The_Version_Changes()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        Dim dataPath As String = IO.Path.Combine(Stub_Root, "www.fennomex.com", "data")

        Requests.GetStringBuilder.Clear()
        frm.Button_Update_DB.PerformClick()
        ' An unchanged last-upd value means only the small update file is fetched.
        Assert.Contains("seo_ping_master-upd.txt", Requests.ToString)
        Assert.DoesNotContain("seo_ping_master-db.txt", Requests.ToString)

        ' A newer last-upd value on the server makes the next update download the full DB again.
        IO.File.WriteAllText(IO.Path.Combine(dataPath, "seo_ping_master-upd.txt"), "#last-upd:2026-12-15#")
        Dim dbText As String = IO.File.ReadAllText(IO.Path.Combine(dataPath, "seo_ping_master-db.txt"))
        IO.File.WriteAllText(IO.Path.Combine(dataPath, "seo_ping_master-db.txt"), dbText.Replace("v1.0 (2026-12-14)", "v1.1 (2026-12-15)"))
        frm.Button_Update_DB.PerformClick()
        Assert.Contains("seo_ping_master-db.txt", Requests.ToString)
        Assert.Equal("v1.1 (2026-12-15)", frm.Label_DB_Update.Text)
        Assert.Equal("2026-12-15", Config_Read("db_upd", "", True))
        frm.Close()

    End Sub

    <Fact>
    Public Sub Submit_Needs_An_Url_And_A_DB()

        Prepare(False)
        Dim frm As Form_Main = Show_Form()
        Messages.Clear()

        frm.Button_Submit.PerformClick()
        frm.TextBox_URL.Text = "mysite.com"
        frm.Button_Submit.PerformClick()
        ' No URL, then a URL but no DB: each stops with its own message before any report.
        Assert.Equal({"Insert an url", "ERROR: db not found."}, Messages)
        Assert.False(IO.Directory.Exists(DAT_Path & "report"))
        frm.Close()

    End Sub

    <Fact>
    Public Sub Check_For_Updates_Compares_Versions_And_Offers_A_Newer_One()

        Prepare(True)
        Dim frm As Form_Main = Show_Form()
        frm.Timer_Update.Stop()
        Dim infoPath As String = IO.Path.Combine(Stub_Root, "www.fennomex.com", "data", "seo_ping_master-info.txt")

        ' 1.9 is older than 1.10 in a Version compare, though it sorts after it as text.
        IO.File.WriteAllText(infoPath, "#latest-ver:1.9#")
        frm.Button_Update_Software.PerformClick()
        Assert.Equal("You have the latest version of SEO Ping Master (1.10)", Messages.Last)
        Assert.False(frm.Timer_Close.Enabled)

        IO.File.WriteAllText(infoPath, "#latest-ver:1.11#" & vbLf & "#latest-url:http://www.fennomex.com/?adsource=spmupd#")
        Answer = DialogResult.Yes
        frm.Button_Update_Software.PerformClick()
        Assert.StartsWith("A new version of SEO Ping Master is available: 1.11", Messages.Last)
        ' Accepting the newer version starts Timer_Close; it is stopped so the test can go on.
        Assert.True(frm.Timer_Close.Enabled)
        frm.Timer_Close.Stop()

        IO.File.Delete(infoPath)
        ' The site data now returns 404, so the check returns False, and being silent it shows
        ' nothing.
        Assert.False(WEB_CheckUpdate(True, Nothing))
        frm.Button_Update_Software.PerformClick()
        Assert.Equal("Cannot check for updates, try again later.", Messages.Last)
        ' Three boxes in all: up to date, new version, and cannot check.
        Assert.Equal(3, Messages.Count)
        frm.Close()

    End Sub

    <Fact>
    Public Sub Start_Warns_When_The_Program_Is_Not_The_Released_One()

        Prepare(True)
        ' Adds a hash marker for this version that differs from the executable's own hash, as the
        ' warning shows.
        IO.File.AppendAllText(IO.Path.Combine(Stub_Root, "www.fennomex.com", "data", "seo_ping_master-info.txt"), "#md5-1.10:00000000000000000000000000000000#")
        Dim frm As Form_Main = Show_Form()

        Assert.StartsWith("WARNING: this copy of SEO Ping Master 1.10 is not the released one.", Messages.Single)
        Assert.Contains("[WARNING] WEB_Verify_MD5_EXE", Read_Log())
        frm.Close()

    End Sub

End Class
