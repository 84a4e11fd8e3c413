Imports Npgsql
Imports TORTERIO.XMLStructure

''' <summary>Database work of invoice management.</summary>
Public Class DBLayer
    ''' <summary>Name of the document category of invoice management.</summary>
    Public Const DocCategory As String = "Rechnungsverwaltung"

    ''' <summary>Adds the document category of invoice management to the data source unless it is there.</summary>
    Public Shared Sub AddDocCategories(dataSource As TORTERIODataSource)
        Using con = dataSource.Connection, cmd As New NpgsqlCommand("INSERT INTO doc_category (name) VALUES (@name) ON CONFLICT (name) DO NOTHING", con)
            cmd.Parameters.AddWithValue("name", DocCategory)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
