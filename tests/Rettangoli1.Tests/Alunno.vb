<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's main form as a pupil does.
''' </summary>
Module Alunno

    ''' <summary>
    ''' A new main form, shown, after its Shown event has started the first exercise.
    ''' </summary>
    Function ApriForm() As FormEs01
        Dim Form As New FormEs01
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    Sub ScegliEsercizio(Form As FormEs01, Voce As String)
        DirectCast(Form.EserciziToolStripMenuItem.DropDownItems(Voce), ToolStripMenuItem).PerformClick()
    End Sub

    ''' <summary>
    ''' Types the answer into the box and confirms it with the button.
    ''' </summary>
    Sub Rispondi(Form As FormEs01, Testo As String)
        Form.TextBoxNumero.Text = Testo
        Form.PulsanteConferma.PerformClick()
    End Sub

    ''' <summary>
    ''' The given values that Label1 shows, by name: AB, BC, 2p or A.
    ''' </summary>
    Function Dati(Form As FormEs01) As Dictionary(Of String, Decimal)
        Return Form.Label1.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToDictionary(Function(Riga) Riga.Split(" "c)(0), Function(Riga) CDec(Riga.Split(" "c).Last))
    End Function

    ''' <summary>
    ''' The right answer, worked out from Label1's data.
    ''' </summary>
    Function Soluzione(Form As FormEs01) As Decimal
        Dim Valori = Dati(Form)
        If Form.Label1.Text.StartsWith("Trova il perimetro") Then Return 2 * (Valori("AB") + Valori("BC"))
        If Form.Label1.Text.StartsWith("Trova l'area") Then Return Valori("AB") * Valori("BC")

        ' A side: from the perimeter, or from the area, and the other side.
        Dim Lato As Decimal = If(Valori.ContainsKey("AB"), Valori("AB"), Valori("BC"))
        Return If(Valori.ContainsKey("2p"), Valori("2p") / 2 - Lato, Valori("A") / Lato)
    End Function

    Function Esatti(Form As FormEs01) As String
        Return Form.CtrlEsattiErratiVerticale1.Controls.Find("LabelNumeroEsatti", True)(0).Text
    End Function

    Function Errati(Form As FormEs01) As String
        Return Form.CtrlEsattiErratiVerticale1.Controls.Find("LabelNumeroErrati", True)(0).Text
    End Function

End Module
