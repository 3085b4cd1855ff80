Imports System.IO
Imports ExcelDataReader

''' <summary>
''' Reads an .xls or .xlsx workbook into a DataSet: one DataTable a sheet, named after the sheet,
''' with a column for each field and a row for each row of the sheet.
''' </summary>
Public Class ExcelHandler

    Public Function GetDataFromExcel(ByVal path As String) As DataSet
        Dim dataSet As New DataSet()
        Using stream As FileStream = File.Open(path, FileMode.Open, FileAccess.Read)
            Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                Do
                    Dim table As New DataTable(reader.Name)
                    For column As Integer = 0 To reader.FieldCount - 1
                        table.Columns.Add("Column" & column, GetType(Object))
                    Next
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        table.Rows.Add(values)
                    End While
                    dataSet.Tables.Add(table)
                Loop While reader.NextResult()
            End Using
        End Using
        Return dataSet
    End Function
End Class
