''' <summary>
''' Start of the program: sets up MyApp, then opens the screen named by the arguments:
''' pratiche|espletamenti|biglietti|voli reportIndex [periodo], or tabella file.mdb.
''' </summary>
Module Program

    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Global.Statistiche.Stubs.Jet.JetStandIn.Register()
        MyApp.Initialize()
        Application.Run(CreaForm(args))
    End Sub

    Public Function CreaForm(ByVal args As String()) As Form
        ' The screen name is matched case-insensitively, so "TABELLA" works too; for tabella the
        ' second argument is used as the connection string.
        If args(0).ToLower() = "tabella" Then
            Dim tabella As New frmTabella
            tabella.DBConnectionString = args(1)
            Return tabella
        End If

        Dim report As frmReportBase
        Select Case args(0).ToLower()
            Case "pratiche"
                report = New frmReportPratiche
            Case "espletamenti"
                report = New frmReportEspletamenti
            Case "biglietti"
                report = New frmReportBiglietti
            Case "voli"
                report = New frmReportVoli
            Case Else
                Throw New ArgumentException("Schermata sconosciuta: " & args(0))
        End Select
        ' Period mode is on only when a third argument equal to "periodo" (any case) is present;
        ' it is set before the report index.
        report.SetReportPeriodo(args.Length > 2 AndAlso args(2).ToLower() = "periodo")
        ' A report index that is not numeric makes CInt throw, so no form is returned.
        report.SetReportIndex(CInt(args(1)))
        Return report
    End Function

End Module
