' Stand-in for calcolatrice.exe, the separate calculator program that the calculator button
' starts from the program's folder and that is not in this repository: one box for an
' expression and a button that shows its result. It takes the decimal comma, as in 2*(3,5+4).

Public Class FormCalcolatrice
    Inherits Form

    Private ReadOnly TextBoxEspressione As New TextBox With {.Dock = DockStyle.Top, .Font = New Font("Verdana", 14)}
    Private WithEvents ButtonCalcola As New Button With {.Text = "=", .Dock = DockStyle.Top, .Height = 40}
    Private ReadOnly LabelRisultato As New Label With {.Dock = DockStyle.Fill, .Font = New Font("Verdana", 18), .TextAlign = ContentAlignment.MiddleRight}

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New FormCalcolatrice)
    End Sub

    Public Sub New()
        Text = "Calcolatrice"
        ClientSize = New Size(320, 140)
        Controls.Add(LabelRisultato)
        Controls.Add(ButtonCalcola)
        Controls.Add(TextBoxEspressione)
        AcceptButton = ButtonCalcola
        ActiveControl = TextBoxEspressione
    End Sub

    ''' <summary>
    ''' DataTable.Compute does the arithmetic, with the point as its decimal separator; the
    ''' result is shown with the separator of the culture.
    ''' </summary>
    Private Sub ButtonCalcola_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCalcola.Click
        Try
            LabelRisultato.Text = CStr(New Data.DataTable().Compute(TextBoxEspressione.Text.Replace(",", "."), ""))
        Catch ex As Exception
            LabelRisultato.Text = "Errore"
        End Try
    End Sub

End Class
