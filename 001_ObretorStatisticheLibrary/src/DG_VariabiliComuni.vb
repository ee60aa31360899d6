' Holds shared defaults that other modules read: user identity, external launcher settings, the
' ini path, and the registry key and process prefix that DG_FunzioniComuni uses to name registry
' values and the flag file.
Imports DevComponents.DotNetBar
Module DG_VariabiliComuni

    'Proprietà Utente Corrente
    Public Azienda As String = ""
    Public UtenteCorrente As String = "UTENTE"
    Public FilialeCorrente As String = "01"
    Public SettoreCorrente As String = "02"

    'Proprieta' programma AT1koin per richiamare lancia bolle
    Public ImmagineAT As Integer
    Public ProgrammaAT As String = ""
    Public ParametriAT As String = ""

    'First File Path


    Public PercorsoIni As String = "c:\obretor\obretor06a.ini"


    'Variabili di comunicazione con obretor
    Public PercorsoWexa As String = "c:\obretor\wexa31\wexa.exe"
    Public StrParametriObretor As String = ""
    Public RigaDiComandoWexa As String = ""
    ''' <summary>
    ''' Prefix for every registry value ScriviRegistro writes and DG_PulisciRegistro deletes, and
    ''' the name of the .smr flag file, so it must be set before those run.
    ''' </summary>
    Public NProcessoWexa As String = ""
    Public Perc As String = "Software\Prologue Software\Configuration\Abal\Abal~Environ"
    Public PercorsoDati As String = ""
    Public sw As New System.Diagnostics.Stopwatch

    Public HProcessoWexa As Long
    Public IDProcessoWexa As Long

    Public ValoreDelCampoDiRicerca As Object = ""

    ''' <summary>
    ''' Computed when the module starts, which makes MyApp.AppWorkingDirectory resolve at that
    ''' moment; each of these paths ends with a backslash.
    ''' </summary>
    Public PercorsoMemo As String = String.Concat(MyApp.AppWorkingDirectory, "\memo\")
    Public PercorsoLink As String = String.Concat(MyApp.AppWorkingDirectory, "\link\")
    Public PercorsoNews As String = String.Concat(MyApp.AppWorkingDirectory, "\news\")

   
End Module
