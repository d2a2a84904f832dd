''' <summary>
''' Main window: Button1 shows the extendedgraphicsinfo window and Button2 the patchfinder window,
''' each through its VB default form instance.
''' </summary>
Public Class Form1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        extendedgraphicsinfo.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        patchfinder.Show()
    End Sub
End Class
