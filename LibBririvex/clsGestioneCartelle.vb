Public Class clsGestioneCartelle

    Public Shared Property NomeArea As String = ""
    Public Shared Property NomeProgramma As String = ""

    ''' <summary>
    ''' The folder where the program keeps its files, set by TrovaCartellaArchivio.
    ''' </summary>
    Public Shared Property CartellaArchivio As String = ""

    ''' <summary>
    ''' The archive folder is the user's documents folder, then NomeArea, then NomeProgramma.
    ''' It is created when missing.
    ''' </summary>
    Public Shared Sub TrovaCartellaArchivio()
        ' The names end with a backslash: it becomes the separator of the system, so that the
        ' path can be handed to other programs as well.
        CartellaArchivio = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), NomeArea & NomeProgramma).Replace("\"c, Path.DirectorySeparatorChar)
        Directory.CreateDirectory(CartellaArchivio)

    End Sub 'TrovaCartellaArchivio

End Class
