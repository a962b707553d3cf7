' Drills rectangle perimeter and area: each round picks random sides, shows two known values, asks
' for the perimeter, the area or a missing side, and draws the rectangle on a grid of one square
' per millimetre. The kind of round is CasoEsercizio, read from the first command-line argument at
' load and later set from the menu. ImpostaMenu updates the checks, calls Sfondo to size the
' squares and paint the background, then calls GeneraEsercizio, which picks the sides and hands
' off to one Es routine for the labels, the expected answer and the givens of the current archive
' row. Answers arrive through the confirm button or Enter and go to ControllaNumero, which records
' every attempt in ArchivioPerStampa and enables Avanti only after a right answer. Sfondo must run
' before GeneraEsercizio and the Paint handler, since both read LatoMinimo, the pixel side of one
' square. StampaScheda copies the recorded rows into a table of an OpenOffice text document, saved
' either as a document or as PDF.
Option Explicit On
Imports LibBririvex

Partial Public Class FormEs01
    ''' <summary>
    ''' One row per confirmed attempt, rows 0 to 100 at first, 100 more whenever they are used up.
    ''' Columns 0 and 1 hold the given data, column 2 the answer as typed, and column 3 "Errato"
    ''' for wrong answers.
    ''' </summary>
    Dim ArchivioPerStampa(100, 3) As String
    ''' <summary>
    ''' Count of confirmed attempts, and also the index of the archive row the current round fills:
    ''' the Es routines write columns 0 and 1 there before the attempt is counted, so a round left
    ''' without an answer is overwritten by the next one.
    ''' </summary>
    Dim QuantiEserciziCompletati As Integer = 0

    Dim MioRandom As New Random

    ''' <summary>
    ''' Expected answer set by the Es routine; ControllaNumero compares it as a Decimal, so a typed
    ''' value with extra trailing zeros still matches, because Decimal equality ignores scale.
    ''' </summary>
    Dim Risultato As Decimal = 0.0
    ''' <summary>
    ''' Sides are in cm and Perimetro and Area are derived from them in GeneraEsercizio; the Paint
    ''' handler multiplies Base and Altezza by 10 to get squares, so each square stands for 1 mm.
    ''' </summary>
    Dim Base, Altezza, Perimetro, Area As Decimal


    ''' <summary>
    ''' Corner A in squares, not pixels; it is multiplied by LatoMinimo when painting.
    ''' </summary>
    Dim PuntoIniziale As Point
    ''' <summary>
    ''' False until the first round exists; Paint, Resize and the Blockly button do nothing before
    ''' that, while the sides are still zero.
    ''' </summary>
    Dim Avviato As Boolean = False

    ''' <summary>
    ''' Pixel side of one square, set by Sfondo as the picture's height split into 80 squares, e.g.
    ''' 480 px gives 6. It stays 0 until Sfondo runs, and GeneraEsercizio divides by it.
    ''' </summary>
    Dim LatoMinimo As Integer = 0
    ''' <summary>
    ''' Selected kind, 1 to 10, also the index into MenuEsercizi: 1 perimeter, 2 and 3 height or
    ''' base from perimeter, 5 area, 6 and 7 height or base from area; 4, 8, 9 and 10 are mixed sets
    ''' that GeneraEsercizio resolves anew each round.
    ''' </summary>
    Dim CasoEsercizio As Integer = 0

    ''' <summary>
    ''' Menu items indexed by CasoEsercizio; slot 0 is never filled and the loops start at 1.
    ''' </summary>
    Dim MenuEsercizi(10) As ToolStripMenuItem

    ' servono per la stampa
    Dim StrBase As String = "AB = cm"
    ''' <summary>
    ''' Labels for the givens and the unknown; an Es routine adds a space before the number, and
    ''' ControllaNumero adds one before the typed answer.
    ''' </summary>
    Dim StrAltezza As String = "BC = cm"
    Dim StrPerimetro As String = "2p = cm"
    Dim StrArea As String = "A = cm²"
    ''' <summary>
    ''' Label of the unknown chosen by the last Es routine; ControllaNumero puts it before the typed
    ''' answer in column 2, e.g. "2p = cm 14".
    ''' </summary>
    Dim StrReport As String = ""

    Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Randomize seeds VB's Rnd generator; sides and picks in this form come from MioRandom.
        Randomize()

        ImpostaForm(Me)

        CasoEsercizio = 1

        ' Both names are set before TrovaCartellaArchivio is called.
        clsGestioneCartelle.NomeArea = "Matematica\"
        clsGestioneCartelle.NomeProgramma = "Rettangoli\"

        'non serve se imposti le chiavi
        clsGestioneCartelle.TrovaCartellaArchivio()

        CtrlEsattiErratiVerticale1.TipoImmagini = 1

        ' A missing or non-numeric first argument throws and is swallowed here, leaving
        ' CasoEsercizio at 1.
        Try
            CasoEsercizio = CInt(My.Application.CommandLineArgs(0))
        Catch ex As Exception
        End Try

        ' Runs after the argument is read, so the item it checks matches the chosen kind; the
        ' first round itself waits for Shown.
        ImpostaMatrici()

        CtrlEsattiErratiVerticale1.ColoreEtichette = Color.Black

    End Sub 'Me_Load

    Private Sub ImpostaMenu()

        ' Index 0 is unused, so the loop covers items 1 to 10 (Count is 11).
        For Indici As Integer = 1 To MenuEsercizi.Count - 1
            MenuEsercizi(Indici).Checked = False
        Next Indici

        ' Graph paper is switched on for kinds 1, 5, 9 and 10 and off for the rest; the user can
        ' toggle it afterwards.
        Select Case CasoEsercizio
            Case 1, 5, 9, 10
                CartaMillimetrataToolStripMenuItem.Checked = True
            Case 2, 3, 4, 6, 7, 8
                CartaMillimetrataToolStripMenuItem.Checked = False
        End Select

        MenuEsercizi(CasoEsercizio).Checked = True

        ' Order matters: Sfondo sets LatoMinimo, which GeneraEsercizio needs for the side limits.
        Sfondo()
        GeneraEsercizio()

    End Sub 'ImpostaMenu

    Private Sub ImpostaMatrici()

        MenuEsercizi(1) = TrovaIlPerimetroToolStripMenuItem
        MenuEsercizi(2) = ConoscendoPerimetroEBaseTrovaLaltezzaToolStripMenuItem
        MenuEsercizi(3) = ConoscendoPerimetroEAltezzaTrovaLaBaseToolStripMenuItem
        MenuEsercizi(4) = VariToolStripMenuItem

        MenuEsercizi(5) = TrovaLareaToolStripMenuItem
        MenuEsercizi(6) = ConoscendoAreaEBaseTrovaLaltezzaToolStripMenuItem
        MenuEsercizi(7) = ConoscendoAreaEAltezzaTrovaLaBaseToolStripMenuItem
        MenuEsercizi(8) = VariSulCalcoloDiAreaELatiToolStripMenuItem

        MenuEsercizi(9) = TrovaPerimetroOAreaToolStripMenuItem
        MenuEsercizi(10) = VariSuCalcoloDiPerimetroAreaELatiToolStripMenuItem

        ' Only the starting kind is checked here; ImpostaMenu clears and resets all checks later.
        MenuEsercizi(CasoEsercizio).Checked = True

    End Sub 'ImpostaMatrici

    ''' <summary>
    ''' New sides and a new exercise of CasoEsercizio; the mixed sets pick one of theirs at random.
    ''' Then the answer box is emptied for a fresh answer and the rectangle is drawn.
    ''' </summary>
    Private Sub GeneraEsercizio()
        ' Corner A lies 5 squares in and 6 down, clear of the 1 cm bar. The sides, in mm, leave 3
        ' squares at the far edges for the letters, and stay under 10 cm so that every answer
        ' fits the 5 characters of TextBoxNumero.
        PuntoIniziale = New Point(5, 6)
        ' Worked: with a 720 x 480 picture LatoMinimo is 6, so MassimoBase = min(99, 120 - 5 - 3)
        ' = 99 mm and MassimoAltezza = min(99, 71) = 71 mm.
        Dim MassimoBase As Integer = Math.Min(99, PictureBox1.Width \ LatoMinimo - PuntoIniziale.X - 3)
        Dim MassimoAltezza As Integer = Math.Min(99, 80 - PuntoIniziale.Y - 3)

        ' Decimal mode draws whole millimetres and divides by 10, giving 1.0 to 9.9 cm wide and
        ' 1.0 to 7.1 cm high in the example above; Next's upper bound is exclusive, hence the + 1.
        If NumeriDecimaliToolStripMenuItem.Checked Then
            Base = MioRandom.Next(10, MassimoBase + 1) / 10D
            Altezza = MioRandom.Next(10, MassimoAltezza + 1) / 10D
        Else
            ' Whole mode draws whole centimetres: 99 \ 10 + 1 = 10 gives 1 to 9 for the base, and
            ' 71 \ 10 + 1 = 8 gives 1 to 7 for the height.
            Base = MioRandom.Next(1, MassimoBase \ 10 + 1)
            Altezza = MioRandom.Next(1, MassimoAltezza \ 10 + 1)
        End If

        ' Worked: Base 2.5 and Altezza 1.3 give Perimetro 7.6 and Area 3.25, so area answers can
        ' need two decimals.
        Perimetro = 2 * (Base + Altezza)
        Area = Base * Altezza

        ' Only this local copy is resolved, so CasoEsercizio keeps naming the set and the next
        ' round draws again.
        Dim Esercizio As Integer = CasoEsercizio
        Select Case CasoEsercizio
            Case 4
                ' Next(1, 4) yields 1, 2 or 3, and Next(5, 8) yields 5, 6 or 7.
                Esercizio = MioRandom.Next(1, 4)
            Case 8
                Esercizio = MioRandom.Next(5, 8)
            Case 9
                Esercizio = If(MioRandom.Next(2) = 0, 1, 5)
            Case 10
                Esercizio = {1, 2, 3, 5, 6, 7}(MioRandom.Next(6))
        End Select

        ' Kinds 4 and 8 never reach this Select, having been resolved above.
        Select Case Esercizio
            Case 1
                Es1()
            Case 2
                Es2()
            Case 3
                Es3()
            Case 5
                Es5()
            Case 6
                Es6()
            Case 7
                Es7()
        End Select

        TextBoxNumero.Text = ""
        TextBoxNumero.ReadOnly = False
        PulsanteConferma.Enabled = True
        PulsanteAvanti.Enabled = False
        TextBoxNumero.Focus()

        ' Set before Invalidate so the repaint draws the new rectangle.
        Avviato = True
        PictureBox1.Invalidate()

    End Sub 'GeneraEsercizio

    ''' <summary>
    ''' Sets the expected answer, writes the task and both givens into Label1 and into columns 0 and
    ''' 1 of the current archive row, and puts the unknown's label into Label2 and StrReport; Es2 to
    ''' Es7 follow the same pattern with other givens.
    ''' </summary>
    Private Sub Es1()

        Label1.Text = "Trova il perimetro" & vbCrLf & vbCrLf

        Dim SBase As String = StrBase & " "
        Dim SAltezza As String = StrAltezza & " "
        Dim SPerimetro As String = StrPerimetro

        ' The plain ToString texts serve whole values; the "#0.##" forms keep at most two
        ' decimals, and a leading 0 below 1, for fractional ones.
        Dim SoloBase As String = Base.ToString.Trim
        Dim SoloAltezza As String = Altezza.ToString.Trim

        Dim BaseConVirgola As String = Format$(Base, "#0.##")
        Dim AltezzaConVirgola As String = Format$(Altezza, "#0.##")

        Risultato = Perimetro

        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SBase & SoloBase & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & SoloBase
            Label1.Text &= SAltezza & SoloAltezza & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

        Else
            ' Base = CInt(Base) holds only when Base has no fraction, e.g. 3 but not 2.5, and
            ' picks the plain or the formatted text.
            If Base = CInt(Base) Then
                Label1.Text &= SBase & SoloBase & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & SoloBase

            Else
                Label1.Text &= SBase & BaseConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & BaseConVirgola

            End If

            If Altezza = CInt(Altezza) Then
                Label1.Text &= SAltezza & SoloAltezza & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

            Else
                Label1.Text &= SAltezza & AltezzaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & AltezzaConVirgola

            End If

        End If

        ' The unknown's label sits beside the answer box; ControllaNumero reuses StrReport for the
        ' archive.
        Label2.Text = SPerimetro
        StrReport = SPerimetro

    End Sub 'Es1

    ''' <summary>
    ''' Gives perimeter and base and expects Altezza, e.g. 2p 14 and AB 3 give BC 4.
    ''' </summary>
    Private Sub Es2()
        Label1.Text = "Trova l'altezza" & vbCrLf & vbCrLf

        Dim SPerimetro As String = StrPerimetro & " "
        Dim SBase As String = StrBase & " "
        Dim SAltezza As String = StrAltezza


        Dim SoloPerimetro As String = Perimetro.ToString.Trim

        Dim SoloBase As String = Base.ToString.Trim

        Dim PerimetroConVirgola As String = Format$(Perimetro, "#0.##")
        Dim BaseConVirgola As String = Format$(Base, "#0.##")

        Risultato = Altezza


        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SPerimetro & SoloPerimetro & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & SoloPerimetro

            Label1.Text &= SBase & SoloBase & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & SoloBase
        Else
            ' Perimetro is whole when the sides add up to a multiple of 0.5, e.g. 2 * (2.5 + 1.5)
            ' = 8, and then shows plainly.
            If Perimetro = CInt(Perimetro) Then
                Label1.Text &= SPerimetro & SoloPerimetro & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & SoloPerimetro

            Else
                Label1.Text &= SPerimetro & PerimetroConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & PerimetroConVirgola

            End If

            If Base = CInt(Base) Then
                Label1.Text &= SBase & SoloBase & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & SoloBase

            Else
                Label1.Text &= SBase & BaseConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & BaseConVirgola

            End If

        End If

        Label2.Text = SAltezza
        StrReport = SAltezza

    End Sub 'Es2

    ''' <summary>
    ''' Gives perimeter and height and expects Base, e.g. 2p 14 and BC 4 give AB 3.
    ''' </summary>
    Private Sub Es3()
        Label1.Text = "Trova la base" & vbCrLf & vbCrLf

        Dim SPerimetro As String = StrPerimetro & " "
        Dim SAltezza As String = StrAltezza & " "
        Dim SBase As String = StrBase

        Dim SoloPerimetro As String = Perimetro.ToString.Trim

        Dim SoloAltezza As String = Altezza.ToString.Trim

        Dim PerimetroConVirgola As String = Format$(Perimetro, "#0.##")
        Dim AltezzaConVirgola As String = Format$(Altezza, "#0.##")

        Risultato = Base


        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SPerimetro & SoloPerimetro & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & SoloPerimetro

            Label1.Text &= SAltezza & SoloAltezza & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

        Else
            If Perimetro = CInt(Perimetro) Then
                Label1.Text &= SPerimetro & SoloPerimetro & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & SoloPerimetro

            Else
                Label1.Text &= SPerimetro & PerimetroConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SPerimetro & PerimetroConVirgola

            End If

            If Altezza = CInt(Altezza) Then
                Label1.Text &= SAltezza & SoloAltezza & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

            Else
                Label1.Text &= SAltezza & AltezzaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & AltezzaConVirgola

            End If
        End If

        Label2.Text = SBase
        StrReport = SBase

    End Sub 'Es3

    ''' <summary>
    ''' Gives both sides and expects Area, e.g. 3 and 4 give 12, or 2.5 and 1.3 give 3.25.
    ''' </summary>
    Private Sub Es5()
        Label1.Text = "Trova l'area" & vbCrLf & vbCrLf

        Dim SBase As String = StrBase & " "
        Dim SAltezza As String = StrAltezza & " "
        Dim SArea As String = StrArea

        Dim SoloBase As String = Base.ToString.Trim

        Dim SoloAltezza As String = Altezza.ToString.Trim

        Dim BaseConVirgola As String = Format$(Base, "#0.##")
        Dim AltezzaConVirgola As String = Format$(Altezza, "#0.##")

        Risultato = Area

        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SBase & SoloBase & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & SoloBase

            Label1.Text &= SAltezza & SoloAltezza & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza
        Else
            If Base = CInt(Base) Then
                Label1.Text &= SBase & SoloBase & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & SoloBase

            Else
                Label1.Text &= SBase & BaseConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SBase & BaseConVirgola

            End If

            If Altezza = CInt(Altezza) Then
                Label1.Text &= SAltezza & SoloAltezza & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

            Else
                Label1.Text &= SAltezza & AltezzaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & AltezzaConVirgola

            End If


        End If

        Label2.Text = SArea
        StrReport = SArea

    End Sub 'Es5

    ''' <summary>
    ''' Gives area and base and expects Altezza, e.g. A 12 and AB 3 give BC 4.
    ''' </summary>
    Private Sub Es6()
        Label1.Text = "Trova l'altezza" & vbCrLf & vbCrLf

        Dim SArea As String = StrArea & " "
        Dim SBase As String = StrBase & " "
        Dim SAltezza As String = StrAltezza

        Dim SoloArea As String = Area.ToString.Trim

        Dim SoloBase As String = Base.ToString.Trim

        ' Two decimals are enough for any product of two sides that each have at most one.
        Dim AreaConVirgola As String = Format$(Area, "#0.##")
        Dim BaseConVirgola As String = Format$(Base, "#0.##")

        Risultato = Altezza


        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SArea & SoloArea & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & SoloArea

            Label1.Text &= SBase & SoloBase & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & SoloBase

        Else
            If Base = CInt(Base) Then
                Label1.Text &= SArea & SoloArea & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & SoloArea

            Else
                Label1.Text &= SArea & AreaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & AreaConVirgola

            End If

            If Base = CInt(Base) Then
                Label1.Text &= SBase & SoloBase & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & SoloBase

            Else
                Label1.Text &= SBase & BaseConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SBase & BaseConVirgola

            End If

        End If

        Label2.Text = SAltezza
        StrReport = SAltezza

    End Sub 'Es6

    ''' <summary>
    ''' Gives area and height and expects Base, e.g. A 12 and BC 4 give AB 3.
    ''' </summary>
    Private Sub Es7()
        Label1.Text = "Trova la base" & vbCrLf & vbCrLf

        Dim SArea As String = StrArea & " "
        Dim SAltezza As String = StrAltezza & " "
        Dim SBase As String = StrBase

        Dim SoloArea As String = Area.ToString.Trim

        Dim SoloAltezza As String = Altezza.ToString.Trim

        Dim AreaConVirgola As String = Format$(Area, "#0.##")
        Dim AltezzaConVirgola As String = Format$(Altezza, "#0.##")

        Risultato = Base


        If Not NumeriDecimaliToolStripMenuItem.Checked Then
            Label1.Text &= SArea & SoloArea & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & SoloArea

            Label1.Text &= SAltezza & SoloAltezza & vbCrLf
            ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza
        Else
            If Base = CInt(Base) Then
                Label1.Text &= SArea & SoloArea & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & SoloArea

            Else
                Label1.Text &= SArea & AreaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 0) = SArea & AreaConVirgola

            End If

            If Altezza = CInt(Altezza) Then
                Label1.Text &= SAltezza & SoloAltezza & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & SoloAltezza

            Else
                Label1.Text &= SAltezza & AltezzaConVirgola & vbCrLf
                ArchivioPerStampa(QuantiEserciziCompletati, 1) = SAltezza & AltezzaConVirgola

            End If
        End If

        Label2.Text = SBase
        StrReport = SBase
    End Sub 'Es7

    ''' <summary>
    ''' Enabled only after a right answer; starts a new round of the same kind.
    ''' </summary>
    Private Sub PulsanteAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PulsanteAvanti.Click
        GeneraEsercizio()

    End Sub 'PulsanteAvanti_Click

    Private Sub ApriFoglioOpenOfficeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApriFoglioOpenOfficeToolStripMenuItem.Click
        StampaScheda(False)

    End Sub 'ApriFoglioOpenOfficeToolStripMenuItem_Click

    Private Sub SalvaPDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaPDFToolStripMenuItem.Click
        StampaScheda(True)

    End Sub 'SalvaPDFToolStripMenuItem_Click

    ''' <summary>
    ''' Builds a document with date, title and a table of the recorded rows; SePdf takes the
    ''' CreaDocumentoNascosto route, which is saved as PDF and closed, otherwise the document goes
    ''' through SalvaDocumento.
    ''' </summary>
    Private Sub StampaScheda(ByVal SePdf As Boolean)

        ' Stops before any document is created when the OpenOffice check fails.
        If clsOO_Testo.ControllaPresenzaOpenOffice = False Then
            MsgBox("Non trovo OpenOffice installato su questo computer", MsgBoxStyle.Critical, "Azione annullata")
            Exit Sub
        End If

        Dim Titolo As String


        ' An error while building the table is shown, and nothing is sized or saved.
        Try

            If SePdf Then
                clsOO_Testo.CreaDocumentoNascosto()
            Else
                clsOO_Testo.CreaNuovoDocumento()
            End If

            clsOO_Testo.InserisciData()

            Titolo = "Rettangoli"

            clsOO_Testo.InserisciTitolo(Titolo)

            'crea una tabella che però  andrà completata manualmente
            clsOO_Testo.InserisciTabella(4, QuantiEserciziCompletati + 2)

            ' Only the counted rows 0 to QuantiEserciziCompletati - 1 are written, so the current
            ' unanswered round is left out; each value goes to column Indici2 + 1 and row Indici +
            ' 1 of the four-column table made above, which has two more rows than that count.
            For Indici As Integer = 0 To QuantiEserciziCompletati - 1
                For Indici2 As Integer = 0 To 3
                    ' Appending "" turns unset cells, such as column 3 of a right answer, from
                    ' Nothing into an empty string.
                    clsOO_Testo.InserisciTestoNellaCella(Indici2 + 1, Indici + 1, ArchivioPerStampa(Indici, Indici2) & "", 11)
                Next Indici2
            Next Indici


        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical, "Azione annullata")
            Exit Sub
        End Try

        clsOO_Testo.DimensionaAutomaticamenteColonne()
        ' Only the PDF route closes the document after saving.
        If SePdf Then
            clsOO_Testo.SalvaPDF()
            clsOO_Testo.ChiudiDocumento()
        Else
            clsOO_Testo.SalvaDocumento()
        End If

    End Sub 'StampaScheda

    ''' <summary>
    ''' The first round waits for Shown; ImpostaMenu draws the background from PictureBox1's size
    ''' and starts the round.
    ''' </summary>
    Private Sub FormEs01_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ImpostaMenu()

    End Sub 'FormEs01_Shown

    Private Sub ButtonConferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PulsanteConferma.Click
        ' Same check as Enter in the answer box.
        ControllaNumero()

    End Sub 'ButtonConferma_Click

    Private Sub TextBox_GotFocus(ByVal sender As System.Object, ByVal e As EventArgs) Handles TextBoxNumero.GotFocus
        ' sender is the answer box; the colour is set through late binding, and LostFocus restores
        ' white.
        sender.backcolor = Color.LightYellow

    End Sub 'TextBox_GotFocus

    Private Sub TextBoxNumero_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxNumero.KeyPress
        ' testo tutti i tasti premuti

        If Not (IsNumeric(e.KeyChar)) And Not (Asc(e.KeyChar) = Keys.Back) And Not (Asc(e.KeyChar) = Keys.Cancel) And Not (Asc(e.KeyChar) = Keys.Enter) And Not (Asc(e.KeyChar) = 44) And Not (Asc(e.KeyChar) = 46) Then
            ' Keeps only digits, Backspace, Enter, comma, period and the character with
            ' Keys.Cancel's code, 3; any other key press is swallowed. Pasted text does not pass
            ' through KeyPress, so ControllaNumero's IsNumeric check still matters.
            e.Handled = True
        End If

    End Sub 'TextBoxNumero_KeyPress

    ''' <summary>
    ''' Records one attempt per call: column 2 of the current row gets the typed answer, and a wrong
    ''' answer also marks column 3 and copies the givens to the next row. Worked: a wrong try at row
    ''' 4 leaves row 4 "Errato", fills row 5 with the same givens and sets the count to 5; a right
    ''' retry then completes row 5 and the count becomes 6.
    ''' </summary>
    Private Sub ControllaNumero()
        ' After a right answer the box is read-only, so a second Enter or click adds no row.
        If TextBoxNumero.ReadOnly Then Exit Sub

        ' An empty answer, or one that is no number such as a lone comma, only returns focus and
        ' records nothing.
        If Not IsNumeric(TextBoxNumero.Text.Replace(".", ",")) Then
            TextBoxNumero.Focus()

            Exit Sub
        End If

        ' A typed period becomes a comma here, so the archived text and CDec see the same text as
        ' the IsNumeric check above.
        TextBoxNumero.Text = TextBoxNumero.Text.Replace(".", ",")

        ' The archive grows before its last row is taken, so that the next row always stands.
        ' Array.Copy keeps each row in place, since the rows lie one after another.
        If QuantiEserciziCompletati = ArchivioPerStampa.GetUpperBound(0) Then
            Dim ArchivioIngrandito(QuantiEserciziCompletati + 100, 3) As String
            Array.Copy(ArchivioPerStampa, ArchivioIngrandito, ArchivioPerStampa.Length)
            ArchivioPerStampa = ArchivioIngrandito
        End If

        ArchivioPerStampa(QuantiEserciziCompletati, 2) = StrReport & " " & TextBoxNumero.Text

        ' Exact Decimal equality: an answer rounded differently, e.g. 3,3 for 3.25, counts as
        ' wrong.
        If CDec(TextBoxNumero.Text) = Risultato Then
            CtrlEsattiErratiVerticale1.Esatto()
            SuonoSi()
            ' Locks the box and swaps the buttons until Avanti starts a new round.
            TextBoxNumero.ReadOnly = True
            PulsanteConferma.Enabled = False
            PulsanteAvanti.Enabled = True
            PulsanteAvanti.Focus()

        Else
            ArchivioPerStampa(QuantiEserciziCompletati, 3) = "Errato"
            ' The retry's row repeats the given data.
            ArchivioPerStampa(QuantiEserciziCompletati + 1, 0) = ArchivioPerStampa(QuantiEserciziCompletati, 0)
            ArchivioPerStampa(QuantiEserciziCompletati + 1, 1) = ArchivioPerStampa(QuantiEserciziCompletati, 1)
            SuonoNo()
            CtrlEsattiErratiVerticale1.Errato()

        End If

        ' Counted in both branches, so every confirmed attempt owns a row.
        QuantiEserciziCompletati += 1

    End Sub 'ControllaNumero

    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxNumero.KeyUp
        ' Only Enter with some text leads to a check; an empty box is ignored here, while the
        ' confirm button still reaches ControllaNumero and its IsNumeric check.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        If sender.Text.Trim() = "" Then Exit Sub

        ControllaNumero()

    End Sub 'TextBox_KeyUp

    Private Sub TextBox_LostFocus(ByVal sender As System.Object, ByVal e As EventArgs) Handles TextBoxNumero.LostFocus
        sender.backcolor = Color.White

    End Sub 'TextBox_LostFocus

    ''' <summary>
    ''' End stops the application at once, without the forms' closing events.
    ''' </summary>
    Private Sub mnuEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEsci.Click
        End

    End Sub 'mnuEsci_Click

    ''' <summary>
    ''' Sets LatoMinimo and paints graph paper into a new bitmap that becomes PictureBox1's image;
    ''' with the option off the bitmap stays blank, which still removes an earlier grid.
    ''' </summary>
    Private Sub Sfondo()
        ' Integer division: 80 squares fit the height, and the leftover pixels stay below the last
        ' line.
        LatoMinimo = PictureBox1.Height \ 80

        Dim bmap As Bitmap
        Dim draw As Graphics
        Dim VariaRed As Pen
        Dim VariaLightSlateGray As Pen
        Dim VariaNavy As Pen


        bmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        draw = Graphics.FromImage(bmap)

        If CartaMillimetrataToolStripMenuItem.Checked Then
            Dim ContaColonne, ContaRighe As Integer

            VariaRed = New Pen(Color.Red, 1)

            VariaLightSlateGray = New Pen(Color.LightSlateGray, 1)

            VariaNavy = New Pen(Color.Navy, 1)

            ' Counting from -2 puts the red centimetre lines at squares 2, 12, 22 and so on, where
            ' the 1 cm bar in the Paint handler starts and ends; navy lines fall halfway, at 7, 17
            ' and so on. In VB -2 Mod 10 is -2, not 0, so the first lines are grey.
            ContaRighe = -2
            For indYs As Integer = 0 To PictureBox1.Height Step LatoMinimo
                If ContaRighe Mod 10 = 0 Then
                    'rosso
                    draw.DrawLine(VariaRed, 0, indYs, PictureBox1.Width, indYs)
                ElseIf ContaRighe Mod 5 = 0 Then
                    'navy
                    draw.DrawLine(VariaNavy, 0, indYs, PictureBox1.Width, indYs)
                Else
                    'lightslategray
                    draw.DrawLine(VariaLightSlateGray, 0, indYs, PictureBox1.Width, indYs)
                End If

                ContaRighe += 1
            Next indYs

            ' Columns use the same count, so the red verticals fall at the same squares as the red
            ' rows.
            ContaColonne = -2
            For indXs As Integer = 0 To PictureBox1.Width Step LatoMinimo
                If ContaColonne Mod 10 = 0 Then
                    'rosso
                    draw.DrawLine(VariaRed, indXs, 0, indXs, PictureBox1.Height)
                ElseIf ContaColonne Mod 5 = 0 Then
                    'navy
                    draw.DrawLine(VariaNavy, indXs, 0, indXs, PictureBox1.Height)
                Else
                    'lightslategray
                    draw.DrawLine(VariaLightSlateGray, indXs, 0, indXs, PictureBox1.Height)
                End If

                ContaColonne += 1
            Next indXs
            VariaRed.Dispose()
            VariaLightSlateGray.Dispose()
            VariaNavy.Dispose()
        End If
        draw.Dispose()


        ' The bitmap that the new one replaces is released once it is off the picture.
        Dim SfondoPrecedente As Image = PictureBox1.Image
        PictureBox1.Image = bmap
        SfondoPrecedente?.Dispose()

    End Sub 'Sfondo

    ''' <summary>
    ''' Draws on top of the grid image at every repaint, from Base, Altezza, PuntoIniziale and
    ''' LatoMinimo; the rectangle is never part of the bitmap, so a new round only needs Invalidate.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If Avviato = False Then Exit Sub

        Dim gfx1 As Graphics = e.Graphics

        Dim VariaNera As Pen = New Pen(Color.Black, 4)

        Dim BaseRettangolo As Integer
        Dim AltezzaRettangolo As Integer

        ' Sides in squares: 2.5 cm becomes 25 squares, i.e. 150 px when LatoMinimo is 6. The sides
        ' have at most one decimal, so Base * 10 is already whole before CInt.
        BaseRettangolo = CInt(Base * 10)
        AltezzaRettangolo = CInt(Altezza * 10)


        'rettangolo
        gfx1.DrawRectangle(VariaNera, PuntoIniziale.X * LatoMinimo - 2, PuntoIniziale.Y * LatoMinimo - 2, BaseRettangolo * LatoMinimo, AltezzaRettangolo * LatoMinimo)
        Dim ff As Font = New Font("Verdana", 14)

        'abcd
        gfx1.DrawString("A", ff, Brushes.Black, PuntoIniziale.X * LatoMinimo - 25, PuntoIniziale.Y * LatoMinimo - 22)
        ' B and C sit at the right side's x, A and D 25 px left of the left side, all 22 px above
        ' their corner's y.
        gfx1.DrawString("B", ff, Brushes.Black, (PuntoIniziale.X + BaseRettangolo) * LatoMinimo, PuntoIniziale.Y * LatoMinimo - 22)
        gfx1.DrawString("C", ff, Brushes.Black, (PuntoIniziale.X + BaseRettangolo) * LatoMinimo, (PuntoIniziale.Y + AltezzaRettangolo) * LatoMinimo - 22)
        gfx1.DrawString("D", ff, Brushes.Black, PuntoIniziale.X * LatoMinimo - 25, (PuntoIniziale.Y + AltezzaRettangolo) * LatoMinimo - 22)

        'freccia 1 cm
        gfx1.DrawLine(VariaNera, LatoMinimo * 2, LatoMinimo * 2, LatoMinimo * 12, LatoMinimo * 2)
        ' The bar above runs from square 2 to square 12, ten squares or 1 cm, and these two ticks
        ' close its ends 5 px above and below.
        gfx1.DrawLine(VariaNera, LatoMinimo * 2, LatoMinimo * 2 - 5, LatoMinimo * 2, LatoMinimo * 2 + 5)
        gfx1.DrawLine(VariaNera, LatoMinimo * 12, LatoMinimo * 2 - 5, LatoMinimo * 12, LatoMinimo * 2 + 5)
        gfx1.DrawString("1 cm", ff, Brushes.Black, LatoMinimo * 13, LatoMinimo * 2 - 14)
        VariaNera.Dispose()
        ff.Dispose()

    End Sub 'PictureBox1_Paint

    ''' <summary>
    ''' Under Mono the window manager maximizes the window after Shown, so the graph paper is drawn
    ''' again for the picture's new size.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        ' Rebuilding the grid also resets LatoMinimo, so the next paint scales the same rectangle
        ' to the new size; the sides themselves are kept.
        If Avviato Then Sfondo()

    End Sub 'PictureBox1_Resize

    Private Sub CartaMillimetrataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CartaMillimetrataToolStripMenuItem.Click
        ' Only the background changes; the round stays.
        CartaMillimetrataToolStripMenuItem.Checked = Not CartaMillimetrataToolStripMenuItem.Checked
        Sfondo()

    End Sub 'CartaMillimetrataToolStripMenuItem_Click

    Private Sub NumeriDecimaliToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NumeriDecimaliToolStripMenuItem.Click
        ' Switching number mode starts a new round with sides of the new kind; the unanswered row
        ' is refilled by that round.
        NumeriDecimaliToolStripMenuItem.Checked = Not NumeriDecimaliToolStripMenuItem.Checked
        GeneraEsercizio()

    End Sub 'NumeriDecimaliToolStripMenuItem_Click

    Private Sub ButtonCalc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCalc.Click
        ' Starts calcolatrice.exe from the program's own folder.
        Process.Start(My.Application.Info.DirectoryPath & "\calcolatrice.exe")

    End Sub 'ButtonCalc_Click

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        clsInformazioni.InformazioniMie("Rettangoli - 1", "ver. 1.0", clsInformazioni.QualiColori.Rettangoli, False)

    End Sub 'AboutToolStripMenuItem_Click

