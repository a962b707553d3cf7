' Stand-in for the third-party FengariSystem.Windows.Forms.WinFormResizer component, which no
' registry serves: a small working replacement with only the members that the program's
' designer uses. It scales the target form's controls, as drawn, to the form's current size.

Namespace FengariSystem.Windows.Forms

    Public Enum ImageLayoutStyles
        Zoom
    End Enum

    Public Class ExtendedBackgroundProperties
        Public Property ImageLayoutStyle As ImageLayoutStyles
    End Class

    Public Class WinFormResizer
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String
        Public Property ReferenceDpi As Integer
        Public Property ReferenceHeight As Integer
        Public Property ReferenceWidth As Integer
        Public Property SaveTargetBounds As Boolean

        Public WithEvents Target As Form
        Private DimensioneDisegnata As Size
        Private ReadOnly Disegno As New Dictionary(Of Control, (Limiti As Rectangle, Carattere As Font))

        Public Sub New(ByVal Contenitore As IContainer)
            Contenitore.Add(Me)
        End Sub

        Public Sub SetExtendedBackground(ByVal Controllo As Control, ByVal Proprieta As ExtendedBackgroundProperties)
            If Proprieta.ImageLayoutStyle = ImageLayoutStyles.Zoom Then Controllo.BackgroundImageLayout = ImageLayout.Zoom
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' The target's client size and its controls' bounds and fonts, as designed.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            DimensioneDisegnata = Target.ClientSize
            For Each Controllo As Control In Target.Controls
                If Controllo.Dock = DockStyle.None Then Disegno(Controllo) = (Controllo.Bounds, Controllo.Font)
            Next Controllo
        End Sub

        ''' <summary>
        ''' Bounds follow the ratio of the current client size to the designed one, fonts the
        ''' smaller of the two ratios.
        ''' </summary>
        Private Sub Target_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Target.Resize
            If Target.ClientSize.Width = 0 OrElse Target.ClientSize.Height = 0 Then Exit Sub

            Dim RapportoX As Single = Target.ClientSize.Width / DimensioneDisegnata.Width
            Dim RapportoY As Single = Target.ClientSize.Height / DimensioneDisegnata.Height

            For Each Voce In Disegno
                Dim Limiti As Rectangle = Voce.Value.Limiti
                Voce.Key.Bounds = Rectangle.Round(New RectangleF(Limiti.X * RapportoX, Limiti.Y * RapportoY, Limiti.Width * RapportoX, Limiti.Height * RapportoY))
                Voce.Key.Font = New Font(Voce.Value.Carattere.FontFamily, Voce.Value.Carattere.Size * Math.Min(RapportoX, RapportoY), Voce.Value.Carattere.Style, Voce.Value.Carattere.Unit)
            Next Voce
        End Sub

    End Class

End Namespace
