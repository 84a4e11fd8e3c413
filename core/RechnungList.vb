Imports System.Windows.Controls
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

''' <summary>WPF list of the invoices of a data source; the rows selected in it are reported on.</summary>
Public Class RechnungList
    Inherits UserControl

    ''' <summary>State of the list that is open now.</summary>
    Public Shared m_viewModel As RechnungListViewModel

    Public Sub New(dataSource As TORTERIODataSource, manager As PlugInManager)
        m_viewModel = New RechnungListViewModel(dataSource)
        Dim grid As New DataGrid With {.ItemsSource = m_viewModel.Rechnungen.DefaultView, .IsReadOnly = True}
        m_viewModel.Selected = grid.SelectedItems
        Content = grid
    End Sub
End Class
