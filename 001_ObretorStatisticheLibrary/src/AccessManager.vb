' Each public method opens its own Jet OLE DB connection to the .mdb file at filePath through
' DatabaseManager, does one job, then closes and disposes it in a Finally block, so nothing is
' kept between calls. One method checks the schema for a table, and one runs an arbitrary query
' into a DataTable. The third drops and rebuilds the Tratte table and its indexes, then fills
' Tratte from the sixteen segment column groups of Obretor through a data adapter and command
' builder.
Imports Obretor.Statistiche.DataAccess
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb

Public Class AccessManager
	Public Shared Function IsTablePresent(ByVal filePath As String, ByVal tableName As String) As Boolean
		Dim DB As DatabaseManager = Nothing
		Dim Connection As DbConnection
		Dim ConnectionString As String
		Dim dtSchema As DataTable = Nothing

		Try
			ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
			DB = New DatabaseManager(ConnectionString, "System.Data.OleDb")
			DB.Open()
			Connection = DB.GetDBConnection()
			' The Columns schema collection takes its restrictions in the order catalog, schema,
			' table, so only the third is set; the table counts as present when at least one of
			' its columns comes back.
			dtSchema = Connection.GetSchema("Columns", New String() {Nothing, Nothing, tableName})
			If (dtSchema IsNot Nothing) AndAlso (dtSchema.Rows.Count <> 0) Then
				Return True
			Else
				Return False
			End If
		Finally
			' Runs after either Return, once the result has already been decided.
			If (DB IsNot Nothing) Then
				DB.Close()
				DB.Dispose()
			End If
			If (dtSchema IsNot Nothing) Then
				dtSchema.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Rebuilds Tratte from scratch from the sixteen tr/ta/cl/cmp column groups of Obretor,
	''' writing one row for each segment whose route text is not blank.
	''' </summary>
	Public Shared Sub CreaTableTratte(ByVal filePath As String)
		Dim DB As DatabaseManager = Nothing
		Dim Conn As DbConnection
		Dim ConnectionString As String
		Dim dt As DataTable = Nothing

		Dim dbAdapter As DbDataAdapter = Nothing
		Dim ds As DataSet = Nothing
		Dim dbCommBldr As DbCommandBuilder = Nothing
		Dim tmpSQL As String()
		' An upper bound of 16 gives each array 17 slots; slot 0 stays unused because the loop
		' below runs from 1 to 16.
		Dim i_TrattaMax As Integer = 16
		Dim Tratte(i_TrattaMax) As String
		Dim Classe(i_TrattaMax) As String
		Dim CMP(i_TrattaMax) As String


		Try
			ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
			DB = New DatabaseManager(ConnectionString, "System.Data.OleDb")
			DB.Open()

			tmpSQL = New String(1) {}
   
			'	Aggiunto index CNN, per uso successivo in query biglietteria
			Try
				' Dropping first lets the CREATE INDEX further down reuse the name; on a first run
				' the index is absent and the empty Catch lets the rebuild go on.
				tmpSQL(0) = "DROP INDEX MioIndice ON Obretor"
				DB.ExecNonQuery(tmpSQL(0))
			Catch
			End Try

			' Any failure to drop is swallowed, so if Tratte is still there the CREATE TABLE below
			' throws and only the Finally cleanup runs.
			Try
				tmpSQL(1) = "DROP TABLE Tratte"
				DB.ExecNonQuery(tmpSQL(1))
			Catch ex As Exception
			End Try

			tmpSQL = New String(2) {}
			tmpSQL(0) = "CREATE TABLE Tratte (NBIG TEXT (10), Tratta TEXT (9), Cmp TEXT (3), Classe TEXT (2))"
			tmpSQL(1) = "CREATE  INDEX NewIndex ON Tratte (NBIG)"
			'	Aggiunto index CNN, per uso successivo in query biglietteria
			tmpSQL(2) = "CREATE INDEX MioIndice ON Obretor ([N Biglietto])"
			' The statements run in array order, so the table exists before NewIndex is built on
			' it.
			DB.ExecNonQueries(tmpSQL)

			Conn = DB.GetDBConnection()
    
			' Filling from the freshly created, empty Tratte gives ds.Tables(0) its columns and no
			' rows, which NewRow needs; the command builder derives its INSERT from this SELECT.
			dbAdapter = DbProviderFactories.GetFactory(Conn).CreateDataAdapter()
			ds = New DataSet()
    
			dbAdapter.SelectCommand = Conn.CreateCommand()
			dbAdapter.SelectCommand.CommandText = "SELECT * FROM Tratte"

			dbCommBldr = DbProviderFactories.GetFactory(Conn).CreateCommandBuilder()
			dbCommBldr.DataAdapter = dbAdapter
			dbAdapter.Fill(ds)
			
			' The WHERE clause skips rows whose tr1 is NULL as well as empty, since NULL <> '' is
			' not true; rows are only written when the call returns a non-negative value and dt
			' has been set.
			Dim counter As Integer = DB.ExecQueryTable("SELECT [N Biglietto], tr1, ta1, cl1, cmp1, tr2, ta2, cl2, cmp2, tr3, ta3, cl3, cmp3, tr4, ta4, cl4, cmp4, tr5, ta5, cl5, cmp5, tr6, ta6, cl6, cmp6, tr7, ta7, cl7, cmp7, tr8, ta8, cl8, cmp8, tr9, ta9, cl9, cmp9, tr10, ta10, cl10, cmp10, tr11, ta11, cl11, cmp11, tr12, ta12, cl12, cmp12, tr13, ta13, cl13, cmp13, tr14, ta14, cl14, cmp14, tr15, ta15, cl15, cmp15, tr16, ta16, cl16, cmp16 FROM Obretor WHERE tr1 <> '' ORDER BY Cliente", dt)
			If (counter >= 0) AndAlso (dt IsNot Nothing) Then
				For Each RecordRow As DataRow In dt.Rows
					Dim li_Var As Integer
					For li_Var = 1 To i_TrattaMax
						' DataRow finds Tr1 against the selected tr1 regardless of case, and a
						' NULL segment becomes an empty string. Two empty parts give " - ", which
						' trims to "-" of length 1 and is skipped. "ABC" and "DEF" give "ABC -
						' DEF", exactly the nine characters the Tratta column allows.
						Tratte(li_Var) = RecordRow("Tr" + li_Var.ToString()).ToString + " - " + RecordRow("Ta" + li_Var.ToString()).ToString + ""
						Classe(li_Var) = RecordRow("Cl" + li_Var.ToString()).ToString + ""
						CMP(li_Var) = RecordRow("Cmp" + li_Var.ToString()).ToString + ""
						If Tratte(li_Var).Trim().Length > 1 Then
							Dim Riga As DataRow = ds.Tables(0).NewRow()
							Riga("NBIG") = RecordRow("N Biglietto")
							Riga("Tratta") = Tratte(li_Var)
							Riga("Classe") = Classe(li_Var)
							Riga("cmp") = CMP(li_Var)
							ds.Tables(0).Rows.Add(Riga)
						End If
					Next
				Next

				' Makes the builder generate the INSERT; every row in ds was added above, so
				' Update sends only inserts.
				dbCommBldr.GetInsertCommand()
				dbAdapter.Update(ds)
			End If

		Finally
			If (DB IsNot Nothing) Then
				DB.Close()
				DB.Dispose()
			End If
			If (dt IsNot Nothing) Then
				dt.Dispose()
			End If
			If (dbAdapter IsNot Nothing) Then
				dbAdapter.Dispose()
			End If
			If (dbCommBldr IsNot Nothing) Then
				dbCommBldr.Dispose()
			End If
			If (ds IsNot Nothing) Then
				ds.Dispose()
			End If
		End Try
	End Sub

	''' <summary>
	''' The table is filled before the connection closes and stays usable afterwards; if
	''' ExecQueryTable leaves dt unset the caller gets Nothing, and disposing the result is left to
	''' the caller.
	''' </summary>
	Public Shared Function GetTable(ByVal filePath As String, ByVal query As String) As DataTable
		Dim DB As DatabaseManager = Nothing
		Dim ConnectionString As String
		Dim dt As DataTable = Nothing

		Try
			ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
			DB = New DatabaseManager(ConnectionString, "System.Data.OleDb")
			DB.Open()
			DB.ExecQueryTable(query, dt)
			Return dt
		Finally
			If (DB IsNot Nothing) Then
				DB.Close()
				DB.Dispose()
			End If
		End Try
	End Function

End Class
