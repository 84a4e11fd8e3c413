Imports Npgsql
Imports Rechnungsverwaltung.Core
Imports TORTERIO.XMLStructure
Imports Xunit

''' <summary>Invoice management against the database that stubs/setup.sh prepares.</summary>
Public Class RechnungTests
    ''' <summary>
    ''' Each connection taken from this data source is new and closed, so every helper opens its own
    ''' and disposes it.
    ''' </summary>
    Private ReadOnly m_DataSource As New TORTERIODataSource()

    Private Function Scalar(sql As String, value As Object) As Object
        Using con = m_DataSource.Connection, cmd As New NpgsqlCommand(sql, con)
            cmd.Parameters.AddWithValue("value", value)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Adds that many invoices and returns their IDs in the order of the list.</summary>
    Private Function AddRechnungen(count As Integer) As Integer()
        ' The CTE inserts rows T-1 to T-count with today's date and amount n, and array_agg
        ' returns their IDs ascending; Return converts that array to Integer().
        Return Scalar("WITH r AS (INSERT INTO rechnung (nummer, datum, betrag) SELECT 'T-' || n, current_date, n FROM generate_series(1, @value) n RETURNING id) " &
                      "SELECT array_agg(id ORDER BY id) FROM r", count)
    End Function

    <Fact>
    Public Sub ListReportsTheSelectedInvoices()
        Dim ids = AddRechnungen(3)
        Dim viewModel As New RechnungListViewModel(m_DataSource)
        ' The view model loads every invoice, including rows left by earlier runs, so only the
        ' three new IDs are kept.
        Dim rows = viewModel.Rechnungen.DefaultView.Cast(Of DataRowView)().Where(Function(row) ids.Contains(row("ID"))).ToList()
        Assert.Equal(3, rows.Count)

        ' Replacing Selected stands in for a grid; selecting rows 0 and 2 checks that row 1 is
        ' left out.
        viewModel.Selected = New List(Of DataRowView) From {rows(0), rows(2)}

        Assert.Equal({rows(0)("ID"), rows(2)("ID")}, viewModel.GetReportIds())
    End Sub

    <Fact>
    Public Sub AddDocCategoriesAddsTheCategoryOnce()
        ' Deleting first keeps the count independent of earlier runs; the second call hits ON
        ' CONFLICT, and count(*) comes back as Long, hence 1L.
        Scalar("DELETE FROM doc_category WHERE name = @value", DBLayer.DocCategory)

        DBLayer.AddDocCategories(m_DataSource)
        DBLayer.AddDocCategories(m_DataSource)

        Assert.Equal(1L, Scalar("SELECT count(*) FROM doc_category WHERE name = @value", DBLayer.DocCategory))
    End Sub

    <Fact>
    Public Sub InvoiceUniverseHoldsExactlyTheRequestedInvoices()
        Dim ids = AddRechnungen(3)

        Dim universe = FMRechnung.GetInvoiceUniverse(m_DataSource, {ids(0), ids(2)})

        ' The ANY filter drops earlier rows; both share today's date, and T-1 sorts before T-3.
        Assert.Equal({ids(0), ids(2)}, universe.Tables("Rechnungen").Rows.Cast(Of DataRow)().Select(Function(row) row("ID")))
        ' An empty array matches nothing under ANY, yet Fill still creates the table.
        Assert.Empty(FMRechnung.GetInvoiceUniverse(m_DataSource, {}).Tables("Rechnungen").Rows)
    End Sub
End Class
