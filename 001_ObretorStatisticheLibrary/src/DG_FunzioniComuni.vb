Imports DevComponents.DotNetBar
Imports System.IO

Module DG_FunzioniComuni
    Public DG_Valore As String
    Dim InitialSize As Integer = 0
    Dim Title As String = ""
    Private NomeProcesso As String
    Private NumeroUtentiU As Integer = -1 '--> Serve a far capire che le matrici UtentiChiave e UtentiDati
    '                                        sono vuote senza metterci Nothing per inizializzarle
    Private UtentiChiave(0) As String
    Private UtentiDati(0, 0) As String

    Private Declare Function ShowWindow Lib "user32" (ByVal handle As IntPtr, ByVal nCmd As Integer) As Boolean
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32.dll" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32.dll" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Function SetParent Lib "user32.dll" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    Public Declare Function MoveWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal X As IntPtr, ByVal Y As IntPtr, ByVal nWidth As IntPtr, ByVal nHeight As IntPtr, ByVal bRepaint As IntPtr) As IntPtr

    Public Function Leggi(ByVal Sez As String, ByVal Key As String, ByVal File As String) As String
        '------------------------------------------------------------------------
        ' Incapsulamento della funzione che legge dal file id configurazione
        '------------------------------------------------------------------------
        Dim Letto As String
        Dim Lunghezza As Long
        ' The buffer is 255 spaces. GetPrivateProfileString returns the number of characters
        ' copied, so Left drops the padding. A missing key gives the empty default, and longer
        ' values are cut to 254 characters.
        Letto = New String(" ", 255)
        Dim [Default] As String = ""
        Lunghezza = GetPrivateProfileString(Sez, Key, [Default], Letto, 255, File)
        Leggi = Left(Letto, Lunghezza)

        Return Leggi

    End Function

    Public Sub Scrivi(ByVal Sez As String, ByVal Key As String, ByVal Valore As String, ByVal File As String)
        '------------------------------------------------------------------------
        ' Incapsulamento della funzione che scrive nel file id configurazione
        '------------------------------------------------------------------------

        WritePrivateProfileString(Sez, Key, Valore, File)
    End Sub

    Public Function DG_ConvertiData(ByVal strData As String) As String
        '-------------------------------------------------------------------------------
        ' Conversione dell'elemento paramentrizzato da gg/mm/aaaa ad aaaa/mm/gg 
        ' in modo da poter eseguire via codice condizioni di filtro sul campo data_reg
        ' della tabella archivio.
        '-------------------------------------------------------------------------------

        If strData.Length = 10 Then
            ' Mid is 1-based. For example, "25/12/2023" becomes "2023-12-25".
            Return Mid(strData, 7, 4) & "-" & Mid(strData, 4, 2) & "-" & Mid(strData, 1, 2)
        Else
            ' Any length other than 10 is read as dd/mm/yy, and the two-digit year is compared as
            ' text. "05/03/85" gives "1985-03-05"; "05/03/24" gives "2024-03-05".
            If Mid(strData, 7, 2) > "79" Then
                Return "19" & Mid(strData, 7, 2) & "-" & Mid(strData, 4, 2) & "-" & Mid(strData, 1, 2)
            Else
                Return "20" & Mid(strData, 7, 2) & "-" & Mid(strData, 4, 2) & "-" & Mid(strData, 1, 2)
            End If
        End If

    End Function

    Public Function DG_FiltroUtenti(ByVal Filiale As String, ByVal Settore As String, ByVal Campo As String, ByVal Azienda As String) As String

        Return ""
    End Function

    Public Function DG_Escape(ByVal Valore As String) As String
        'Mette il doppio apice prima di ogni apice nelle comparazioni

        If Not String.IsNullOrEmpty(Valore) Then

            Valore = Replace(Valore, "'", "''")

        End If

        Return Valore

    End Function

    Public Function DG_TrovaNomeDaPercorso(ByVal Percorso As String, ByVal Estensione As Boolean) As String

        DG_TrovaNomeDaPercorso = ""

        If Percorso = "" Then Exit Function
        If Percorso.LastIndexOf("\") > -1 Then
            ' LastIndexOf is 0-based and Mid is 1-based, so +2 starts just after the last
            ' backslash. "c:\a\b.txt" gives "b.txt".
            Percorso = Mid(Percorso, Percorso.LastIndexOf("\") + 2)
        End If

        If Not Estensione Then 'Estrae il nome senza l'estensione

            If Percorso.LastIndexOf(".") > -1 Then
                ' This keeps the characters before the last dot, so "b.txt" gives "b". A name such
                ' as ".ini" gives "".
                Percorso = Mid(Percorso, 1, Percorso.LastIndexOf("."))
            End If

        End If

        Return Percorso
    End Function

    ''' <summary>
    ''' frm must be a Form with a "PanelFiltri" container holding ButtonFiltro1 to ButtonFiltro8.
    ''' </summary>
    Public Sub DG_CaricaImmaginiPannello(ByVal frm As Object)
        For i As Integer = 1 To 8
            CaricaImmagineBottone(frm, "ButtonFiltro" & i.ToString)
        Next
    End Sub

    Private Sub CaricaImmagineBottone(ByVal frm As Form, ByVal NomeBottone As String)

        ' Bottone is Object, so Image is late bound. A missing button yields Nothing and the next
        ' line throws.
        Dim Bottone As Object = frm.Controls("PanelFiltri").Controls(NomeBottone)
        Bottone.Image = Global.Obretor.Statistiche.Library.My.Resources.Resources.Calendar16

    End Sub

    Public Function DG_TrovaColonnaInDataGridView(ByVal griglia As DataGridView, ByVal NomeColonna As String) As Integer
        For Each datacolumn As DataGridViewColumn In griglia.Columns
            If datacolumn.Name = NomeColonna Then
                Return datacolumn.Index
            End If
        Next
        ' -1 means no column has that name.
        Return -1
    End Function

    Public Sub DG_ComponiComboFiltri(ByRef Combo As ComboBox, ByVal MatriceValori() As Object, ByVal ValoreDefault As String)
        'Imposta come elementi del combo i valori contenuti nella matrice MatriceValore 
        'In oltre imposta come selezionato l'elemento ValoreDefault 

        With Combo
            .Items.Clear()
            .Items.AddRange(MatriceValori)
            ' MaxDropDownItems accepts only 1 to 100 rows.
            .MaxDropDownItems = Math.Max(1, Math.Min(.Items.Count, 100))
            .SelectedItem = ValoreDefault
        End With

    End Sub

    Public Sub DG_PulisciRegistro()
        '----------------------------------------------------------------------------------------------------
        ' Cancella tutti gli elementi del registro che iniziano con il numero di processo Wexa
        '----------------------------------------------------------------------------------------------------
        Dim CurrentKey As Object

        ' Only values whose names start with NProcessoWexa are touched. Values of other processes
        ' in the same key are kept. A missing key makes OpenSubKey return Nothing, and the loop
        ' throws. The key is opened once, writable, and closed at the end.
        Using ChiaveRegistro As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(DG_VariabiliComuni.Perc, True)
            For Each CurrentKey In ChiaveRegistro.GetValueNames()

                If CurrentKey.ToString.StartsWith(DG_VariabiliComuni.NProcessoWexa) Then
                    System.Windows.Forms.Application.DoEvents()
                    Try
                        'Si tenta la cancellazione, ma se il valore manca si verifica un errore
                        ChiaveRegistro.DeleteValue(CurrentKey.ToString)
                    Catch
                        'Se il valore non è presente si ricrea con valore tappo
                        'E' necessario visto che la ScriviRegistro inizializza la chiave del registro
                        ChiaveRegistro.SetValue(CurrentKey.ToString, "")
                    End Try
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The value name is prefixed with NProcessoWexa so each process has its own values.
    ''' CreateSubKey opens the key or creates it if absent.
    ''' </summary>
    Public Sub ScriviRegistro(ByVal Chiave As String, ByVal Valore As String)
        '---------------------------------------------------------------------------------------------------------
        ' Modifica una chiave del registro di windows
        '---------------------------------------------------------------------------------------------------------

        Using ChiaveRegistro As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(DG_VariabiliComuni.Perc)
            ChiaveRegistro.SetValue(DG_VariabiliComuni.NProcessoWexa & Chiave, Valore)
        End Using
    End Sub

    Public Sub DG_AttendiRispostaObretor(Optional ByVal EliminaFile As Boolean = True)
        '----------------------------------------------------------------------------------------------------------
        ' Attende che Obretor7 crei il file che sta ad indicare l'esecuzione di tutti ii metodi
        '----------------------------------------------------------------------------------------------------------
        Dim NomeFile As String

        ' The flag file is named after the process number and sits in a fixed folder, not in
        ' MyApp.ObretorTempDirPath.
        NomeFile = "c:\obretor\temp\" & DG_VariabiliComuni.NProcessoWexa & ".smr"

        ' There is no timeout, so this waits until the file appears. DoEvents keeps the UI
        ' responsive but also lets user events run during the wait.
        Do Until My.Computer.FileSystem.FileExists(NomeFile)
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
        Loop

        If EliminaFile Then
            ' The delete is retried every 100 ms until it succeeds, for example while the file is
            ' still locked.
            Do
                Try
                    My.Computer.FileSystem.DeleteFile(NomeFile)
                    Exit Do
                Catch
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                End Try
            Loop
        End If

        ' Via di se # vado in loop 
        ScriviRegistro("COMMAND", "")
        ' COMMAND is emptied before TERMINATO is set, so whoever sees OK finds no pending command.
        ScriviRegistro("TERMINATO", "OK")
    End Sub

End Module
