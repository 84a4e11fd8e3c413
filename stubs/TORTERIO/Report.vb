' Stand-in for the host program TORTERIO: the Word and Excel report writers, on DocumentFormat.OpenXml.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports TORTERIO.XMLStructure

Namespace BLL
    Public Class UniversHelper
        ''' <summary>Removes the tab columns, those whose names start with prefix ("Tab" for Nothing),
        ''' from the table of that name, or from every table for Nothing.</summary>
        Public Shared Sub RemoveTabColumnsFromTable(dataSet As DataSet, tableName As String, prefix As String)
            For Each table As DataTable In dataSet.Tables
                If tableName Is Nothing OrElse table.TableName = tableName Then
                    For Each column In table.Columns.Cast(Of DataColumn)().Where(Function(c) c.ColumnName.StartsWith(If(prefix, "Tab"))).ToList()
                        table.Columns.Remove(column)
                    Next
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace BLL.Report
    Public Class Word
        ''' <summary>Writes outputPath from the template: its body once for each row, each {Column}
        ''' in a text run replaced by that row's value.</summary>
        Public Shared Sub NewWordFromTemplate(dataSource As TORTERIODataSource, templatePath As String, outputPath As String, table As DataTable)
            IO.File.Copy(templatePath, outputPath, True)
            Using document = WordprocessingDocument.Open(outputPath, True)
                Dim body = document.MainDocumentPart.Document.Body
                Dim last = body.GetFirstChild(Of DocumentFormat.OpenXml.Wordprocessing.SectionProperties)()
                Dim template = body.ChildElements.Where(Function(element) element IsNot last).ToList()
                template.ForEach(Sub(element) element.Remove())
                For Each row As DataRow In table.Rows
                    For Each element In template
                        Dim copy = element.CloneNode(True)
                        For Each text In copy.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Text)()
                            For Each column As DataColumn In table.Columns
                                text.Text = text.Text.Replace("{" & column.ColumnName & "}", Format(row(column)))
                            Next
                        Next
                        body.InsertBefore(copy, last)
                    Next
                Next
            End Using
        End Sub

        ''' <summary>The display names that the data source keeps for the columns of that data set.</summary>
        Public Shared Function GetColumnDisplayNames(dataSource As TORTERIODataSource, category As Enums.eDocCategories, dataSetName As String) As Dictionary(Of String, String)
            Dim names As New Dictionary(Of String, String)
            Using con = dataSource.Connection, cmd As New NpgsqlCommand("SELECT column_name, display_name FROM column_display_name WHERE data_set = @dataSet", con)
                cmd.Parameters.AddWithValue("dataSet", dataSetName)
                con.Open()
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        names(reader.GetString(0)) = reader.GetString(1)
                    End While
                End Using
            End Using
            Return names
        End Function

        Friend Shared Function Format(value As Object) As String
            Return If(TypeOf value Is Date, CDate(value).ToShortDateString(), Convert.ToString(value))
        End Function
    End Class

    Public Class ExcelReportConfig
        Public ReadOnly Property TemplatePath As String
        ''' <summary>The workbook to write: the report's name and a timestamp, in the user's documents.</summary>
        Public ReadOnly Property OutPutPath As String

        Public Sub New(name As String, templatePath As String)
            Me.TemplatePath = templatePath
            OutPutPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), name & "_" & Now.ToString("yyyyMMddHHmmss") & ".xlsx")
        End Sub
    End Class

    Public Class Excel
        ''' <summary>Writes each table to the sheet of its name in a copy of the template, adding the
        ''' sheet where it is missing; with captions, the column captions form the first row.</summary>
        Public Shared Sub WriteExcel(dataSource As TORTERIODataSource, dataSet As DataSet, configuration As ExcelReportConfig, captions As Boolean)
            IO.File.Copy(configuration.TemplatePath, configuration.OutPutPath, True)
            Using document = SpreadsheetDocument.Open(configuration.OutPutPath, True)
                Dim workbook = document.WorkbookPart
                Dim sheets = workbook.Workbook.GetFirstChild(Of Sheets)()
                For Each table As DataTable In dataSet.Tables
                    Dim sheet = sheets.Elements(Of Sheet)().FirstOrDefault(Function(s) s.Name.Value = table.TableName)
                    If sheet Is Nothing Then
                        Dim newPart = workbook.AddNewPart(Of WorksheetPart)()
                        newPart.Worksheet = New Worksheet(New SheetData())
                        sheet = New Sheet With {.Id = workbook.GetIdOfPart(newPart), .Name = table.TableName,
                            .SheetId = sheets.Elements(Of Sheet)().Select(Function(s) s.SheetId.Value).DefaultIfEmpty(0UI).Max() + 1UI}
                        sheets.Append(sheet)
                    End If
                    Dim data = CType(workbook.GetPartById(sheet.Id), WorksheetPart).Worksheet.GetFirstChild(Of SheetData)()
                    If captions Then data.Append(NewRow(table.Columns.Cast(Of DataColumn)().Select(Function(c) CObj(c.Caption))))
                    For Each row As DataRow In table.Rows
                        data.Append(NewRow(row.ItemArray))
                    Next
                Next
            End Using
        End Sub

        Private Shared Function NewRow(values As IEnumerable(Of Object)) As Row
            Return New Row(values.Select(Function(value) If(TypeOf value Is Decimal OrElse TypeOf value Is Integer,
                New Cell With {.DataType = CellValues.Number, .CellValue = New CellValue(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))},
                New Cell With {.DataType = CellValues.InlineString, .InlineString = New InlineString(New Text(Word.Format(value)))})))
        End Function
    End Class
End Namespace
