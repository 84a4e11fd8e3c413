Imports Npgsql
Imports TORTERIO.XMLStructure

''' <summary>Report data of invoice management.</summary>
Public Class FMRechnung
    ''' <summary>Name under which the host keeps the display names of the report's columns.</summary>
    Public Const UniverseName As String = "Rechnungsverwaltung"
    Friend Const SelectRechnungen As String = "SELECT id AS ""ID"", nummer AS ""Nummer"", datum AS ""Datum"", betrag AS ""Betrag"" FROM rechnung"

    ''' <summary>The invoices with those IDs, in the table "Rechnungen".</summary>
    Public Shared Function GetInvoiceUniverse(dataSource As TORTERIODataSource, ids As Integer()) As DataSet
        Dim universe As New DataSet(UniverseName)
        Using adapter As New NpgsqlDataAdapter(SelectRechnungen & " WHERE id = ANY(@ids) ORDER BY datum, nummer", dataSource.Connection)
            adapter.SelectCommand.Parameters.AddWithValue("ids", ids)
            adapter.Fill(universe, "Rechnungen")
        End Using
        Return universe
    End Function
End Class
