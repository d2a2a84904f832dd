Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports PC_Information_Application
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class WindowTests

    <Fact>
    Public Sub MainWindowButtonsOpenTheTwoWindows()
        ' Only main is disposed by Using, so the two windows its buttons open are closed by hand
        ' at the end.
        Using main As New Form1
            main.Show()
            main.Button1.PerformClick()
            main.Button2.PerformClick()
            ' OpenForms also holds main; Single checks that each other window opened exactly once.
            Dim opened = Application.OpenForms.Cast(Of Form)().ToList()
            Assert.Single(opened.OfType(Of extendedgraphicsinfo)())
            Assert.Single(opened.OfType(Of patchfinder)())
            opened.ForEach(Sub(f) f.Close())
        End Using
    End Sub

    <Fact>
    Public Sub GraphicsWindowListsEachScreenAsAnAdapter()
        Using info As New extendedgraphicsinfo
            info.Show()
            ' Removing carriage returns lets blank lines split the text into one block per adapter
            ' on either line ending.
            Dim adapters = info.RichTextBox1.Text.Replace(vbCr, "").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(2, Screen.AllScreens.Length)
            Assert.Equal(2, adapters.Length)
            For i = 0 To 1
                Dim display = Screen.AllScreens(i), bits = display.BitsPerPixel
                Dim size = display.Bounds.Width & " x " & display.Bounds.Height
                Assert.Contains("DeviceID:VideoController" & (i + 1) & vbLf, adapters(i))
                Assert.Contains("CurrentHorizontalResolution:" & display.Bounds.Width & vbLf, adapters(i))
                Assert.Contains("CurrentVerticalResolution:" & display.Bounds.Height & vbLf, adapters(i))
                Assert.Contains("CurrentBitsPerPixel:" & bits & vbLf, adapters(i))
                Assert.Contains("CurrentNumberOfColors:" & (2UL ^ bits) & vbLf, adapters(i))
                Assert.Contains("VideoModeDescription:" & size & " x " & (2UL ^ bits) & " colors", adapters(i))
                Assert.Contains("Monochrome:False" & vbLf, adapters(i))
                Assert.Contains("AdapterRAM:(no value)" & vbLf, adapters(i))
            Next
        End Using
    End Sub
End Class
