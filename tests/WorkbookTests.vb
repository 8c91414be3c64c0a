''' <summary>
''' Steps 1–2 read Sheet1 through the OleDb stand-in as btP読込 / btR読込 do; step 5 writes the
''' results workbook.
''' </summary>
Public Class WorkbookTests
    ' Writes the rows to Sheet1 of a new .xls in the temp folder; Nothing leaves a cell empty.
    Friend Shared Function Book(ByVal ParamArray rows() As Array) As String
        ' Each argument is one row starting at column 0; shorter rows just end, and numbers of any
        ' type go through CDbl.
        Dim workbook As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sheet As NPOI.SS.UserModel.ISheet = workbook.CreateSheet("Sheet1")
        For r As Integer = 0 To rows.Length - 1
            Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(r)
            For c As Integer = 0 To rows(r).Length - 1
                Dim value As Object = rows(r).GetValue(c)
                If TypeOf value Is String Then
                    row.CreateCell(c).SetCellValue(CStr(value))
                ElseIf value IsNot Nothing Then
                    row.CreateCell(c).SetCellValue(CDbl(value))
                End If
            Next
        Next
        Dim FN As String = IO.Path.GetTempFileName
        Using stream As New IO.FileStream(FN, IO.FileMode.Create)
            workbook.Write(stream)
        End Using
        ' The caller deletes the returned temp file.
        Return FN
    End Function

    <Fact>
    Public Sub Read_SheetAsTheFormsDo()
        ' The third header is empty and the fourth repeats the second, so reading names them F3
        ' and F4; the first data row has two cells only.
        Dim FN As String = Book({"状態", "戦略名1", Nothing, "戦略名1"}, {1, "放置"}, {2, "補修A", 20, 1})

        ' The stand-in's types share their names with System.Data's, so they are taken from the program.
        Dim program As Reflection.Assembly = GetType(補修戦略).Assembly
        Dim ds As New DataSet
        ' Late binding on Object sets the properties by name, as the forms set them.
        Dim cnc As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbConnection"))
        Dim cmd As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbCommand"))
        Dim daapt As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbDataAdapter"))
        ' Only the Data Source value and the sheet name in brackets are used when reading.
        cnc.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FN + ";Extended Properties=" & Chr(34) & "Excel 8.0; HDR=Yes:imex=1" & Chr(34)
        cmd.CommandText = "Select * From[Sheet1$]"
        cmd.Connection = cnc
        daapt.SelectCommand = cmd
        daapt.Fill(ds, "strate")

        Dim dv As New DataView(ds.Tables("strate"))
        Assert.Equal({"状態", "戦略名1", "F3", "F4"}, dv.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(2, dv.Table.Rows.Count)
        ' Numbers come back as Double, so the written 1 reads as 1.0.
        Assert.Equal(1.0, dv(0)(0))
        Assert.Equal("放置", dv(0)(1))
        ' Missing cells read as DBNull, checked by type name.
        Assert.Equal("System.DBNull", dv(0)(2).GetType().ToString())
        Assert.Equal(20.0, dv(1)(2))
        IO.File.Delete(FN)
        ' With the file gone, opening it fails before any sheet lookup, so the error is
        ' FileNotFoundException.
        Assert.Throws(Of IO.FileNotFoundException)(Function() daapt.Fill(New DataSet, "strate"))
    End Sub

    <Fact>
    Public Sub Save_WritesOneSheetPerTable()
        Dim tables(2) As DataTable
        For t As Integer = 0 To 2
            tables(t) = New DataTable
            tables(t).Columns.Add("健全度", GetType(Object))
            tables(t).Columns.Add("値", GetType(Object))
            tables(t).Rows.Add("1", 121.5)
            ' This row sets only the first column, leaving DBNull under 値.
            tables(t).Rows.Add("2")
        Next
        Dim FN As String = IO.Path.GetTempFileName
        ' count = 3 writes every table, in the order of names.
        OptimizationState.xls_from_table_adding_sheet(FN, tables, {"結果", "劣化推移確率行列", "補修戦略選択肢"}, 3)

        Using stream As New IO.FileStream(FN, IO.FileMode.Open)
            Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook(stream)
            Assert.Equal(3, book.NumberOfSheets)
            Assert.Equal("劣化推移確率行列", book.GetSheetAt(1).SheetName)
            Dim sheet As NPOI.SS.UserModel.ISheet = book.GetSheet("結果")
            Assert.Equal("値", sheet.GetRow(0).GetCell(1).StringCellValue)
            ' A numeric-looking string stays a text cell.
            Assert.Equal("1", sheet.GetRow(1).GetCell(0).StringCellValue)
            Assert.Equal(121.5, sheet.GetRow(1).GetCell(1).NumericCellValue)
            ' No cell exists where the table held DBNull.
            Assert.Null(sheet.GetRow(2).GetCell(1))
        End Using
        IO.File.Delete(FN)
    End Sub
End Class
