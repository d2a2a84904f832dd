' Stand-in for Shell under Mono, whose process start turns the backslashes in the program's path
' into slashes and so can't find a download saved as Temp & "\" & name. It runs the command line,
' a managed .exe and its arguments, under mono and, when asked, waits for it.
Friend Module ShellStandIn

    Function Shell(ByVal PathName As String, ByVal Style As AppWinStyle, ByVal Wait As Boolean) As Integer
        Dim program As Global.System.Diagnostics.Process = Global.System.Diagnostics.Process.Start(New ProcessStartInfo("mono", PathName) With {.UseShellExecute = False})
        If Wait Then program.WaitForExit()
        Return program.Id
    End Function
End Module
