Imports System.Net

Public Class Form1

    ''' <summary>
    ''' One WebClient serves every download here, so its completed and progress events drive the
    ''' whole flow: version check, update text, then the update file.
    ''' </summary>
    Private WithEvents WC As New WebClient
    Dim fileVersion As String = ""
    Dim currentVersion As String = "1.0"
    Dim versionUrl As String = "http://updates.example/app/version.txt"
    Dim updateFileUrl As String = ""
    Dim updateTextUrl As String = "http://updates.example/app/updates.txt"
    Dim processID As String = ""
    Dim countdown As Integer = 0

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Command line arguments
        For Each arg As String In My.Application.CommandLineArgs
            Dim args() As String = Split(arg, "=", 2)
            ' Keys are lowercased before matching, so "-VersionUrl" also works; unrecognised keys
            ' are ignored.
            Select Case args(0).ToLower
                ' arguments
                Case "-fileversion"
                    fileVersion = args(1).Replace(vbCr, "").Replace(vbLf, "").Trim ' Filename of the version number
                Case "-versionurl"
                    versionUrl = args(1).Replace(vbCr, "").Replace(vbLf, "").Trim ' URL with version number
                Case "-updatefileurl"
                    updateFileUrl = args(1).Replace(vbCr, "").Replace(vbLf, "").Trim ' URL with update
                Case "-processid"
                    processID = args(1).Replace(vbCr, "").Replace(vbLf, "").Trim ' Program ID to close
                Case "-updatetexturl"
                    updateTextUrl = args(1).Replace(vbCr, "").Replace(vbLf, "").Trim ' URL with update text
            End Select
        Next

    End Sub

    ''' <summary>
    ''' If fileVersion is empty, the path is just the startup folder, so File.Exists is false and
    ''' the ElseIf is skipped; currentVersion then keeps "1.0". A newly created empty file also
    ''' leaves it at "1.0".
    ''' </summary>
    Private Sub Form1_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

        ' Current version
        If (IO.File.Exists(Application.StartupPath + "\" + fileVersion)) Then
            ' Read current version number from file
            currentVersion = IO.File.ReadAllText(Application.StartupPath + "\" + fileVersion)
        ElseIf fileVersion <> "" Then
            ' File doesn't exist create empty file
            IO.File.Create(Application.StartupPath + "\" + fileVersion).Close()
        End If

        ' Download new version number and check if an update is available
        Try
            ' The call only starts the download, and its result arrives in
            ' DownloadStringCompleted. This Catch sees only errors raised while starting, such as
            ' a malformed URI. Network failures surface later, when e.Result is read.
            WC.DownloadStringAsync(New Uri(versionUrl))
        Catch ex As Exception
            ' Error
            Label1.Text = "Connection Error"
            TextBox1.Text = "There was a error downloading the update." + vbCrLf + "Check you internet connection or firewall."
        End Try

    End Sub

    ''' <summary>
    ''' This fires for the file download as well, since both downloads share WC.
    ''' </summary>
    Private Sub WC_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles WC.DownloadProgressChanged

        ' Update progress bar
        ProgressBar1.Value = e.ProgressPercentage

    End Sub

    Private Sub DownloadStringCompleted(ByVal sender As Object, ByVal e As DownloadStringCompletedEventArgs) Handles WC.DownloadStringCompleted

        Try
            ' Reading e.Result rethrows any download error into the Catch below. The comparison is
            ' exact text after trimming, so "1.0" matches "1.0\r\n". Any difference, even a lower
            ' server number, counts as an update.
            If (currentVersion.Trim = e.Result.Trim) Then
                ' Latest version
                Label1.Text = "You are using the latest version."
                ' The loop runs 21 times at 100 ms each, about 2.1 s. DoEvents keeps the label
                ' painted while the UI thread sleeps.
                For i As Int32 = 0 To 20 '2 seconds countdown
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                Next
                Me.Close()
            Else
                ' New version
                Label1.Text = "There are new updates available."
                ' This repaints the label before the blocking download of the update text.
                Application.DoEvents()
                DownloadUpdatetext()
                ButtonUpdate.Enabled = True
                ButtonUpdate.Visible = True
            End If
        Catch ex As Exception
            ' Error
            Label1.Text = "Connection Error"
            TextBox1.Text = "There was a error downloading the update." + vbCrLf + "Check you internet connection or firewall."
        End Try

    End Sub

    Public Sub DownloadUpdatetext()

        ' This is a synchronous download on the UI thread. Its exceptions propagate to the Catch
        ' in DownloadStringCompleted.
        TextBox1.Text = WC.DownloadString(updateTextUrl)
        TextBox1.SelectionLength = 0

    End Sub

    Private Sub ButtonUpdate_Click(sender As System.Object, e As System.EventArgs) Handles ButtonUpdate.Click

        'Stop countdown
        Timer1.Stop()
        ' Stopping the countdown keeps Timer1_Tick from closing the form in the middle of a
        ' download.
        Timer1.Enabled = False

        ' Disable button
        ButtonUpdate.Enabled = False

        ' Download update file (update_tmp.exe)
        Label1.Text = "Downloading Updates"
        ProgressBar1.Value = 0
        Try
            ' The returned task is not awaited. Completion and failures are handled in
            ' DownloadFileCompleted, and the Catch covers only errors thrown before the download
            ' starts, such as an empty or malformed updateFileUrl.
            WC.DownloadFileTaskAsync(New Uri(updateFileUrl), Application.StartupPath + "\update_tmp.exe")
        Catch ex As Exception
            ' Error
            Label1.Text = "Connection Error"
            TextBox1.Text = "There was a error downloading the update." + vbCrLf + "Check you internet connection or firewall."
        End Try

    End Sub

    Private Sub DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles WC.DownloadFileCompleted

        ' On failure the method returns without restarting, and ButtonUpdate stays disabled.
        If e.Error IsNot Nothing Then
            ' Error
            Label1.Text = "Connection Error"
            TextBox1.Text = "There was a error downloading the update." + vbCrLf + "Check you internet connection or firewall."
            Return
        End If
        Label1.Text = "Restarting the Software"
        Application.DoEvents()
        RestartSoftware()

    End Sub

    Public Sub RestartSoftware()

        ' Close software
        Try
            ' An empty or non-numeric processID, or a process that has already exited, throws here
            ' and is silently ignored, so the kill step is simply skipped.
            Process.GetProcessById(CInt(processID)).Kill()
        Catch ex As Exception

        End Try
        ' The loop runs 11 times at 100 ms each, about 1.1 s. This gives the killed process time
        ' to exit before the downloaded file starts.
        For i As Int32 = 0 To 10 '1 seconds countdown
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
        Next

        ' Replace file
        Process.Start(Application.StartupPath + "\update_tmp.exe")
        Me.Close()

    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click

        Me.Close()

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        ' Tick n shows 30 minus n, counting from 30 down to 1. On the 31st tick countdown is 30,
        ' and the form closes.
        If Not countdown < 30 Then Me.Close()
        Text = "Software Update [" & (30 - countdown).ToString & "]"
        countdown += 1

    End Sub

End Class
