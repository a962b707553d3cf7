''' <summary>
''' Two counters one above the other: right answers, then wrong ones, each a caption over its count.
''' </summary>
Public Class ctrlEsattiErratiVerticale
    Inherits UserControl

    Private ReadOnly LabelEsatti As New Label With {.Name = "LabelEsatti", .Text = "Esatti"}
    Private ReadOnly LabelNumeroEsatti As New Label With {.Name = "LabelNumeroEsatti", .Text = "0"}
    Private ReadOnly LabelErrati As New Label With {.Name = "LabelErrati", .Text = "Errati"}
    Private ReadOnly LabelNumeroErrati As New Label With {.Name = "LabelNumeroErrati", .Text = "0"}
    ''' <summary>
    ''' The array order is the row order: the caption of right answers, its count, the caption of
    ''' wrong answers, its count. Field initializers run top down, so the four labels already exist
    ''' when the array is filled.
    ''' </summary>
    Private ReadOnly Etichette As Label() = {LabelEsatti, LabelNumeroEsatti, LabelErrati, LabelNumeroErrati}

    ''' <summary>
    ''' Both counts start at 0 to match the labels' initial text; only Esatto and Errato change
    ''' them, and nothing in the control sets them back.
    ''' </summary>
    Private Esatti, Errati As Integer
    ''' <summary>
    ''' Defaults for all four labels, applied by the constructor through ApplicaEtichette and
    ''' changed through ColoreEtichette and DimensioneFont.
    ''' </summary>
    Private Colore As Color = Color.Black
    Private Dimensione As Single = 10

    ''' <summary>
    ''' Which set of pictures the control shows. The art is missing, so the value is only kept.
    ''' </summary>
    Public Property TipoImmagini As Integer

    Public Sub New()
        Dim Tabella As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 4, .BackColor = Color.Transparent}

        For Each Etichetta As Label In Etichette
            Etichetta.Dock = DockStyle.Fill
            Etichetta.TextAlign = ContentAlignment.MiddleCenter
            Etichetta.BackColor = Color.Transparent
            ' One RowStyle per label, four at 25% each, so the rows share the control's height
            ' equally.
            Tabella.RowStyles.Add(New RowStyle(SizeType.Percent, 25))
            ' With a single column, each added label takes the next row, in the order of
            ' Etichette.
            Tabella.Controls.Add(Etichetta)
        Next Etichetta

        Controls.Add(Tabella)
        ' Without this call the labels would keep the default font and colour until one of the two
        ' properties is set.
        ApplicaEtichette()

    End Sub 'New

    Public Property StringaEsatti As String
        Get
            Return LabelEsatti.Text
        End Get
        Set(ByVal value As String)
            LabelEsatti.Text = value
        End Set
    End Property

    Public Property StringaErrati As String
        Get
            Return LabelErrati.Text
        End Get
        Set(ByVal value As String)
            LabelErrati.Text = value
        End Set
    End Property

    Public Property ColoreEtichette As Color
        Get
            Return Colore
        End Get
        Set(ByVal value As Color)
            Colore = value
            ' Both setters reapply to all four labels at once, counts included, so a change shows
            ' without waiting for an answer.
            ApplicaEtichette()
        End Set
    End Property

    Public Property DimensioneFont As Single
        Get
            Return Dimensione
        End Get
        Set(ByVal value As Single)
            Dimensione = value
            ApplicaEtichette()
        End Set
    End Property

    Public Sub Esatto()
        Esatti += 1
        LabelNumeroEsatti.Text = Esatti.ToString

    End Sub 'Esatto

    Public Sub Errato()
        Errati += 1
        LabelNumeroErrati.Text = Errati.ToString

    End Sub 'Errato

    Private Sub ApplicaEtichette()
        For Each Etichetta As Label In Etichette
            Etichetta.ForeColor = Colore
            ' Every label gets the same bold Verdana at Dimensione, replacing any font it had
            ' before.
            Etichetta.Font = New Font("Verdana", Dimensione, FontStyle.Bold)
        Next Etichetta

    End Sub 'ApplicaEtichette

End Class
