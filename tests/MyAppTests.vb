''' <summary>
''' Checks start-up and the settings cycle: Initialize creates folders, the log and a settings file,
''' and AppSettings saves, loads and upgrades an older file. Settings live in statistiche.config.xml
''' under Cartella, with statistiche.config as the older file and .bkp as its copy. SetUp deletes
''' all three, so each test begins with none.
''' </summary>
<TestFixture>
Public Class MyAppTests

    Private Function Impostazioni(nome As String) As String
        Return Path.Combine(Cartella, nome)
    End Function

    <SetUp>
    Public Sub NessunFile()
        For Each nome As String In {"statistiche.config", "statistiche.config.bkp", "statistiche.config.xml"}
            File.Delete(Impostazioni(nome))
        Next
    End Sub

    <Test>
    Public Sub InitializeMakesFoldersLogAndSettings()
        ' Temp\Statistiche is made in the parent of Cartella. The log is
        ' Log\Tools\Statistiche.log, with a level tag before each message, and the settings file
        ' is written.
        MyApp.Initialize()
        Assert.IsTrue(MyApp.Initialized)
        Assert.IsTrue(Directory.Exists(Path.Combine(Directory.GetParent(Cartella).FullName, "Temp", "Statistiche")))
        MyApp.Logs.AppendError("errore di prova")
        MyApp.Logs.AppendDebug("debug di prova")
        Dim log As String = File.ReadAllText(Path.Combine(Cartella, "Log", "Tools", "Statistiche.log"))
        StringAssert.Contains("[ERROR] errore di prova", log)
        StringAssert.Contains("[DEBUG] debug di prova", log)
        Assert.IsTrue(File.Exists(Impostazioni("statistiche.config.xml")))
    End Sub

    <Test>
    Public Sub SavedPeriodsComeBackFromLoad()
        Dim salvate As New AppSettings
        ' Load succeeds even though SetUp left no settings file.
        Assert.IsTrue(salvate.Load())
        salvate.PeriodoBig.DataInizio = "01/01/2024"
        salvate.PeriodoEsp.NumeroPeriodi = 6
        salvate.PeriodoPra.ElaboraSu = AppConstants.INIZIO_PRA
        Assert.IsTrue(salvate.Save())
        Dim lette As New AppSettings
        Assert.IsTrue(lette.Load())
        Assert.AreEqual("01/01/2024", lette.PeriodoBig.DataInizio)
        Assert.AreEqual(6, lette.PeriodoEsp.NumeroPeriodi)
        Assert.AreEqual(AppConstants.INIZIO_PRA, lette.PeriodoPra.ElaboraSu)
    End Sub

    <Test>
    Public Sub OldSettingsFileIsMigrated()
        ' The older file lacks NumeroPeriodi. Load reads it and fills in 12, copies it unchanged
        ' to .bkp, deletes it, and writes the new file holding 12.
        Dim vecchio As String = "<AppSettings><PeriodoBig><Periodo>Mese</Periodo><DataInizio>01/01/2023</DataInizio></PeriodoBig></AppSettings>"
        File.WriteAllText(Impostazioni("statistiche.config"), vecchio)
        Dim lette As New AppSettings
        Assert.IsTrue(lette.Load())
        Assert.AreEqual("Mese", lette.PeriodoBig.Periodo)
        Assert.AreEqual(12, lette.PeriodoBig.NumeroPeriodi)
        Assert.AreEqual(vecchio, File.ReadAllText(Impostazioni("statistiche.config.bkp")))
        Assert.IsFalse(File.Exists(Impostazioni("statistiche.config")))
        StringAssert.Contains("<NumeroPeriodi>12</NumeroPeriodi>", File.ReadAllText(Impostazioni("statistiche.config.xml")))
    End Sub

    <Test>
    Public Sub OldFileBesideTheCurrentOneIsDeletedUnread()
        Dim correnti As New AppSettings
        correnti.PeriodoBig.Periodo = "Anno"
        correnti.Save()
        ' When the new file exists, the older one is deleted without being read, so Periodo stays
        ' Anno.
        File.WriteAllText(Impostazioni("statistiche.config"), "<AppSettings><PeriodoBig><Periodo>Mese</Periodo></PeriodoBig></AppSettings>")
        Dim lette As New AppSettings
        Assert.IsTrue(lette.Load())
        Assert.AreEqual("Anno", lette.PeriodoBig.Periodo)
        Assert.IsFalse(File.Exists(Impostazioni("statistiche.config")))
    End Sub

End Class
