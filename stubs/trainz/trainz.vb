' Stand-in for Trainz's own programs. Built with -p:FileVersion=1.0.0.BUILD it is the bin/trainz.exe
' of that build; run as a downloaded patch, it appends its file name and its arguments to patch.log
' in the folder named by its last argument.
Imports System.IO

Module trainz

    Sub Main(ByVal args As String())
        Dim self As String = Environment.GetCommandLineArgs()(0).Split("/"c, "\"c).Last()
        File.AppendAllText(Path.Combine(args.Last(), "patch.log"), self & " " & String.Join(" ", args) & Environment.NewLine)
    End Sub
End Module
