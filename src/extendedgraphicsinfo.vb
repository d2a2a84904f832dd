Imports System.Management
Imports System.Windows.Forms
Imports system.Drawing
Public Class extendedgraphicsinfo

    Public objDY As New ManagementObjectSearcher("SELECT * FROM Win32_VideoController")
    Dim p3 As String

    Private Sub extendedgraphicsinfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        objDY.Options.EnumerateDeep = True
        For Each oReturn As ManagementBaseObject In objDY.Get()
            For Each oProperty As PropertyData In oReturn.Properties
                If oProperty.Value IsNot Nothing Then
                    p3 = oProperty.Value.ToString
                Else
                    p3 = "(no value)"
                End If
                RichTextBox1.Text = RichTextBox1.Text + oProperty.Name + ":" + p3 + vbNewLine
            Next
            RichTextBox1.Text = RichTextBox1.Text + vbNewLine
        Next

    End Sub
End Class
