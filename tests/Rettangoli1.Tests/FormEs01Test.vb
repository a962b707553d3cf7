Imports System.Text.RegularExpressions
Imports LibBririvex

''' <summary>
''' Drives FormEs01 through the Alunno helpers. Tests run one at a time because they share the
''' My.Forms instances, the archive folder and the shared fields of the library classes.
''' </summary>
Public Class FormEs01Test

    <Fact>
    Sub SiAvviaConLEsercizioDellArgomento()
        Dim Form As FormEs01 = Global.Rettangoli1.My.MyProject.Forms.FormEs01
        Dim Testo As String = "", Spuntati As New List(Of String), Carta As Boolean = True
        ' The handler records the form as the startup argument left it. BeginInvoke makes Close
        ' run after Shown returns, which ends Application.Run below.
        AddHandler Form.Shown, Sub()
                                   Testo = Form.Label1.Text
                                   Spuntati = Form.EserciziToolStripMenuItem.DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(Voce) Voce.Checked).Select(Function(Voce) Voce.Name).ToList
                                   Carta = Form.CartaMillimetrataToolStripMenuItem.Checked
                                   Form.BeginInvoke(New MethodInvoker(AddressOf Form.Close))
                               End Sub

        ' The argument "6" must select the exercise that finds the height from area and base,
        ' check only its menu item, and leave graph paper off.
        Global.Rettangoli1.My.MyProject.Application.Run({"6"})

        Assert.StartsWith("Trova l'altezza" & vbCrLf & vbCrLf & "A = cm² ", Testo)
        Assert.Equal({"ConoscendoAreaEBaseTrovaLaltezzaToolStripMenuItem"}, Spuntati)
        Assert.False(Carta)
    End Sub

    <Fact>
    Sub LaCartellaArchivioEsisteNeiDocumenti()
        Using Form = ApriForm()
            Dim Cartella As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "Matematica", "Rettangoli")
            ' The names given to the archive folder end with a separator, so TrimEnd removes it
            ' before the comparison; MyDocuments is expected to resolve to HOME here.
            Assert.Equal(Cartella, clsGestioneCartelle.CartellaArchivio.TrimEnd(Path.DirectorySeparatorChar))
            Assert.True(Directory.Exists(Cartella))
        End Using
    End Sub

    <Fact>
    Sub LaConfermaContaLeRisposteGiusteESbagliate()
        Using Form = ApriForm()
            ScegliEsercizio(Form, "TrovaIlPerimetroToolStripMenuItem")

            ' An empty answer, a lone separator or two count for nothing.
            For Each Vuota As String In {"", ",", ".."}
                Rispondi(Form, Vuota)
            Next Vuota
            Assert.Equal({"0", "0"}, {Esatti(Form), Errati(Form)})

            ' A wrong answer counts one error and leaves Avanti disabled, so the pupil must retry
            ' on the same data.
            Rispondi(Form, (Soluzione(Form) + 1).ToString)
            Assert.Equal({"0", "1"}, {Esatti(Form), Errati(Form)})
            Assert.False(Form.PulsanteAvanti.Enabled)

            ' A right answer locks the box and the confirm button until Avanti is pressed.
            Rispondi(Form, Soluzione(Form).ToString)
            Assert.Equal({"1", "1"}, {Esatti(Form), Errati(Form)})
            Assert.True(Form.TextBoxNumero.ReadOnly)
            Assert.False(Form.PulsanteConferma.Enabled)

            Form.PulsanteAvanti.PerformClick()
            Assert.Equal("", Form.TextBoxNumero.Text)
            Assert.False(Form.TextBoxNumero.ReadOnly)
            Assert.True(Form.PulsanteConferma.Enabled)
            Assert.False(Form.PulsanteAvanti.Enabled)

            ' More confirms than the 101 rows that the sheet's archive starts with.
            For Volta As Integer = 1 To 100
                Rispondi(Form, (Soluzione(Form) + 1).ToString)
            Next Volta
            Assert.Equal("101", Errati(Form))
        End Using
    End Sub

    <Theory>
    <InlineData("TrovaIlPerimetroToolStripMenuItem", "Trova il perimetro")>
    <InlineData("TrovaLareaToolStripMenuItem", "Trova l'area")>
    <InlineData("ConoscendoPerimetroEBaseTrovaLaltezzaToolStripMenuItem", "Trova l'altezza")>
    <InlineData("ConoscendoAreaEAltezzaTrovaLaBaseToolStripMenuItem", "Trova la base")>
    Sub OgniEsercizioAccettaLaRispostaGiusta(Voce As String, Titolo As String)
        Using Form = ApriForm()
            ScegliEsercizio(Form, Voce)
            Assert.StartsWith(Titolo, Form.Label1.Text)

            Rispondi(Form, Soluzione(Form).ToString)
            Assert.Equal("1", Esatti(Form))
        End Using
    End Sub

    <Fact>
    Sub UnInsiemeMistoAlternaGliEsercizi()
        Using Form = ApriForm()
            ScegliEsercizio(Form, "VariSuCalcoloDiPerimetroAreaELatiToolStripMenuItem")
            Dim Titoli As New HashSet(Of String)

            For Volta As Integer = 1 To 30
                ' Splitting at the carriage return of vbCrLf keeps only the exercise's title line.
                Titoli.Add(Form.Label1.Text.Split(ChrW(13))(0))
                Rispondi(Form, Soluzione(Form).ToString)
                Form.PulsanteAvanti.PerformClick()
            Next Volta

            Assert.Equal("30", Esatti(Form))
            ' A mixed set must show at least three different exercise titles across the 30 rounds.
            Assert.True(Titoli.Count >= 3)
        End Using
    End Sub

    <Fact>
    Sub INumeriDecimaliStannoNelFoglioENellaCasella()
        Using Form = ApriForm()
            ScegliEsercizio(Form, "TrovaPerimetroOAreaToolStripMenuItem")
            Form.NumeriDecimaliToolStripMenuItem.PerformClick()
            ' The sheet is 80 squares high; integer division gives whole pixels, so a picture 651
            ' high gives 8-pixel squares.
            Dim Quadretto As Integer = Form.PictureBox1.Height \ 80, ConVirgola As Integer = 0

            For Volta As Integer = 1 To 50
                ' The rectangle starts 5 squares in and 6 down; the letters take 3 more.
                Dim Valori = Dati(Form)
                ' One cm is 10 squares, so AB = 4,5 takes (5 + 45 + 3) = 53 squares, which must
                ' fit the picture's width.
                Assert.InRange((5 + Valori("AB") * 10 + 3) * Quadretto, 0, Form.PictureBox1.Width)
                ' The same rule vertically, counted in squares: BC = 6 gives 6 + 60 + 3 = 69,
                ' within 80.
                Assert.InRange(6 + Valori("BC") * 10 + 3, 0, 80)
                If Form.Label1.Text.Contains(",") Then ConVirgola += 1

                ' The answer fits the box, and is taken typed with a point.
                Dim Risposta As String = Soluzione(Form).ToString("0.##")
                Assert.InRange(Risposta.Length, 1, Form.TextBoxNumero.MaxLength)
                Rispondi(Form, Risposta.Replace(",", "."))
                Assert.Equal(Volta.ToString, Esatti(Form))
                Form.PulsanteAvanti.PerformClick()
            Next Volta

            ' With decimals on, more than half of the 50 exercises must show a comma in their
            ' data.
            Assert.True(ConVirgola > 25)
        End Using
    End Sub

    <Fact>
    Sub IControlliSeguonoLaGrandezzaDellaFinestra()
        Using Form = ApriForm()
            Form.WindowState = FormWindowState.Normal
            Form.ClientSize = New Size(1416, 817)

            ' Designed at 944 x 681: the picture at (4, 27), 690 x 651, Label1 in Verdana 11.25.
            Dim RapportoX As Double = 1416 / 944, RapportoY As Double = 817 / 681
            ' Each bound is scaled by its own ratio and rounded: 4 × 1.5 = 6, 27 × 1.1997 ≈ 32.4 →
            ' 32, 690 × 1.5 = 1035, 651 × 1.1997 ≈ 781.0 → 781.
            Assert.Equal(New Rectangle(6, 32, 1035, 781), Form.PictureBox1.Bounds)
            ' The font follows the smaller ratio, 1.1997, so 11.25 becomes about 13.50; this is
            ' compared to two decimal places.
            Assert.Equal(11.25 * Math.Min(RapportoX, RapportoY), Form.Label1.Font.Size, 2)
        End Using
    End Sub

    <Fact>
    Sub SalvaPdfScriveOgniTentativoNelFoglio()
        Using Form = ApriForm()
            ScegliEsercizio(Form, "TrovaIlPerimetroToolStripMenuItem")
            Dim Righe As New List(Of String)

            ' Two right answers, then a wrong one and its retry, with the same given data.
            For Volta As Integer = 1 To 4
                Dim Valori = Dati(Form)
                Dim Risposta As String = (Soluzione(Form) + If(Volta = 3, 1, 0)).ToString
                Righe.Add($"AB = cm {Valori("AB")} BC = cm {Valori("BC")} 2p = cm {Risposta}" & If(Volta = 3, " Errato", ""))
                Rispondi(Form, Risposta)
                ' Avanti is skipped after the wrong answer, so the fourth round retries the same
                ' data, and the sheet must hold both the wrong try and the retry.
                If Volta <> 3 Then Form.PulsanteAvanti.PerformClick()
            Next Volta

            Form.SalvaPDFToolStripMenuItem.PerformClick()

            ' Single fails unless the archive holds exactly one PDF, so no earlier PDF may be left
            ' there.
            Dim Pdf As String = Directory.GetFiles(clsGestioneCartelle.CartellaArchivio, "*.pdf").Single
            ' Runs of whitespace from the layout are collapsed to single spaces, so the cells of a
            ' table row can be matched as one string.
            Dim Testo As String = Regex.Replace(Process.Start(New ProcessStartInfo("pdftotext", $"-layout ""{Pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd, "\s+", " ")
            For Each Riga As String In Righe
                Assert.Contains(Riga, Testo)
            Next Riga
        End Using
    End Sub

    <Fact>
    Sub AboutMostraNomeEVersione()
        Using Form = ApriForm()
            Form.AboutToolStripMenuItem.PerformClick()

            ' The about window's caption is the name passed to it; Single also fails if two such
            ' windows are open.
            Dim Finestra As Form = Application.OpenForms.OfType(Of Form).Single(Function(Aperta) Aperta.Text = "Rettangoli - 1")
            Assert.Contains("ver. 1.0", Finestra.Controls("LabelInformazioni").Text)
            Finestra.Close()
        End Using
    End Sub

    <Fact>
    Sub IlPulsanteBlocklyApreLaPagina()
        Using Form = ApriForm()
            Form.ButtonBlockly.PerformClick()

            Dim Browser As FormBrowser = Global.Rettangoli1.My.MyProject.Forms.FormBrowser
            Dim Pagina As String = Path.Combine(Path.GetDirectoryName(GetType(FormBrowser).Assembly.Location), "blockly.html")
            Assert.True(Browser.Visible)
            ' Mono's WebBrowser has no engine here: its Url stays empty, so the address it was given is read.
            Assert.Equal(New Uri(Pagina), Browser.Pagina)
            ' The page must be copied beside the test assembly, not only named in the address.
            Assert.True(File.Exists(Pagina))
            Browser.Close()
        End Using
    End Sub

    <Fact>
    Sub IlPulsanteCalcolatriceLaAvvia()
        Using Form = ApriForm()
            Form.ButtonCalc.PerformClick()

            ' Mono runs the calculator as a mono process with calcolatrice.exe on its command line.
            Dim Calcolatrice As Process = Process.GetProcessesByName("mono-sgen").Single(Function(Programma) File.ReadAllText($"/proc/{Programma.Id}/cmdline").Contains("calcolatrice.exe"))
            Calcolatrice.Kill()
        End Using
    End Sub

End Class
