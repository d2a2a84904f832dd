' Stand-in for Process.Start(address) under Mono, whose shell execute here finds xdg-open and then
' gives up with "Cannot find the specified file". It opens the address through xdg-open on PATH.
Friend Class Process

    Public Shared Function Start(ByVal fileName As String) As Global.System.Diagnostics.Process
        Return Global.System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & fileName & """") With {.UseShellExecute = False})
    End Function
End Class
