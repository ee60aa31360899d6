' Part of the Jet stand-in (JetOverSqlite.vb). Mono lists its own OleDb provider, which it does not
' implement, before any configuration entry, so configuration cannot register the stand-in under
' "System.Data.OleDb": the start and the tests put it in that place of the provider table instead.
Imports System.Data
Imports System.Data.Common
Imports System.Reflection

Namespace Statistiche.Stubs.Jet

    Public Module JetStandIn

        ''' <summary>On Mono, makes "System.Data.OleDb" name the Jet stand-in; elsewhere does nothing.</summary>
        Public Sub Register()
            If Type.GetType("Mono.Runtime") Is Nothing Then Return
            Dim getProviderTable As MethodInfo = GetType(DbProviderFactories).GetMethod("GetProviderTable", BindingFlags.NonPublic Or BindingFlags.Static)
            Dim table As DataTable = CType(getProviderTable.Invoke(Nothing, Nothing), DataTable)
            Dim row As DataRow = table.Rows.Find("System.Data.OleDb")
            If row IsNot Nothing Then row.Delete()
            table.Rows.Add("Jet stand-in over SQLite", "Jet stand-in over Mono.Data.Sqlite", "System.Data.OleDb", "Statistiche.Stubs.Jet.JetProviderFactory, Statistiche.Stubs")
            table.AcceptChanges()
        End Sub

    End Module

End Namespace
