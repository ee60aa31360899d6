Imports ICSharpCode.SharpZipLib.Zip
Imports Obretor.Statistiche.Common

''' <summary>
''' Tests ZipManager round trips, its zero results on a missing input and how Unzip handles entry
''' paths. Each test works in its own fresh temporary folder, which is deleted afterwards. ZipFile
''' and Unzip return a count that the tests compare with the number of entries.
''' </summary>
<TestFixture>
Public Class ZipTests

    Private _cartella As String

    <SetUp>
    Public Sub CartellaVuota()
        ' A new GUID in the folder name keeps test runs from sharing files.
        _cartella = Path.Combine(Path.GetTempPath(), "zip-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(_cartella, "in"))
    End Sub

    <TearDown>
    Public Sub Pulisci()
        Directory.Delete(_cartella, True)
    End Sub

    <TestCase("")>
    <TestCase("segreta")>
    Public Sub ZipThenUnzipGivesBackTheFile(password As String)
        Dim origine As String = Path.Combine(_cartella, "in", "report.txt")
        File.WriteAllText(origine, "Statistiche di prova")
        Dim archivio As String = Path.Combine(_cartella, "report.zip")
        ' Both an empty password and a set one must round-trip the single file.
        Assert.AreEqual(1, ZipManager.ZipFile(origine, archivio, password))
        Dim uscita As String = Path.Combine(_cartella, "out") & "/"
        Directory.CreateDirectory(uscita)
        Assert.AreEqual(1, ZipManager.Unzip(archivio, uscita, password))
        Assert.AreEqual("Statistiche di prova", File.ReadAllText(Path.Combine(uscita, "report.txt")))
    End Sub

    <Test>
    Public Sub MissingFileOrArchiveGivesZero()
        ' A missing source gives 0 and leaves no archive behind. An empty archive path also gives
        ' 0.
        Assert.AreEqual(0, ZipManager.ZipFile(Path.Combine(_cartella, "manca.txt"), Path.Combine(_cartella, "a.zip")))
        Assert.IsFalse(File.Exists(Path.Combine(_cartella, "a.zip")))
        Assert.AreEqual(0, ZipManager.Unzip("", _cartella & "/"))
    End Sub

    <Test>
    Public Sub UnzipMakesFoldersAndSkipsParentSteps()
        Dim archivio As String = Path.Combine(_cartella, "misto.zip")
        Using zip As ZipOutputStream = New ZipOutputStream(File.Create(archivio))
            ' The entries are a folder, a file inside it, one that steps to the parent, and one
            ' with a ". ." segment.
            For Each nome As String In {"dati/", "dati/a.txt", "../fuori.txt", "x/. ./y.txt"}
                zip.PutNextEntry(New ZipEntry(nome))
                If Not nome.EndsWith("/") Then zip.Write({65, 66}, 0, 2)
            Next
        End Using
        Dim uscita As String = Path.Combine(_cartella, "out", "dentro") & "/"
        Directory.CreateDirectory(uscita)
        ' All four entries are counted, including the two that are never written.
        Assert.AreEqual(4, ZipManager.Unzip(archivio, uscita))
        Assert.AreEqual("AB", File.ReadAllText(Path.Combine(uscita, "dati", "a.txt")))
        Assert.IsFalse(File.Exists(Path.Combine(_cartella, "out", "fuori.txt")))
        Assert.IsFalse(Directory.Exists(Path.Combine(uscita, "x")))
    End Sub

End Class
