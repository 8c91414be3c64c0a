''' <summary>
''' Steps 1–2 read Sheet1 through the OleDb stand-in as btP読込 / btR読込 do (jobs 2–3); step 5
''' writes the results workbook (job 10).
''' </summary>
Public Class WorkbookTests
    <Fact>
    Public Sub Read_SheetAsTheFormsDo()
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("Sheet1")
        sheet.CreateRow(0).CreateCell(0).SetCellValue("状態")
        sheet.GetRow(0).CreateCell(1).SetCellValue("戦略名1")
        sheet.GetRow(0).CreateCell(3).SetCellValue("戦略名1")
        sheet.CreateRow(1).CreateCell(0).SetCellValue(1)
        sheet.GetRow(1).CreateCell(1).SetCellValue("放置")
        sheet.CreateRow(2).CreateCell(0).SetCellValue(2)
        sheet.GetRow(2).CreateCell(1).SetCellValue("補修A")
        sheet.GetRow(2).CreateCell(2).SetCellValue(20)
        sheet.GetRow(2).CreateCell(3).SetCellValue(1)
        Dim FN As String = IO.Path.GetTempFileName
        Using stream As New IO.FileStream(FN, IO.FileMode.Create)
            book.Write(stream)
        End Using

        ' The stand-in's types share their names with System.Data's, so they are taken from the program.
        Dim program As Reflection.Assembly = GetType(補修戦略).Assembly
        Dim ds As New DataSet
        Dim cnc As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbConnection"))
        Dim cmd As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbCommand"))
        Dim daapt As Object = Activator.CreateInstance(program.GetType("System.Data.OleDb.OleDbDataAdapter"))
        cnc.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FN + ";Extended Properties=" & Chr(34) & "Excel 8.0; HDR=Yes:imex=1" & Chr(34)
        cmd.CommandText = "Select * From[Sheet1$]"
        cmd.Connection = cnc
        daapt.SelectCommand = cmd
        daapt.Fill(ds, "strate")

        Dim dv As New DataView(ds.Tables("strate"))
        Assert.Equal({"状態", "戦略名1", "F3", "F4"}, dv.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(2, dv.Table.Rows.Count)
        Assert.Equal(1.0, dv(0)(0))
        Assert.Equal("放置", dv(0)(1))
        Assert.Equal("System.DBNull", dv(0)(2).GetType().ToString())
        Assert.Equal(20.0, dv(1)(2))
        IO.File.Delete(FN)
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
            tables(t).Rows.Add("2")
        Next
        Dim FN As String = IO.Path.GetTempFileName
        OptimizationState.xls_from_table_adding_sheet(FN, tables, {"結果", "劣化推移確率行列", "補修戦略選択肢"}, 3)

        Using stream As New IO.FileStream(FN, IO.FileMode.Open)
            Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook(stream)
            Assert.Equal(3, book.NumberOfSheets)
            Assert.Equal("劣化推移確率行列", book.GetSheetAt(1).SheetName)
            Dim sheet As NPOI.SS.UserModel.ISheet = book.GetSheet("結果")
            Assert.Equal("値", sheet.GetRow(0).GetCell(1).StringCellValue)
            Assert.Equal("1", sheet.GetRow(1).GetCell(0).StringCellValue)
            Assert.Equal(121.5, sheet.GetRow(1).GetCell(1).NumericCellValue)
            Assert.Null(sheet.GetRow(2).GetCell(1))
        End Using
        IO.File.Delete(FN)
    End Sub
End Class
