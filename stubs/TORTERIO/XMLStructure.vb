' Stand-in for the host program TORTERIO: its project with the data sources, their PostgreSQL
' connection, and the small types that the plug-in's signatures name.
Namespace XMLStructure
    ''' <summary>The host's open project and the data sources that it holds by name.</summary>
    Public Class XMLProject
        Public Shared Property ActiveProject As XMLProject
        Public ReadOnly Property DataSources As New Dictionary(Of String, TORTERIODataSource)

        ''' <summary>The data source of that name, or Nothing.</summary>
        Public Function GetDataSource(name As String) As TORTERIODataSource
            Dim dataSource As TORTERIODataSource = Nothing
            DataSources.TryGetValue(name, dataSource)
            Return dataSource
        End Function
    End Class

    Public Class TORTERIODataSource
        ''' <summary>Connection string of the database, from the environment variable RV_CONNECTION.</summary>
        Public Shared ReadOnly Property ConnectionString As String = If(Environment.GetEnvironmentVariable("RV_CONNECTION"), "Host=localhost;Database=rechnungen;Username=postgres;Password=postgres")

        ''' <summary>A new, closed connection to the data source's database.</summary>
        Public ReadOnly Property Connection As NpgsqlConnection
            Get
                Return New NpgsqlConnection(ConnectionString)
            End Get
        End Property
    End Class

    Namespace XMLDocument
        Public Class XMLDoc
        End Class
    End Namespace
End Namespace

Namespace TORTERIOCollections
    Public Class TORTERIOHashArrayList
    End Class
End Namespace

Namespace Enums
    Public Enum eDocCategories
        unknown
    End Enum
End Namespace

Public Class LogHandler
    Public Shared Sub ShowError(source As Type, message As String, ex As Exception)
        Console.Error.WriteLine(source.FullName & ": " & ex.ToString())
        MessageBox.Show(message, source.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class
