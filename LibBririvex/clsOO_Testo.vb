Imports <xmlns:office="urn:oasis:names:tc:opendocument:xmlns:office:1.0">
Imports <xmlns:style="urn:oasis:names:tc:opendocument:xmlns:style:1.0">
Imports <xmlns:text="urn:oasis:names:tc:opendocument:xmlns:text:1.0">
Imports <xmlns:table="urn:oasis:names:tc:opendocument:xmlns:table:1.0">
Imports <xmlns:fo="urn:oasis:names:tc:opendocument:xmlns:xsl-fo-compatible:1.0">

''' <summary>
''' A text document for OpenOffice or LibreOffice. It is built here as OpenDocument text in one
''' XML file (.fodt), saved into the archive folder and handed to soffice, which shows it or turns
''' it into a PDF. The paragraphs come first, then the table.
''' </summary>
Public Class clsOO_Testo

    Private Shared Paragrafi As New List(Of XElement)
    Private Shared Titolo As String = "Documento"

    ''' <summary>
    ''' Text and character height of each cell, by column and then row, both from 1.
    ''' </summary>
    Private Shared Testi(,) As String
    Private Shared Dimensioni(,) As Single
    ''' <summary>
    ''' Width of each column in cm, from 1.
    ''' </summary>
    Private Shared Larghezze() As Double

    ''' <summary>
    ''' True when the soffice program is on the PATH.
    ''' </summary>
    Public Shared Function ControllaPresenzaOpenOffice() As Boolean
        Return Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).Any(Function(Cartella) File.Exists(Path.Combine(Cartella, "soffice")))

    End Function 'ControllaPresenzaOpenOffice

    Public Shared Sub CreaNuovoDocumento()
        ChiudiDocumento()
        Titolo = "Documento"

    End Sub 'CreaNuovoDocumento

    ''' <summary>
    ''' The document is made in memory in both cases; only SalvaDocumento shows it.
    ''' </summary>
    Public Shared Sub CreaDocumentoNascosto()
        CreaNuovoDocumento()

    End Sub 'CreaDocumentoNascosto

    Public Shared Sub InserisciData()
        Paragrafi.Add(<text:p><%= Date.Today.ToShortDateString %></text:p>)

    End Sub 'InserisciData

    Public Shared Sub InserisciTitolo(ByVal Titolo As String)
        clsOO_Testo.Titolo = Titolo
        Paragrafi.Add(<text:p text:style-name="Titolo"><%= Titolo %></text:p>)

    End Sub 'InserisciTitolo

    ''' <summary>
    ''' An empty table of equal columns across the page.
    ''' </summary>
    Public Shared Sub InserisciTabella(ByVal Colonne As Integer, ByVal Righe As Integer)
        ReDim Testi(Colonne, Righe)
        ReDim Dimensioni(Colonne, Righe)
        ReDim Larghezze(Colonne)

        For Colonna As Integer = 1 To Colonne
            Larghezze(Colonna) = 17 / Colonne
        Next Colonna

    End Sub 'InserisciTabella

    Public Shared Sub InserisciTestoNellaCella(ByVal Colonna As Integer, ByVal Riga As Integer, ByVal Testo As String, ByVal DimensioneCarattere As Single)
        Testi(Colonna, Riga) = Testo
        Dimensioni(Colonna, Riga) = DimensioneCarattere

    End Sub 'InserisciTestoNellaCella

    ''' <summary>
    ''' Each column gets the width of its longest text, at least 2 cm so that the pupil can
    ''' write in an empty one.
    ''' </summary>
    Public Shared Sub DimensionaAutomaticamenteColonne()
        For Colonna As Integer = 1 To Larghezze.Length - 1
            Larghezze(Colonna) = 2

            For Riga As Integer = 1 To Testi.GetLength(1) - 1
                ' A character is about half as wide as it is high; 1 pt is 2.54 / 72 cm, and
                ' 0.4 cm is left for the padding.
                Larghezze(Colonna) = Math.Max(Larghezze(Colonna), Len(Testi(Colonna, Riga)) * Dimensioni(Colonna, Riga) * 0.55 * 2.54 / 72 + 0.4)
            Next Riga
        Next Colonna

    End Sub 'DimensionaAutomaticamenteColonne

    ''' <summary>
    ''' Saves the document into the archive folder and opens it in soffice, left open so that the
    ''' pupil can complete it.
    ''' </summary>
    Public Shared Sub SalvaDocumento()
        Process.Start("soffice", """" & Scrivi() & """")

    End Sub 'SalvaDocumento

    ''' <summary>
    ''' Saves the document into the archive folder and waits while soffice makes the PDF beside it.
    ''' </summary>
    Public Shared Sub SalvaPDF()
        ' A profile of its own keeps the conversion apart from a soffice that is already open.
        Dim Profilo As String = New Uri(Path.Combine(Path.GetTempPath(), "LibBririvex-soffice")).AbsoluteUri
        Dim Conversione As New ProcessStartInfo("soffice", "-env:UserInstallation=" & Profilo & " --headless --convert-to pdf --outdir """ & clsGestioneCartelle.CartellaArchivio & """ """ & Scrivi() & """") With {.UseShellExecute = False}

        Process.Start(Conversione).WaitForExit()

    End Sub 'SalvaPDF

    Public Shared Sub ChiudiDocumento()
        Paragrafi.Clear()
        Testi = Nothing
        Dimensioni = Nothing
        Larghezze = Nothing

    End Sub 'ChiudiDocumento

    ''' <summary>
    ''' Writes the document into the archive folder and returns its path. The name is the title
    ''' with the date and time, so that documents do not overwrite each other.
    ''' </summary>
    Private Shared Function Scrivi() As String
        Dim Colonne As Integer = Testi.GetLength(0) - 1
        Dim Righe As Integer = Testi.GetLength(1) - 1
        Dim Altezze = (From Dimensione As Single In Dimensioni Where Dimensione > 0 Distinct).ToList

        Dim Documento As XElement =
            <office:document office:version="1.2" office:mimetype="application/vnd.oasis.opendocument.text">
                <office:automatic-styles>
                    <style:style style:name="Titolo" style:family="paragraph">
                        <style:text-properties fo:font-size="16pt" fo:font-weight="bold"/>
                    </style:style>
                    <%= From Altezza In Altezze Select
                        <style:style style:name=<%= "P" & Misura(Altezza, "pt") %> style:family="paragraph">
                            <style:text-properties fo:font-size=<%= Misura(Altezza, "pt") %>/>
                        </style:style> %>
                    <style:style style:name="Tabella" style:family="table">
                        <style:table-properties style:width=<%= Misura(Larghezze.Sum, "cm") %> table:align="left"/>
                    </style:style>
                    <%= From Colonna In Enumerable.Range(1, Colonne) Select
                        <style:style style:name=<%= "Colonna" & Colonna %> style:family="table-column">
                            <style:table-column-properties style:column-width=<%= Misura(Larghezze(Colonna), "cm") %>/>
                        </style:style> %>
                    <style:style style:name="Cella" style:family="table-cell">
                        <style:table-cell-properties fo:border="0.5pt solid #000000" fo:padding="0.1cm"/>
                    </style:style>
                </office:automatic-styles>
                <office:body>
                    <office:text>
                        <%= Paragrafi %>
                        <table:table table:name="Tabella1" table:style-name="Tabella">
                            <%= From Colonna In Enumerable.Range(1, Colonne) Select <table:table-column table:style-name=<%= "Colonna" & Colonna %>/> %>
                            <%= From Riga In Enumerable.Range(1, Righe) Select
                                <table:table-row>
                                    <%= From Colonna In Enumerable.Range(1, Colonne) Select
                                        <table:table-cell table:style-name="Cella" office:value-type="string">
                                            <text:p text:style-name=<%= If(Dimensioni(Colonna, Riga) > 0, "P" & Misura(Dimensioni(Colonna, Riga), "pt"), Nothing) %>><%= Testi(Colonna, Riga) %></text:p>
                                        </table:table-cell> %>
                                </table:table-row> %>
                        </table:table>
                    </office:text>
                </office:body>
            </office:document>

        Dim Percorso As String = Path.Combine(clsGestioneCartelle.CartellaArchivio, Titolo & " " & Now.ToString("yyyy-MM-dd HH-mm-ss") & ".fodt")
        Documento.Save(Percorso)

        Return Percorso

    End Function 'Scrivi

    ''' <summary>
    ''' A length as OpenDocument writes it, with a point whatever the culture: 2.5cm, 11pt.
    ''' </summary>
    Private Shared Function Misura(ByVal Valore As Double, ByVal Unita As String) As String
        Return Valore.ToString("0.##", Globalization.CultureInfo.InvariantCulture) & Unita

    End Function 'Misura

End Class
