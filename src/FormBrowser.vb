Option Explicit On

''' <summary>
''' Shows the program's Blockly page, blockly.html in the program's own folder.
''' </summary>
Public Class FormBrowser

    Private Sub FormBrowser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        WebBrowser1.Navigate(New Uri(IO.Path.Combine(My.Application.Info.DirectoryPath, "blockly.html")))

    End Sub 'FormBrowser_Load

End Class
