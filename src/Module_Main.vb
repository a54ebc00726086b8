''' <summary>
''' Shared state and helpers that the rest of the program calls: paths and title, a locked log file,
''' a key=value settings file whose values are AES-encrypted unless asked plain, marker-based text
''' extraction, and HTTP fetches. Init_PRG_Data must run first, because the log, settings and write
''' check all build their paths from DAT_Path. WEB_Init_DATA downloads the site data once into
''' WEB_Site_DATA. Later calls parse that text for the licence blacklist, the latest version and its
''' download page, and the released executable's hash. The update check drives Form_Main's
''' Timer_Update and Timer_Close, and Update_LOG is where every helper sends its errors.
''' </summary>
Module Module_Main

    ''' <summary>
    ''' The closing test expects this to be True once the main window closes while a submit runs;
    ''' Prepare in the test helper resets it.
    ''' </summary>
    Public PRG_Exit As Boolean = False
    Public PRG_Loading As Boolean = False
    ''' <summary>
    ''' True when the program runs as the full version; WEB_Generate_Stats_URL reports FULL or DEMO
    ''' from it, and a failed licence leaves it False.
    ''' </summary>
    Public PRG_Donate As Boolean = False

#If DEBUG Then
    ''' <summary>
    ''' Fixed at compile time: True only in Debug builds.
    ''' </summary>
    Public DEBUG_DEV As Boolean = True
#Else
    Public DEBUG_DEV As Boolean = False
