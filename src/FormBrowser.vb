Option Explicit On

Public Class FormBrowser

    ''' <summary>
    ''' The program's Blockly page, blockly.html in the program's own folder.
    ''' </summary>
    Friend ReadOnly Pagina As New Uri(IO.Path.Combine(My.Application.Info.DirectoryPath, "blockly.html"))

    Private Sub FormBrowser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        WebBrowser1.Navigate(Pagina)

    End Sub 'FormBrowser_Load

End Class
