Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports PC_Information_Application
Imports Xunit

' The servicepacks stand-in on a port and folder of the tests' own, as the proxy, with the
' Multiplayer Beta patch only on the Beta server, and Trainz folders of the builds that the tests ask for.
Public Class StandIns
    Implements IDisposable

    ''' <summary>
    ''' A fresh random folder under the temp path holds every patch and Trainz folder the tests
    ''' make, and Dispose deletes it with all its contents.
    ''' </summary>
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly server As Diagnostics.Process
    ''' <summary>
    ''' The test output folder, where trainz.exe and servicepacks.exe must sit beside the test
    ''' assembly.
    ''' </summary>
    Private ReadOnly stubs As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        Dim patches = Directory.CreateDirectory(Path.Combine(Root, "patches")).FullName
        For Each name In {"45123_to_48249.exe", "44088_to_44531.exe"}
            File.Copy(Path.Combine(stubs, "trainz.exe"), Path.Combine(patches, name))
        Next
        File.Copy(Path.Combine(stubs, "trainz.exe"), Path.Combine(Directory.CreateDirectory(Path.Combine(patches, "Beta")).FullName, "44088_to_46170.exe"))
        ' Binding to port 0 lets the system pick a free port; the listener is stopped again so the
        ' server can bind that same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The port and the quoted patches folder become the server's two arguments, in the order
        ' its Main reads them.
        server = Diagnostics.Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(stubs, "servicepacks.exe")}"" {port} ""{patches}""") With {.UseShellExecute = False})
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
        ' Polls the page up to 50 times, 200 ms apart (about 10 s), because the server process may
        ' not be listening yet; a WebException just means wait and retry.
        For attempt = 1 To 50
            Try
                Call New WebClient().DownloadString("http://www.auran.com/servicepacks/")
                Exit For
            Catch ex As WebException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    ' A Trainz folder, its path with a space, whose bin/trainz.exe is the trainz stand-in with the build in its version block.
    Public Function Trainz(ByVal build As Integer) As String
        ' Calling this twice with one build reuses and overwrites the same folder, so files left
        ' there, such as patch.log, remain.
        Dim folder = Path.Combine(Root, "trainz " & build)
        Dim bytes = File.ReadAllBytes(Path.Combine(stubs, "trainz.exe"))
        ' First throws if the signature is absent, so trainz.exe must carry a version resource.
        Dim block = Enumerable.Range(0, bytes.Length - 4).First(Function(i) BitConverter.ToUInt32(bytes, i) = &HFEEF04BDUI)
        ' Twelve bytes after the signature begin the low 32 bits of the file version; their low 16
        ' bits, little-endian, are its fourth part, so build 45123 turns 1.0.0.BUILD into
        ' 1.0.0.45123. CUShort throws for a build above 65535.
        BitConverter.GetBytes(CUShort(build)).CopyTo(bytes, block + 12)
        Directory.CreateDirectory(Path.Combine(folder, "bin"))
        File.WriteAllBytes(Path.Combine(folder, "bin", "trainz.exe"), bytes)
        Return folder
    End Function

    ''' <summary>
    ''' xUnit calls this once, after every test of the class, since the fixture is shared.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' IClassFixture gives all these tests one StandIns, so one server, one proxy setting and one Root
''' serve them all.
''' </summary>
Public Class PatchFinderTests
    Implements IClassFixture(Of StandIns)

    Private ReadOnly stands As StandIns

    Public Sub New(ByVal stands As StandIns)
        Me.stands = stands
    End Sub

    ' Runs action while a timer answers each modal window that it opens with the button named answer;
    ' returns each window's title and message.
    Private Shared Function Answering(ByVal action As Action, Optional ByVal answer As String = "OK") As List(Of String)
        Dim shown As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread; a modal window's own message loop keeps
        ' pumping while action is blocked inside it, so Tick still fires and can close that
        ' window.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       ' ToList takes a snapshot, because each click closes a form
                                       ' and changes OpenForms.
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           ' The private field msgbox_text is read by reflection;
                                           ' for a form type without it, ?. gives Nothing and only
                                           ' the title and ": " are recorded.
                                           shown.Add(box.Text & ": " & box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box))
                                           ' Removing "&" lets "Yes" match an accelerator caption
                                           ' such as "&Yes"; First throws when the window has no
                                           ' button with that text.
                                           box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
                                       Next
                                   End Sub
            ' The timer starts before action, so windows that action opens are answered; the Using
            ' disposes it once action returns, so windows opened later go unanswered.
            timer.Start()
            action()
        End Using
        Return shown
    End Function

    ' Step 1: chooses the folder in the folder dialog.
    Private Shared Function SelectFolder(ByVal finder As patchfinder, ByVal folder As String) As List(Of String)
        ' The one window expected here is the folder dialog; the timer answers it OK, so this
        ' preset path stays the selection.
        finder.FolderBrowserDialog1.SelectedPath = folder
        Return Answering(Sub() finder.Button1.PerformClick())
    End Function

    ' Steps 1 and 2: chooses the folder, then finds its patch.
    Private Shared Function FindPatch(ByVal finder As patchfinder, ByVal folder As String, Optional ByVal answer As String = "OK") As List(Of String)
        ' Step 1's windows are dropped, so only step 2's are returned and counted.
        SelectFolder(finder, folder)
        Return Answering(Sub() finder.Button2.PerformClick(), answer)
    End Function

    ' Step 3: downloads and installs, answering each message with OK, until step 1 is enabled again.
    Private Shared Function Install(ByVal finder As patchfinder) As List(Of String)
        Return Answering(Sub()
                             finder.Button3.PerformClick()
                             ' The loop pumps messages so the timer can answer windows and the
                             ' form can finish its work; after 30 s it stops without failing and
                             ' leaves the asserts to decide.
                             Dim deadline = Date.Now.AddSeconds(30)
                             Do Until finder.Button1.Enabled OrElse Date.Now > deadline
                                 Application.DoEvents()
                             Loop
                         End Sub)
    End Function

    <Fact>
    Public Sub SelectFolderShowsTheChosenFolder()
        Dim folder = stands.Trainz(45123)
        Using finder As New patchfinder
            finder.Show()
            Assert.Single(SelectFolder(finder, folder))
            Assert.Equal(folder, finder.Label3.Text)
            Assert.True(finder.Button2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FindPatchNamesThePatchForTheBuild()
        Using finder As New patchfinder
            finder.Show()
            FindPatch(finder, stands.Trainz(45123))
            Assert.Equal("45123_to_48249.exe", finder.Label5.Text)
            Assert.True(finder.Button3.Enabled)
            FindPatch(finder, stands.Trainz(46957))
            Assert.Equal("46957_to_48249.exe", finder.Label5.Text)
            FindPatch(finder, stands.Trainz(40000))
            Assert.Equal("No Patches found for your build", finder.Label5.Text)
            Assert.False(finder.Button3.Enabled)
            ' Build 44088 brings up one Patch Choice window: Yes picks the Beta-only
            ' 44088_to_46170, No the listed 44088_to_44531.
            Assert.StartsWith("Patch Choice: ", Assert.Single(FindPatch(finder, stands.Trainz(44088), "Yes")))
            Assert.Equal("44088_to_46170.exe", finder.Label5.Text)
            Assert.True(finder.Button3.Enabled)
            FindPatch(finder, stands.Trainz(44088), "No")
            Assert.Equal("44088_to_44531.exe", finder.Label5.Text)
            ' Root holds Trainz folders but no bin/trainz.exe of its own.
            Assert.Contains("does not contain a Trainz installation", Assert.Single(FindPatch(finder, stands.Root)))
            ' The service-pack page out of reach: the failure is shown, and the program goes on.
            Dim proxy = WebRequest.DefaultWebProxy
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
            Try
                Assert.StartsWith("Error: Unable to download the list of patches.", Assert.Single(FindPatch(finder, stands.Trainz(45123))))
            Finally
                WebRequest.DefaultWebProxy = proxy
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DownloadAndInstallRunsThePatchOnTheFolder()
        Dim folder = stands.Trainz(45123)
        Using finder As New patchfinder
            finder.Show()
            FindPatch(finder, folder)
            Assert.StartsWith("Warning: ", Assert.Single(Install(finder)))
            Assert.Equal("Patch Complete.", finder.Label7.Text)
            Assert.Equal($"45123_to_48249.exe {folder} /o {folder}", File.ReadAllText(Path.Combine(folder, "patch.log")).Trim())
            ' The downloaded patch must be gone from Temp once the install ends.
            Assert.False(File.Exists(Microsoft.VisualBasic.FileIO.SpecialDirectories.Temp & "\45123_to_48249.exe"))
            Assert.True(finder.Button2.Enabled)
            ' A build that the page gives only as a patch's target finds a text holding "style".
            FindPatch(finder, stands.Trainz(48249))
            ' No download runs here, so Button3 is clicked without waiting; exactly one message is
            ' expected.
            Assert.Contains("already have the latest patch", Assert.Single(Answering(Sub() finder.Button3.PerformClick())))
            Assert.Equal("Patch Complete.", finder.Label7.Text)
            ' A patch that is only on the Beta server comes from there.
            Dim beta = stands.Trainz(44088)
            ' Yes selects the patch that only /Beta/ serves, and the log confirms it was fetched
            ' and run.
            FindPatch(finder, beta, "Yes")
            Assert.Single(Install(finder))
            Assert.Equal("Patch Complete.", finder.Label7.Text)
            Assert.Equal($"44088_to_46170.exe {beta} /o {beta}", File.ReadAllText(Path.Combine(beta, "patch.log")).Trim())
            ' A patch on neither server: the failure is shown, nothing runs, and step 2 can be taken again.
            Dim missing = stands.Trainz(46957)
            FindPatch(finder, missing)
            ' Last is used because other messages may come before the error.
            Assert.StartsWith("Error: Unable to download the patch.", Install(finder).Last())
            Assert.NotEqual("Patch Complete.", finder.Label7.Text)
            Assert.False(File.Exists(Path.Combine(missing, "patch.log")))
            Assert.True(finder.Button2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub HelpOpensTheExternalPatchPage()
        Dim bin = Directory.CreateDirectory(Path.Combine(stands.Root, "bin")).FullName
        Dim opened = Path.Combine(bin, "opened")
        ' A fake xdg-open writes its first argument to the file named opened; echo adds a newline,
        ' which Trim removes later.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), $"#!/bin/sh{vbLf}echo ""$1"" > {opened}{vbLf}")
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Using finder As New patchfinder
            finder.Show()
            Assert.StartsWith("External Patch Required: ", Assert.Single(FindPatch(finder, stands.Trainz(38869))))
            ' OnHelpRequested is protected on Control, so reflection raises HelpRequested on the
            ' form, as pressing F1 would.
            GetType(Control).GetMethod("OnHelpRequested", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(finder, {New HelpEventArgs(Point.Empty)})
            ' The script runs in its own process, so this waits up to about 10 s for its output
            ' file.
            For attempt = 1 To 50
                If File.Exists(opened) Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.Equal("http://updates.justflight.info/jt/TRS2009/Trainz2009Update.exe", File.ReadAllText(opened).Trim())
        End Using
    End Sub
End Class
