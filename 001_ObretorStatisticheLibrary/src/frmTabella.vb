' Shows every row of the Obretor table from an Access database file in a grid. On Load it opens
' the file, fills tblObretor and binds it to the grid, and on closing it disposes the table.
Imports DevComponents.DotNetBar

Imports Obretor.Statistiche.DataAccess
Imports Obretor.Statistiche.Common

Public Class frmTabella

    Private _dbConnectionString As String

    Private tblObretor As DataTable = Nothing


    ''' <summary>
    ''' Despite the name, this holds a database file path. Load reads it, so it must be set before
    ''' the form is shown.
    ''' </summary>
    Public Property DBConnectionString() As String
        Get
            Return _dbConnectionString
        End Get
        Set(ByVal value As String)
            _dbConnectionString = value
        End Set
    End Property

    Private Sub loadTabella(ByVal filePath As String)

        Dim repo As DatabaseManager = Nothing

        Try

            ' For C:\dati\stat.mdb the Data Source becomes that path, opened with the Jet 4.0
            ' provider.
            Dim connString As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Persist Security Info=False", filePath)

            repo = New DatabaseManager(connString, "System.Data.OleDb")

            repo.Open()

            repo.ExecQueryTable("SELECT * FROM Obretor", tblObretor)

            DataGridView1.DataSource = tblObretor

        Catch ex As Exception
            MyApp.Logs.AppendError(ex, True)
            MyApp.ShowErrorMessage("Si è verificato un errore durante l'accesso al database")
        Finally

            ' Runs on success and failure alike; repo stays Nothing if its constructor threw.
            If repo IsNot Nothing Then
                repo.Close()
                repo.Dispose()
            End If

        End Try

    End Sub

    Private Sub frmTabella_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If tblObretor IsNot Nothing Then
            tblObretor.Dispose()
        End If

    End Sub

    Private Sub frmTabella_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        loadTabella(DBConnectionString)


    End Sub


End Class
