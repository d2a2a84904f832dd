Imports System.IO
Imports System.Net
Imports System.ComponentModel

Public Class patchfinder
    ''' <summary>
    ''' Declared WithEvents so its DownloadProgressChanged and DownloadFileCompleted events reach
    ''' the handlers below; the same instance serves both the first patch download and the retry.
    ''' </summary>
    Private WithEvents wclient As New WebClient
    ''' <summary>
    ''' Label3 holds the chosen folder, which both the version check and the patch command read
    ''' later, so Button2 is enabled only after a folder has been picked.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FolderBrowserDialog1.ShowDialog()
        Label3.Text = FolderBrowserDialog1.SelectedPath
        Button2.Enabled = True
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The folder is accepted only if the executable exists under bin; that same file is then
        ' read for its version number.
        If Not My.Computer.FileSystem.FileExists(Label3.Text + "/bin/trainz.exe") Then
            MsgBox("The selected folder does not contain a Trainz installation. Please click Select Trainz installation folder and select the correct path", MsgBoxStyle.Critical, "Error")
        Else
            Dim executable As FileInfo = My.Computer.FileSystem.GetFileInfo(Label3.Text + "/bin/trainz.exe")
            Dim temp As String
            ' GetTempFileName creates the file, so it is deleted first, because DownloadFile by
            ' default refuses to overwrite an existing file.
            temp = My.Computer.FileSystem.GetTempFileName()
            My.Computer.FileSystem.DeleteFile(temp, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            Try
                ' The downloaded page text is kept and later searched for the installed build
                ' number.
                My.Computer.Network.DownloadFile("http://www.auran.com/servicepacks/", temp)
            Catch ex As Exception
                MsgBox("Unable to download the list of patches." + Chr(13) + "Message:" + ex.Message, MsgBoxStyle.Critical, "Error")
                Exit Sub
            End Try
            Dim html As String
            html = My.Computer.FileSystem.ReadAllText(temp)
            Dim verinfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(executable.FullName)
            ' The build number is the fourth part of the executable's file version. Three builds
            ' get fixed patch names or a message, one more is offered a choice, and any other
            ' build is looked up in the page.
            If verinfo.FilePrivatePart = 38869 Then
                MsgBox("Your edition requires a patch from an external site. Please click Help to be directed to the relevant page.", MsgBoxStyle.MsgBoxHelp, "External Patch Required")
            ElseIf verinfo.FilePrivatePart = 46957 Then
                Label5.Text = "46957_to_48249.exe"
                Button3.Enabled = True
            ElseIf verinfo.FilePrivatePart = 47059 Then
                Label5.Text = "47059_to_48249.exe"
                Button3.Enabled = True
            Else
                If verinfo.FilePrivatePart = 44088 Then
                    ' Yes fixes the patch name and returns before the page lookup; No falls
                    ' through to that lookup, like any other build.
                    If MsgBox("Your current build is eligible for the Multiplayer Beta patch. Be aware that this will disable compatibility mode. Do you wish to download this patch? (Yes = Download Multiplayer Beta patch,No=Download non-multiplayer hotfix patch", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Patch Choice") = MsgBoxResult.Yes Then
                        Label5.Text = "44088_to_46170.exe"
                        Button3.Enabled = True
                        Exit Sub
                    End If
                End If
                ' Takes 18 characters starting at the first match of the build number, the same
                ' length as fixed names such as 46957_to_48249.exe. If the number is absent,
                ' IndexOf returns -1 and Substring throws, as it also does when fewer than 18
                ' characters remain; either way the Catch reports that no patch was found.
                Try
                    'should be filename. 
                    Label5.Text = html.Substring(html.IndexOf(verinfo.FilePrivatePart.ToString, StringComparison.CurrentCulture), 18)
                    Button3.Enabled = True
                Catch ex As Exception
                    Label5.Text = "No Patches found for your build"
                    Button3.Enabled = False
                End Try
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' A label containing "style" means the 18-character slice came from page markup rather
        ' than a file name; that case is treated as already fully patched.
        If Label5.Text.Contains("style") Then
            MsgBox("It appears that you already have the latest patch installed. The tool will not attempt to download patches for versions that are fully patched.", MsgBoxStyle.Critical, "Error")
        Else
            MsgBox("Once the patching has started, do not cancel the process. Wait until the Exit button becomes available.", MsgBoxStyle.Exclamation, "Warning")
            CheckForIllegalCrossThreadCalls = False
            Label7.Text = "Downloading Patch, please wait..."
            Me.Refresh()
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
            Try
                ' The patch is saved in the temp folder under its own name, and the completion
                ' handler rebuilds this same path to run and delete it. Download errors arrive in
                ' that handler rather than in this Catch.
                wclient.DownloadFileAsync(New Uri("http://download.ts2009.com/patch/" & Label5.Text), My.Computer.FileSystem.SpecialDirectories.Temp + "\" + Label5.Text)
            Catch ex As Exception
                wclient.DownloadFileAsync(New Uri("http://download.ts2009.com/Beta/" & Label5.Text), My.Computer.FileSystem.SpecialDirectories.Temp + "\" + Label5.Text)
            End Try
        End If
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
    End Sub

    Private Sub wclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles wclient.DownloadFileCompleted
        CheckForIllegalCrossThreadCalls = False

        ' A first failure carries no user state, so it retries once from the Beta folder, tagged
        ' "Beta". A failure carrying that tag stops and re-enables the folder and lookup buttons.
        If e.Error IsNot Nothing AndAlso e.UserState Is Nothing Then
            wclient.DownloadFileAsync(New Uri("http://download.ts2009.com/Beta/" & Label5.Text), My.Computer.FileSystem.SpecialDirectories.Temp + "\" + Label5.Text, "Beta")
            Exit Sub
        ElseIf e.Error IsNot Nothing Then
            Label7.Text = "Download failed."
            MsgBox("Unable to download the patch." + Chr(13) + "Message:" + e.Error.Message, MsgBoxStyle.Critical, "Error")
            Button1.Enabled = True
            Button2.Enabled = True
            Exit Sub
        End If
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        Label7.Text = "Installing Patch, please Wait... (The program may freeze during patching)"
        My.Application.DoEvents()
        Try
            ' Runs the downloaded patch with the install folder quoted twice, once as an argument
            ' and once after /o. Shell with Wait set to True blocks until the patcher exits, which
            ' is why the form may freeze.
            Dim patchCommand As String = """" & My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Label5.Text & """ """ & Label3.Text & """ /o """ & Label3.Text & """"
            Shell(patchCommand, AppWinStyle.NormalFocus, True)
            My.Application.DoEvents()
        Catch ex As Exception
            MsgBox("Unable to launch Patching program. This may be due to a bad download, or lack of permissions." + Chr(13) + "Message:" + ex.Message)
        End Try
        Label7.Text = "Patch Complete."
        Button3.Enabled = False
        ' Deletes the downloaded patch from temp after the patcher returns, whether or not the
        ' launch succeeded.
        My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.Temp + "\" + Label5.Text, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = False
    End Sub

    Private Sub wclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles wclient.DownloadProgressChanged
        CheckForIllegalCrossThreadCalls = False
        ' Byte counts are divided by 1024 twice to show megabytes with two decimals; for example,
        ' 5,242,880 bytes shows as 5.00MB.
        Label7.Text = "Downloading Patch: " & e.ProgressPercentage.ToString & "% complete (" & FormatNumber(e.BytesReceived / 1024 / 1024, 2, TriState.True, TriState.True) & "MB Received of " & FormatNumber(e.TotalBytesToReceive / 1024 / 1024, 2, TriState.True, TriState.True) & "MB Total)"
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The title-bar help button and the Help key both open the external update link that the
    ''' earlier external-patch message refers to.
    ''' </summary>
    Private Sub patchfinder_HelpButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HelpButtonClicked, MyBase.HelpRequested
        Call Process.Start("http://updates.justflight.info/jt/TRS2009/Trainz2009Update.exe")
    End Sub
End Class
