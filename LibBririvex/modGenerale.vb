Imports System.Media

Public Module modGenerale

    ''' <summary>
    ''' Gives the form the program's name as its caption, which the borderless window shows in
    ''' the task bar.
    ''' </summary>
    Public Sub ImpostaForm(ByVal frm As Form)
        frm.Text = Application.ProductName

    End Sub 'ImpostaForm

    ''' <summary>
    ''' Played after a right answer.
    ''' </summary>
    Public Sub SuonoSi()
        SystemSounds.Asterisk.Play()

    End Sub 'SuonoSi

    ''' <summary>
    ''' Played after a wrong answer.
    ''' </summary>
    Public Sub SuonoNo()
        SystemSounds.Hand.Play()

    End Sub 'SuonoNo

End Module
