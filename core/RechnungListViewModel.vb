Imports Npgsql
Imports TORTERIO.XMLStructure

''' <summary>State of the invoice list: the invoices of the data source and the rows selected in the list.</summary>
Public Class RechnungListViewModel
    Public ReadOnly Property Rechnungen As New DataTable("Rechnungen")
    ''' <summary>The selected rows (DataRowView) of Rechnungen.DefaultView.</summary>
    Public Property Selected As IList = New List(Of DataRowView)

    Public Sub New(dataSource As TORTERIODataSource)
        Using adapter As New NpgsqlDataAdapter(FMRechnung.SelectRechnungen & " ORDER BY datum, nummer", dataSource.Connection)
            adapter.Fill(Rechnungen)
        End Using
    End Sub

    ''' <summary>The IDs of the selected invoices, for FMRechnung.GetInvoiceUniverse.</summary>
    Public Function GetReportIds() As Integer()
        Return Selected.Cast(Of DataRowView)().Select(Function(row) CInt(row("ID"))).ToArray()
    End Function
End Class
