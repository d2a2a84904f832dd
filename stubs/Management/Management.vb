' Stand-in for System.Management (WMI), which Mono does not implement. It carries only what
' extendedgraphicsinfo.vb calls, and answers Win32_VideoController with one adapter per screen
' of the display, its properties computed from that screen.
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace Global.System.Management

    Public Class EnumerationOptions
        Public Property EnumerateDeep As Boolean
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly query As String

        Public Sub New(ByVal queryString As String)
            query = queryString
        End Sub

        Public ReadOnly Property Options As New EnumerationOptions

        Public Function [Get]() As List(Of ManagementBaseObject)
            ' Any query not ending in " FROM Win32_VideoController" throws here, unlike
            ' System.Management, which passes any WQL query to WMI; each adapter is also built
            ' from one screen in Screen.AllScreens rather than read from the video hardware.
            If Not query.EndsWith(" FROM Win32_VideoController", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("The stand-in answers Win32_VideoController only: " & query)
            End If
            Dim adapters As New List(Of ManagementBaseObject)
            For Each display As Screen In Screen.AllScreens
                Dim bits As UInteger = CUInt(display.BitsPerPixel)
                Dim colors As ULong = 1UL << display.BitsPerPixel
                Dim width As UInteger = CUInt(display.Bounds.Width), height As UInteger = CUInt(display.Bounds.Height)
                Dim adapter As New ManagementBaseObject
                adapter.Add("AdapterRAM", Nothing)
                adapter.Add("CurrentBitsPerPixel", bits)
                adapter.Add("CurrentHorizontalResolution", width)
                adapter.Add("CurrentNumberOfColors", colors)
                adapter.Add("CurrentVerticalResolution", height)
                adapter.Add("DeviceID", "VideoController" & (adapters.Count + 1))
                adapter.Add("DriverVersion", Nothing)
                adapter.Add("Monochrome", bits = 1)
                adapter.Add("Name", display.DeviceName)
                adapter.Add("VideoModeDescription", width & " x " & height & " x " & colors & " colors")
                adapters.Add(adapter)
            Next
            Return adapters
        End Function
    End Class

    Public Class ManagementBaseObject
        Public ReadOnly Property Properties As New List(Of PropertyData)

        Friend Sub Add(ByVal name As String, ByVal value As Object)
            Properties.Add(New PropertyData(name, value))
        End Sub
    End Class

    Public Class PropertyData
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class
End Namespace
