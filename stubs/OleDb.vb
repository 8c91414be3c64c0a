' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), a Windows component that can't be
' had here: the few System.Data.OleDb members that the forms call, reading an .xls sheet with NPOI.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Public Property ConnectionString As String
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        ' Reads the sheet that "Select * From[name$]" names in the workbook that "Data Source=" names
        ' into a new table: the first row gives the column names (an empty or repeated one becomes F
        ' and its column number), each following row a DataRow of Double, String or DBNull.
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim source As String = System.Text.RegularExpressions.Regex.Match(SelectCommand.Connection.ConnectionString, "Data Source=([^;]*)").Groups(1).Value
            Dim sheetName As String = System.Text.RegularExpressions.Regex.Match(SelectCommand.CommandText, "\[(.*)\$\]").Groups(1).Value
            Dim sheet As NPOI.SS.UserModel.ISheet
            Using stream As New System.IO.FileStream(source, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(stream).GetSheet(sheetName)
            End Using
            If sheet Is Nothing Then Throw New System.ArgumentException("'" & sheetName & "' is not a valid name.")
            Dim width As Integer = 0
            For r As Integer = 0 To sheet.LastRowNum
                If sheet.GetRow(r) IsNot Nothing Then width = Math.Max(width, sheet.GetRow(r).LastCellNum)
            Next
            Dim table As New DataTable(srcTable)
            For j As Integer = 0 To width - 1
                Dim name As Object = CellValue(sheet.GetRow(0), j)
                If IsDBNull(name) OrElse table.Columns.Contains(name.ToString) Then name = "F" & (j + 1).ToString
                table.Columns.Add(name.ToString, GetType(Object))
            Next
            For r As Integer = 1 To sheet.LastRowNum
                Dim row As DataRow = table.NewRow
                For j As Integer = 0 To width - 1
                    row(j) = CellValue(sheet.GetRow(r), j)
                Next
                table.Rows.Add(row)
            Next
            dataSet.Tables.Add(table)
            Return table.Rows.Count
        End Function

        Private Shared Function CellValue(ByVal row As NPOI.SS.UserModel.IRow, ByVal column As Integer) As Object
            Dim cell As NPOI.SS.UserModel.ICell = If(row Is Nothing, Nothing, row.GetCell(column))
            If cell Is Nothing Then Return DBNull.Value
            Dim type As NPOI.SS.UserModel.CellType = If(cell.CellType = NPOI.SS.UserModel.CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            If type = NPOI.SS.UserModel.CellType.Numeric Then Return cell.NumericCellValue
            If type = NPOI.SS.UserModel.CellType.String AndAlso cell.StringCellValue <> "" Then Return cell.StringCellValue
            Return DBNull.Value
        End Function
    End Class
End Namespace