#End If

    ''' <summary>
    ''' PRG_Name, PRG_Version, PRG_Title and DAT_Path stay empty until Init_PRG_Data fills them.
    ''' </summary>
    Public PRG_Name As String = ""
    Public PRG_Version As String = ""
    Public PRG_Title As String = ""
    Public DAT_Path As String = ""

    ''' <summary>
    ''' Maps each site name in the sites DB to its URL template; the offline test shows that when a
    ''' name repeats, the first line's URL is kept.
    ''' </summary>
    Public SPM_DB As New Hashtable
    ' The maker's page for the program, until a downloaded DB names another.
    Public SPM_Site_URL As String = "http://www.fennomex.com/?adsource=spmapp"

    ' Site data of the program: "#name:value#" markers read from the maker's server.
    Public WEB_Site_DATA As String = ""
    ''' <summary>
    ''' Empty until WEB_Init_DATA parses it from the site data, and empty again if that download
    ''' fails.
    ''' </summary>
    Public PRG_LIC_BlackList As String = ""

    ''' <summary>
    ''' Tick counter and mode for Form_Main's Timer_Update; PRG_CheckUpdates resets both before it
    ''' starts the timer.
    ''' </summary>
    Public GLB_Timer_CK_count As Integer = 0
    Public GLB_Timer_CK_onlyStats As Boolean = False

    ''' <summary>
    ''' Default key for my_Cipher whenever Nothing is passed; changing it leaves every encrypted
    ''' setting and DB line already written undecryptable, so each would read back as "".
    ''' </summary>
    Private Const PRG_Key As String = "SPM#fennomex#seo.ping.master"
    ''' <summary>
    ''' Serialises log appends, so lines from several threads never interleave inside one write.
    ''' </summary>
    Private LOG_Lock As New Object

    ''' <summary>
    ''' Must run before any other helper, since they all build file paths from DAT_Path and message
    ''' box titles from PRG_Title.
    ''' </summary>
    Public Sub Init_PRG_Data(ByVal prg_Path As String)

        ' The folder of the executable plus a trailing separator, so file names can be appended
        ' directly: a path such as C:\Apps\x.exe gives C:\Apps\.
        DAT_Path = IO.Path.GetDirectoryName(prg_Path) & IO.Path.DirectorySeparatorChar
        PRG_Name = "SEO Ping Master"
        PRG_Version = "1.10"
        PRG_Title = PRG_Name & " v" & PRG_Version

    End Sub

    Public Sub Admin_Rights_Check()

        ' The program keeps its DB, settings, log and reports beside itself.
        Try
            ' Writing and then deleting a scratch file probes write access; any exception is
            ' logged and the user warned, but the program goes on.
            IO.File.WriteAllText(DAT_Path & "SEO_Ping_Master.tmp", PRG_Name)
            IO.File.Delete(DAT_Path & "SEO_Ping_Master.tmp")
        Catch ex As Exception
            Update_LOG("[ERROR] Admin_Rights_Check: " & ex.Message, False, "", False)
            my_MsgBox("Cannot write in " & DAT_Path & vbCrLf & "Run the program as administrator or move it to a folder you can write in.", MessageBoxIcon.Warning, False)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one timestamped line, "yyyy-MM-dd HH:mm:ss text"; log_New True truncates the file
    ''' first; an empty log_File means the default log in DAT_Path.
    ''' </summary>
    Public Sub Update_LOG(ByVal log_Text As String, ByVal log_Show As Boolean, ByVal log_File As String, ByVal log_New As Boolean)

        If log_File = "" Then log_File = DAT_Path & "SEO_Ping_Master.log"

        ' The submit threads write here too.
        SyncLock LOG_Lock
            Try
                ' The second argument is append, so Not log_New appends normally and overwrites
                ' only for a new log; any write error is swallowed, so logging never throws.
                Dim logWrite As New IO.StreamWriter(log_File, Not log_New)
                logWrite.WriteLine(my_Get_Date(DateTime.MinValue) & " " & my_Get_Time(DateTime.MinValue) & " " & log_Text)
                logWrite.Close()
            Catch ex As Exception
            End Try
        End SyncLock

        ' The box is shown after the lock is released, so a dialog waiting on the user does not
        ' hold up logging from other threads.
        If log_Show Then my_MsgBox(log_Text, MessageBoxIcon.Information, False)

    End Sub

    ''' <summary>
    ''' Every message box goes through here with PRG_Title as caption; callers that pass msg_YesNo
    ''' compare the result with DialogResult.Yes.
    ''' </summary>
    Public Function my_MsgBox(ByVal msg_Text As String, ByVal msg_Icon As MessageBoxIcon, ByVal msg_YesNo As Boolean) As DialogResult

        Return MessageBox.Show(msg_Text, PRG_Title, If(msg_YesNo, MessageBoxButtons.YesNo, MessageBoxButtons.OK), msg_Icon)

    End Function

    ''' <summary>
    ''' Returns the first line whose key matches, trimmed and decrypted unless cfg_Plain; for
    ''' example "thread_max=50" read plain gives "50". A missing file or key, a failed decrypt, or
    ''' any error gives "".
    ''' </summary>
    Public Function Config_Read(ByVal cfg_Key As String, ByVal cfg_File As String, ByVal cfg_Plain As Boolean) As String

        ' The settings file holds one "key=value" a line.
        If cfg_File = "" Then cfg_File = DAT_Path & "SEO_Ping_Master.cfg"

        Try
            If IO.File.Exists(cfg_File) Then
                For Each cfgLine As String In IO.File.ReadAllLines(cfg_File)
                    ' Matching on the key plus "=" keeps a key from matching a longer key that
                    ' starts with it.
                    If cfgLine.StartsWith(cfg_Key & "=") Then
                        cfgLine = cfgLine.Substring(cfg_Key.Length + 1).Trim
                        If cfg_Plain Then Return cfgLine
                        ' A value that does not decrypt with the default key comes back as "".
                        Return my_Decrypt(cfgLine, Nothing)
                    End If
                Next
            End If
        Catch ex As Exception
            Update_LOG("[ERROR] Config_Read: " & ex.Message, False, "", False)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Rewrites the whole file: every line for the key is removed and one new line appended at the
    ''' end, so repeated saves never leave duplicates. Errors are logged and shown only if
    ''' cfg_Show_Error.
    ''' </summary>
    Public Sub Config_Save(ByVal cfg_Key As String, ByVal cfg_Value As String, ByVal cfg_File As String, ByVal cfg_Show_Error As Boolean, ByVal cfg_Plain As Boolean)

        If cfg_File = "" Then cfg_File = DAT_Path & "SEO_Ping_Master.cfg"
        ' my_Encrypt returns "" on failure, so a failed encryption saves an empty value rather
        ' than the plain text.
        If Not cfg_Plain Then cfg_Value = my_Encrypt(cfg_Value, Nothing)

        Try
            Dim cfgLines As New List(Of String)
            If IO.File.Exists(cfg_File) Then cfgLines.AddRange(IO.File.ReadAllLines(cfg_File))
            cfgLines.RemoveAll(Function(cfgLine) cfgLine.StartsWith(cfg_Key & "="))
            cfgLines.Add(cfg_Key & "=" & cfg_Value)
            IO.File.WriteAllLines(cfg_File, cfgLines)
        Catch ex As Exception
            Update_LOG("[ERROR] Config_Save: " & ex.Message, cfg_Show_Error, "", False)
        End Try

    End Sub

    Public Function Parse_Page_Data(ByVal pg_Data As String, ByVal pg_Markers As String, ByVal pg_Keep_Markers As Boolean, ByVal pg_Trim As Boolean, ByVal pg_Ignore_Case As Boolean, ByVal pg_First As Boolean) As String

        ' The text between the start marker and the next end marker, "" when either is missing.
        Try
            ' Markers cannot themselves contain "|"; a markers string without one makes
            ' pgMarker(1) throw, which the Catch turns into "".
            Dim pgMarker() As String = pg_Markers.Split("|")
            Dim pgCompare As StringComparison = If(pg_Ignore_Case, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)

            Dim pgStart As Integer = If(pg_First, pg_Data.IndexOf(pgMarker(0), pgCompare), pg_Data.LastIndexOf(pgMarker(0), pgCompare))
            If pgStart < 0 Then Return ""
            pgStart += pgMarker(0).Length

            ' The search starts after the start marker, so with "#last-upd:|#" the "#" of the
            ' start marker is not taken as the end.
            Dim pgEnd As Integer = pg_Data.IndexOf(pgMarker(1), pgStart, pgCompare)
            If pgEnd < 0 Then Return ""

            Dim pgResult As String = pg_Data.Substring(pgStart, pgEnd - pgStart)
            If pg_Keep_Markers Then pgResult = pgMarker(0) & pgResult & pgMarker(1)
            If pg_Trim Then pgResult = pgResult.Trim
            Return pgResult
        Catch ex As Exception
            ' Any exception, such as Nothing for pg_Data, gives "".
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Derives a deterministic AES key and IV from the key text: SHA-256 gives 32 bytes for AES-256
    ''' and MD5 gives the 16-byte IV. Equal text with an equal key therefore always encrypts to the
    ''' same output, which lets the tests compare encrypted DB files line by line.
    ''' </summary>
    Private Function my_Cipher(ByVal my_Key As String) As Security.Cryptography.Aes

        If my_Key Is Nothing Then my_Key = PRG_Key
        Dim keyBytes() As Byte = Text.Encoding.UTF8.GetBytes(my_Key)

        Dim my_Aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
        my_Aes.Key = Security.Cryptography.SHA256.Create().ComputeHash(keyBytes)
        my_Aes.IV = Security.Cryptography.MD5.Create().ComputeHash(keyBytes)
        Return my_Aes

    End Function

    ''' <summary>
    ''' Uses Aes.Create's default mode and padding; Base64 has no line breaks, so the result fits on
    ''' one settings or DB line.
    ''' </summary>
    Public Function my_Encrypt(ByVal enc_Text As String, ByVal enc_Key As String) As String

        ' One line of Base64 text, "" on failure.
        Try
            Dim encData() As Byte = Text.Encoding.UTF8.GetBytes(enc_Text)
            Return Convert.ToBase64String(my_Cipher(enc_Key).CreateEncryptor().TransformFinalBlock(encData, 0, encData.Length))
        Catch ex As Exception
            Return ""
        End Try

    End Function

    Public Function my_Decrypt(ByVal dec_Text As String, ByVal dec_Key As String) As String

        ' "" when the text cannot be decrypted.
        Try
            Dim decData() As Byte = Convert.FromBase64String(dec_Text)
            ' Bad Base64, a wrong key or broken padding throws, and the Catch returns "".
            Return Text.Encoding.UTF8.GetString(my_Cipher(dec_Key).CreateDecryptor().TransformFinalBlock(decData, 0, decData.Length))
        Catch ex As Exception
            Return ""
        End Try

    End Function

    Public Function my_Get_Date(ByVal my_Date As Date) As String

        ' DateTime.MinValue means now.
        If my_Date = DateTime.MinValue Then my_Date = Now
        ' The invariant culture keeps log and report dates in this form whatever the system
        ' language.
        Return my_Date.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)

    End Function

    Public Function my_Get_Time(ByVal my_Date As Date) As String

        If my_Date = DateTime.MinValue Then my_Date = Now
        ' HH is the 24-hour clock.
        Return my_Date.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' A plain HttpWebRequest with a 10-second timeout; a HEAD request returns whatever body the
    ''' server sends, normally none. Any failure, including an error status that makes GetResponse
    ''' throw, is logged (shown if web_Show_Error) and gives "".
    ''' </summary>
    Public Function WEB_Get(ByVal web_URL As String, ByVal web_Show_Error As Boolean, ByVal web_No_Cache As Boolean, ByVal web_No_Proxy As Boolean, ByVal web_Keep_Alive As Boolean, ByVal web_Head_Only As Boolean) As String

        ' The body of the page, "" when the request fails.
        Try
            Dim web_Request As Net.HttpWebRequest = Net.WebRequest.Create(web_URL)
            web_Request.Timeout = 10000
            web_Request.KeepAlive = web_Keep_Alive
            web_Request.Method = If(web_Head_Only, "HEAD", "GET")
            ' Nothing forces a direct connection; otherwise the default proxy is used, which the
            ' tests point at their own server.
            If web_No_Proxy Then web_Request.Proxy = Nothing
            If web_No_Cache Then web_Request.CachePolicy = New Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.NoCacheNoStore)

            ' Using closes the response and reader even on the early Return.
            Using web_Response As Net.WebResponse = web_Request.GetResponse()
                Using web_Reader As New IO.StreamReader(web_Response.GetResponseStream())
                    Return web_Reader.ReadToEnd()
                End Using
            End Using
        Catch ex As Exception
            Update_LOG("[ERROR] WEB_Get(" & web_URL & "): " & ex.Message, web_Show_Error, "", False)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Downloads the site data only when none is held or init_Force is set; a failed download
    ''' leaves WEB_Site_DATA "", so the next unforced call tries again.
    ''' </summary>
    Public Sub WEB_Init_DATA(ByVal init_Force As Boolean)

        If WEB_Site_DATA <> "" And Not init_Force Then Exit Sub

        ' No error box, cache allowed, proxy used, no keep-alive, full GET.
        WEB_Site_DATA = WEB_Get("http://www.fennomex.com/data/seo_ping_master-info.txt", False, False, False, False, False)
        ' Blacklisted licence numbers, as "|number|number|".
        PRG_LIC_BlackList = Parse_Page_Data(WEB_Site_DATA, "#lic-blacklist:|#", False, True, False, True)

    End Sub

    Public Function WEB_CheckUpdate(ByVal ck_Silent As Boolean, ByVal ck_Version As String) As Boolean

        ' Returns whether the site data could be read. Silent checks only speak of a new version.
        If ck_Version Is Nothing Then ck_Version = PRG_Version

        ' Forced, so each check sees the current site data rather than what start-up fetched.
        WEB_Init_DATA(True)
        Dim latestVer As String = Parse_Page_Data(WEB_Site_DATA, "#latest-ver:|#", False, True, False, True)
        If latestVer = "" Then
            If Not ck_Silent Then my_MsgBox("Cannot check for updates, try again later.", MessageBoxIcon.Error, False)
            Return False
        End If

        Try
            ' System.Version compares each part as a number, so "1.9" is older than "1.10" and
            ' "1.11" newer; a version text that does not parse throws and is only logged, and the
            ' call still returns True.
            If New Version(latestVer) > New Version(ck_Version) Then
                If my_MsgBox("A new version of " & PRG_Name & " is available: " & latestVer & vbCrLf & "Download it now?", MessageBoxIcon.Question, True) = DialogResult.Yes Then
                    ' The program closes so the new version can be installed.
                    Form_Main.Timer_Close.Start()
                    ' Opens the page named by the "#latest-url:" marker; Timer_Close was started
                    ' just before so the program closes.
                    Process.Start(Parse_Page_Data(WEB_Site_DATA, "#latest-url:|#", False, True, False, True))
                End If
            ElseIf Not ck_Silent Then
                my_MsgBox("You have the latest version of " & PRG_Name & " (" & PRG_Version & ")", MessageBoxIcon.Information, False)
            End If
        Catch ex As Exception
            Update_LOG("[ERROR] WEB_CheckUpdate: " & ex.Message, False, "", False)
        End Try

        Return True

    End Function

    Public Sub PRG_CheckUpdates(ByVal ck_OnlyStats As Boolean)

        ' The first tick comes soon, Timer_Update_Tick then sets the usual interval.
        GLB_Timer_CK_onlyStats = ck_OnlyStats
        GLB_Timer_CK_count = 0
        ' A short first interval makes the first check come about two seconds after start.
        Form_Main.Timer_Update.Interval = 2000
        Form_Main.Timer_Update.Start()

    End Sub

    ''' <summary>
    ''' Compares the MD5 of the running executable with the "#md5-&lt;version&gt;:" marker of the
    ''' site data, warning the user on a mismatch; with no marker for this version nothing is
    ''' checked.
    ''' </summary>
    Public Sub WEB_Verify_MD5_EXE()

        WEB_Init_DATA(False)
        Dim md5Online As String = Parse_Page_Data(WEB_Site_DATA, "#md5-" & PRG_Version & ":|#", False, True, False, True)
        If md5Online = "" Then Exit Sub

        Try
            ' BitConverter gives "AB-CD-..." in uppercase; removing the dashes leaves 32 hex
            ' digits.
            Dim md5Exe As String = BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(IO.File.ReadAllBytes(Application.ExecutablePath))).Replace("-", "")
            ' Both sides are lowered, so the site may list the hash in either case.
            If md5Exe.ToLower <> md5Online.ToLower Then
                Update_LOG("[WARNING] WEB_Verify_MD5_EXE: " & md5Exe & " is not the released " & md5Online, False, "", False)
                my_MsgBox("WARNING: this copy of " & PRG_Name & " " & PRG_Version & " is not the released one." & vbCrLf & "Download it again from www.fennomex.com", MessageBoxIcon.Warning, False)
            End If
        Catch ex As Exception
            Update_LOG("[ERROR] WEB_Verify_MD5_EXE: " & ex.Message, False, "", False)
        End Try

    End Sub

    Public Function WEB_Generate_Stats_URL() As String

        ' The program name without spaces plus the version, URL-encoded, and FULL or DEMO from
        ' PRG_Donate.
        Return "http://www.fennomex.com/stats.aspx?RID=SPM&PID=SPM&PRG=" & System.Web.HttpUtility.UrlEncode(PRG_Name.Replace(" ", "") & PRG_Version) & "&LIC=" & If(PRG_Donate, "FULL", "DEMO")

    End Function

End Module