#Region "click del menu"
    ''' <summary>
    ''' Each menu click sets the kind and calls ImpostaMenu, which redoes the checks and the graph
    ''' paper and starts a new round; ImpostaMenu's Select has a case for each of 1 to 10.
    ''' </summary>
    Private Sub TrovaIlPerimetroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrovaIlPerimetroToolStripMenuItem.Click
        CasoEsercizio = 1
        ImpostaMenu()

    End Sub 'TrovaIlPerimetroToolStripMenuItem_Click

    Private Sub ConoscendoPerimetroEBaseTrovaLaltezzaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConoscendoPerimetroEBaseTrovaLaltezzaToolStripMenuItem.Click
        CasoEsercizio = 2
        ImpostaMenu()

    End Sub 'ConoscendoPerimetroEBaseTrovaLaltezzaToolStripMenuItem_Click

    Private Sub ConoscendoPerimetroEAltezzaTrovaLaBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConoscendoPerimetroEAltezzaTrovaLaBaseToolStripMenuItem.Click
        CasoEsercizio = 3
        ImpostaMenu()

    End Sub 'ConoscendoPerimetroEAltezzaTrovaLaBaseToolStripMenuItem_Click

    Private Sub VariToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VariToolStripMenuItem.Click
        CasoEsercizio = 4
        ImpostaMenu()

    End Sub 'VariToolStripMenuItem_Click

    Private Sub TrovaLareaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrovaLareaToolStripMenuItem.Click
        CasoEsercizio = 5
        ImpostaMenu()

    End Sub 'TrovaLareaToolStripMenuItem_Click

    Private Sub ConoscendoAreaEBaseTrovaLaltezzaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConoscendoAreaEBaseTrovaLaltezzaToolStripMenuItem.Click
        CasoEsercizio = 6
        ImpostaMenu()

    End Sub 'ConoscendoAreaEBaseTrovaLaltezzaToolStripMenuItem_Click

    Private Sub ConoscendoAreaEAltezzaTrovaLaBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConoscendoAreaEAltezzaTrovaLaBaseToolStripMenuItem.Click
        CasoEsercizio = 7
        ImpostaMenu()

    End Sub 'ConoscendoAreaEAltezzaTrovaLaBaseToolStripMenuItem_Click

    Private Sub VariSulCalcoloDiAreaELatiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VariSulCalcoloDiAreaELatiToolStripMenuItem.Click
        CasoEsercizio = 8
        ImpostaMenu()

    End Sub 'VariSulCalcoloDiAreaELatiToolStripMenuItem_Click

    Private Sub TrovaPerimetroOAreaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrovaPerimetroOAreaToolStripMenuItem.Click
        CasoEsercizio = 9
        ImpostaMenu()

    End Sub 'TrovaPerimetroOAreaToolStripMenuItem_Click

    Private Sub VariSuCalcoloDiPerimetroAreaELatiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VariSuCalcoloDiPerimetroAreaELatiToolStripMenuItem.Click
        CasoEsercizio = 10
        ImpostaMenu()

    End Sub 'VariSuCalcoloDiPerimetroAreaELatiToolStripMenuItem_Click

#End Region 'click del menu


    Private Sub ButtonBlockly_Click(sender As Object, e As EventArgs) Handles ButtonBlockly.Click

        ' Before the first round there is no rectangle yet.
        If Avviato = False Then Exit Sub

        FormBrowser.Show()

    End Sub 'ButtonBlockly_Click

    ''' <summary>
    ''' Left empty; filtering happens in KeyPress and checking in ControllaNumero.
    ''' </summary>
    Private Sub TextBoxNumero_TextChanged(sender As Object, e As EventArgs) Handles TextBoxNumero.TextChanged

    End Sub
End Class
