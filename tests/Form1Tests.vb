' Drives Form1 as the program joins it, against the stand-in update server from stubs/ on 127.0.0.1.
Public Class Form1Tests
    Implements IClassFixture(Of Form1Tests.Server)

    Const Url As String = "http://127.0.0.1:8765/"
    Shared ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Climbs four folders up from the test output folder to the repository's stubs/server folder,
    ''' which holds the version.txt, updates.txt and Installer.exe these tests fetch.
    ''' </summary>
    Shared ReadOnly Served As String = IO.Path.GetFullPath(IO.Path.Combine(Here, "..", "..", "..", "..", "stubs", "server"))

    ' Starts the stand-in update server for these tests and stops it after them
    Public Class Server
        Implements IDisposable

        ''' <summary>
        ''' The field initializer starts Python's built-in HTTP server on port 8765, bound to
        ''' loopback, before the constructor body runs; the quotes keep a folder path with spaces as
        ''' one argument.
        ''' </summary>
        ReadOnly python As Process = Process.Start("python3", "-m http.server 8765 --bind 127.0.0.1 --directory """ & Served & """")

        Public Sub New()
            ' Polls up to 51 times, 100 ms apart (about five seconds), until version.txt
            ' downloads; if it never does, the loop simply ends and the tests run anyway.
            For i As Int32 = 0 To 50
                Try
                    Call New Net.WebClient().DownloadString(Url & "version.txt")
                    Exit For
                Catch ex As Net.WebException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' xUnit builds this fixture once for the class and disposes it after the last test, so
            ' one server serves every test.
            python.Kill()
        End Sub

    End Class

    ' Shows Form1 with the fields that its arguments set: a version file holding 1.0 and the server's URLs, then the pairs given
    Shared Function Start(ParamArray fields() As String) As Form1
        ' Every form gets version 1.0 in old.txt by default, and the tests expect the served
        ' version to count as newer.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "old.txt"), "1.0")
        ' Callbacks posted to this thread's context then run when Pump calls DoEvents.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New Form1
        ' Defaults come first, so a later pair naming the same field wins: Start("fileVersion",
        ' "new.txt") sets old.txt, then new.txt.
        fields = {"fileVersion", "old.txt", "versionUrl", Url & "version.txt", "updateTextUrl", Url & "updates.txt"}.Concat(fields).ToArray
        For i As Int32 = 0 To fields.Length - 1 Step 2
            ' Each even entry names a private instance field of Form1 and the next entry is its
            ' string value.
            GetType(Form1).GetField(fields(i), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, fields(i + 1))
        Next
        ' The fields are set before Show, so code that runs as the form appears already sees them.
        form.Show()
        Return form
    End Function

    ' Runs the window's messages until done holds, 20 seconds at most
    Shared Sub Pump(done As Func(Of Boolean))
        Dim stopAt As Date = Now.AddSeconds(20)
        ' Timing out does not fail the test; the asserts after each Pump decide.
        While Not done() AndAlso Now < stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Sub UpToDateClosesByItself()
        ' Copying the served version makes the local one equal, so Update.exe, run as its own
        ' process, should exit with code 0 within 15 seconds and no clicks.
        IO.File.WriteAllText(IO.Path.Combine(Here, "current.txt"), IO.File.ReadAllText(IO.Path.Combine(Served, "version.txt")))
        Using update As Process = Process.Start(IO.Path.Combine(Here, "Update.exe"), "-fileversion=current.txt -versionurl=" & Url & "version.txt")
            Assert.True(update.WaitForExit(15000))
            Assert.Equal(0, update.ExitCode)
        End Using
    End Sub

    <Fact>
    Sub UpdateAvailableShowsNotesAndButton()
        Dim form As Form1 = Start()
        ' The enabled update button marks the end of the version check.
        Pump(Function() form.ButtonUpdate.Enabled)
        Assert.Equal("There are new updates available.", form.Label1.Text)
        Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(Served, "updates.txt")), form.TextBox1.Text)
        Assert.True(form.ButtonUpdate.Visible)
        form.Close()
    End Sub

    <Fact>
    Sub FirstRunCreatesEmptyVersionFile()
        Dim versionFile As String = IO.Path.Combine(Application.StartupPath, "new.txt")
        IO.File.Delete(versionFile)
        Dim form As Form1 = Start("fileVersion", "new.txt")
        ' Checked before any pumping, so the empty file exists once Show returns.
        Assert.Equal(0L, New IO.FileInfo(versionFile).Length)
        Pump(Function() form.ButtonUpdate.Enabled)
        Assert.Equal("There are new updates available.", form.Label1.Text)
        form.Close()

        ' Without a version file name it checks the built-in version
        form = Start("fileVersion", "")
        Pump(Function() form.ButtonUpdate.Enabled)
        Assert.Equal("There are new updates available.", form.Label1.Text)
        form.Close()
    End Sub

    <Fact>
    Sub DownloadAndInstallEndsCallerAndStartsInstaller()
        Dim download As String = IO.Path.Combine(Application.StartupPath, "update_tmp.exe")
        Dim trace As String = IO.Path.ChangeExtension(download, "log")
        IO.File.Delete(download)
        IO.File.Delete(trace)
        ' A sleeping process stands for the caller whose id Form1 receives, so the test can see
        ' whether it gets ended.
        Using caller As Process = Process.Start("sleep", "60")
            ' A failed download leaves the caller running
            Dim form As Form1 = Start("updateFileUrl", Url & "missing.exe", "processID", caller.Id.ToString)
            Pump(Function() form.ButtonUpdate.Enabled)
            form.ButtonUpdate.PerformClick()
            ' A file missing on the server makes the download fail.
            Pump(Function() form.Label1.Text = "Connection Error")
            Assert.Equal("Connection Error", form.Label1.Text)
            Assert.False(caller.HasExited)
            form.Close()

            form = Start("updateFileUrl", Url & "Installer.exe", "processID", caller.Id.ToString)
            Pump(Function() form.ButtonUpdate.Enabled)
            form.ButtonUpdate.PerformClick()
            Pump(Function() form.IsDisposed)
            Assert.True(form.IsDisposed)
            ' The download lands as update_tmp.exe beside the program and must match the served
            ' installer byte for byte.
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Served, "Installer.exe")), IO.File.ReadAllBytes(download))
            Assert.True(caller.HasExited)
        End Using
        ' The installer logs next to its own path, giving update_tmp.log, and may finish after the
        ' form closes, hence the wait.
        Pump(Function() IO.File.Exists(trace))
        Assert.True(IO.File.Exists(trace))
    End Sub

    ''' <summary>
    ''' Port 1 refuses the connection; the second value is not a URL at all.
    ''' </summary>
    <Theory>
    <InlineData("http://127.0.0.1:1/version.txt")>
    <InlineData("no url")>
    Sub ConnectionErrorGivesAdvice(versionUrl As String)
        Dim form As Form1 = Start("versionUrl", versionUrl)
        Pump(Function() form.Label1.Text = "Connection Error")
        Assert.Equal("Connection Error", form.Label1.Text)
        Assert.Contains("Check you internet connection or firewall.", form.TextBox1.Text)
        form.Close()
    End Sub

    <Fact>
    Sub CancelCloses()
        Dim form As Form1 = Start()
        form.ButtonCancel.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Sub CountdownClosesAndDownloadStopsIt()
        ' Calling the Timer's protected OnTick raises Tick at once, with no real waiting.
        Dim tick As Reflection.MethodInfo = GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim form As Form1 = Start()
        tick.Invoke(form.Timer1, {EventArgs.Empty})
        Assert.Equal("Software Update [30]", form.Text)
        ' The first tick shows 30; thirty more count down and close the form.
        For i As Int32 = 1 To 30
            tick.Invoke(form.Timer1, {EventArgs.Empty})
        Next
        Assert.True(form.IsDisposed)

        form = Start()
        Pump(Function() form.ButtonUpdate.Enabled)
        form.ButtonUpdate.PerformClick()
        ' Starting an update stops the countdown.
        Assert.False(form.Timer1.Enabled)
        form.Close()
    End Sub

End Class
