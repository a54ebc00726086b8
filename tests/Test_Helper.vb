<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs Form_Main as the program does (the default instance that My.Application shows), beside a
' stubs/ server that serves the test's own copy of stubs/root, and answers the program's message boxes.
Module Test_Helper

    ''' <summary>
    ''' Text of each message box the program showed, in order.
    ''' </summary>
    Public Messages As New List(Of String)
    ''' <summary>
    ''' The result given to every message box; tests set Yes to accept prompts.
    ''' </summary>
    Public Answer As DialogResult = DialogResult.OK
    ''' <summary>
    ''' Receives console output, where Stub_Server prints each request it serves.
    ''' </summary>
    Public Requests As IO.StringWriter
    Public Stub_Root As String

    Private Stub_Listener As Net.Sockets.TcpListener
    Private Answer_Timer As Timer

    ' Cleans the program's folder and state; with_Server False leaves the proxy on a closed port,
    ' so every request fails at once as it does offline.
    Public Sub Prepare(ByVal with_Server As Boolean)

        ' Clearing the default instance makes the next access create a new Form_Main.
        My.MyProject.Forms.Form_Main = Nothing
        Init_PRG_Data(Application.ExecutablePath)
        Dim prgFolder As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
        ' File.Delete does not throw for a missing file, so each name is removed unconditionally.
        For Each datFile As String In {"seo_ping_master.db", "SEO_Ping_Master.cfg", "SEO_Ping_Master.log", "SEO_Ping_Master.lic", "seo_ping_master-plain.txt", "seo_ping_master-enc.txt"}
            IO.File.Delete(IO.Path.Combine(prgFolder, datFile))
        Next
        If IO.Directory.Exists(IO.Path.Combine(prgFolder, "report")) Then IO.Directory.Delete(IO.Path.Combine(prgFolder, "report"), True)
        PRG_Exit = False
        PRG_Donate = False
        WEB_Site_DATA = ""
        Messages.Clear()
        Answer = DialogResult.OK

        ' Removes the previous test's copy of the served files before making a new one.
        If Stub_Root <> "" Then IO.Directory.Delete(Stub_Root, True)
        Stub_Root = IO.Path.Combine(IO.Path.GetTempPath(), "spm_root_" & Guid.NewGuid.ToString("N"))
        My.Computer.FileSystem.CopyDirectory(IO.Path.Combine(Source_Path(), "stubs", "root"), Stub_Root)
        Requests = New IO.StringWriter
        ' Synchronized, because the server answers on thread-pool threads.
        Console.SetOut(IO.TextWriter.Synchronized(Requests))
        If Stub_Listener IsNot Nothing Then Stub_Listener.Stop()
        ' Port 0 lets the system choose a free port.
        Stub_Listener = Stub_Server.Start(0, Stub_Root)
        Dim stubPort As Integer = CType(Stub_Listener.LocalEndpoint, Net.IPEndPoint).Port
        If Not with_Server Then Stub_Listener.Stop()
        ' Requests that do not clear their proxy go through this address.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & stubPort)

    End Sub

    Public Function Show_Form() As Form_Main

        ' MessageBox.Show blocks the test, but this timer still ticks inside the dialog's message
        ' loop and answers it.
        Answer_Timer = New Timer With {.Interval = 50}
        AddHandler Answer_Timer.Tick, AddressOf Answer_Messages
        Answer_Timer.Start()
        Dim frm As Form_Main = My.MyProject.Forms.Form_Main
        frm.Show()
        Return frm

    End Function

    Private Sub Answer_Messages(ByVal sender As Object, ByVal e As EventArgs)

        For Each msgForm As Form In Application.OpenForms.Cast(Of Form).ToArray
            If msgForm.GetType.Name = "MessageBoxForm" Then
                ' Reads the dialog's private text field by reflection, then closes it with Answer.
                Messages.Add(CStr(msgForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(msgForm)))
                msgForm.DialogResult = Answer
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pumps messages while waiting so the form's timers can tick; returns the final state of the
    ''' condition.
    ''' </summary>
    Public Function Wait_For(ByVal wait_Done As Func(Of Boolean), ByVal wait_Seconds As Integer) As Boolean

        Dim waitEnd As DateTime = Now.AddSeconds(wait_Seconds)
        While Not wait_Done() And Now < waitEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return wait_Done()

    End Function

    ''' <summary>
    ''' Climbs parent folders from the test binaries until one holds stubs.
    ''' </summary>
    Public Function Source_Path() As String

        Dim srcPath As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.Directory.Exists(IO.Path.Combine(srcPath, "stubs"))
            srcPath = IO.Path.GetDirectoryName(srcPath.TrimEnd(IO.Path.DirectorySeparatorChar))
        End While
        Return srcPath

    End Function

    Public Function Read_Log() As String

        Return If(IO.File.Exists(DAT_Path & "SEO_Ping_Master.log"), IO.File.ReadAllText(DAT_Path & "SEO_Ping_Master.log"), "")

    End Function

End Module
