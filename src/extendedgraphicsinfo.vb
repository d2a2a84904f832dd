Imports System.Management
Imports System.Windows.Forms
Imports system.Drawing
Public Class extendedgraphicsinfo

    ''' <summary>
    ''' The query runs only when Get() is called in the Load handler, so every form load lists the
    ''' current video controllers.
    ''' </summary>
    Public videoControllerSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_VideoController")
    Dim propertyValue As String

    Private Sub extendedgraphicsinfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        videoControllerSearcher.Options.EnumerateDeep = True
        For Each videoController As ManagementBaseObject In videoControllerSearcher.Get()
            For Each oProperty As PropertyData In videoController.Properties
                ' Properties without a value hold Nothing, and calling ToString on them would
                ' throw, so they get a placeholder instead.
                If oProperty.Value IsNot Nothing Then
                    propertyValue = oProperty.Value.ToString
                Else
                    propertyValue = "(no value)"
                End If
                ' Each property becomes one "Name:value" line.
                RichTextBox1.Text = RichTextBox1.Text + oProperty.Name + ":" + propertyValue + vbNewLine
            Next
            ' A blank line separates one controller's properties from the next.
            RichTextBox1.Text = RichTextBox1.Text + vbNewLine
        Next

    End Sub
End Class
