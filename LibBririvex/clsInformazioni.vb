Public Class clsInformazioni

    ''' <summary>
    ''' Each program of the library has its own background colour.
    ''' </summary>
    Public Enum QualiColori
        Rettangoli
    End Enum

    ''' <summary>
    ''' The about window: the name and the version on the colour of the program, closed by a
    ''' button. Modale says whether it opens modally.
    ''' </summary>
    Public Shared Sub InformazioniMie(ByVal Nome As String, ByVal Versione As String, ByVal Colori As QualiColori, ByVal Modale As Boolean)
        Dim Finestra As New Form With {.Text = Nome, .ClientSize = New Size(320, 180), .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False, .StartPosition = FormStartPosition.CenterScreen}

        If Colori = QualiColori.Rettangoli Then Finestra.BackColor = Color.BurlyWood

        Dim Etichetta As New Label With {.Name = "LabelInformazioni", .Text = Nome & vbCrLf & vbCrLf & Versione, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Verdana", 14)}
        Dim Chiudi As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .Height = 36, .BackColor = SystemColors.Control}
        AddHandler Chiudi.Click, Sub() Finestra.Close()

        Finestra.Controls.Add(Etichetta)
        Finestra.Controls.Add(Chiudi)
        Finestra.AcceptButton = Chiudi

        If Modale Then
            Finestra.ShowDialog()
        Else
            Finestra.Show()
        End If

    End Sub 'InformazioniMie

End Class
