''' <summary>
''' A three-step Windows Forms wizard: it loads a deterioration transition matrix and a table of
''' repair strategies from Excel sheets, runs an optimization or scenario calculation through
''' OptimizationState, and shows and saves the results. Data from the first sheet goes into
''' OptimizationState.opt and nc. The second sheet fills opt's strategy arrays and strn. bt計算 packs
''' both into p and writes the results back onto opt, where bt結果 and bt保存 read them. The steps must
''' run in order (btP読込, btR読込, bt計算, then bt結果 or bt保存); group boxes gp1 to gp5 are enabled and
''' greyed to enforce this, and bt_ret returns to the first step.
''' </summary>
Public Class 補修戦略

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Entry point that runs a new instance of this form as the application's main window.
    ''' </summary>
    Overloads Shared Sub Main()
        Application.Run(New 補修戦略)
    End Sub
    ''' <summary>
    ''' Set to False after each calculation and to True after a successful save; bt_ret_Click asks
    ''' for confirmation while it is False.
    ''' </summary>
    Private 保存判定 As Boolean
    ''' <summary>
    ''' Caps how many three-column strategy blocks btR読込_Click reads, and sizes 判定.
    ''' </summary>
    Dim strnmax As Integer = 4 '補修戦略の候補の最大数　4つ以上の場合はこの変数を修正
    ''' <summary>
    ''' Row i holds state i's transition row in columns 0 to nc, then one cost column and one
    ''' zero-based recovery level column per strategy; built in bt計算_Click.
    ''' </summary>
    Dim p(,) As Double  '推移確率行列
    ''' <summary>
    ''' Overwritten in bt計算_Click from the rate typed in tx割引率 before any calculation uses it.
    ''' </summary>
    Dim dr As Double = 0.9615384615384615
    Dim 入力条件_nc As String
    Dim 入力条件_strn As String
    ''' <summary>
    ''' d_ave and d_dis are read back as a one-based strategy number per state, where 0 maps to an
    ''' empty strategy name.
    ''' </summary>
    Dim d_ave() As Integer
    Dim d_dis() As Integer
    Dim v As Double
    Dim uu() As Double
    Dim lcc() As Double
    Dim b_ave() As Double
    Dim b_dis() As Double
    Dim c_ave() As Double
    Dim c_dis() As Double
    Dim LCCA() As Double
    Dim uua() As Double
    Dim ek_dis() As Object
    Dim ek_ave() As Object

    Dim tx(,) As TextBox
    Dim lb_c() As Label
    Dim lb_r() As Label
    Dim tx_r(,), tx_r2(,), tx_r3(,) As TextBox
    Dim lb_c_r() As Label
    Dim lb_r_r(), lb_r_r2(), lb_r_r3() As Label
    Dim tx_a(,), tx_a2(,) As TextBox
    Dim lb_c_a(), lb_r_a(), lb_r_a2() As Label
    Dim tx_h() As TextBox = New TextBox(0) {}
    Dim lb_h() As Label = New Label(0) {}
    Dim ds As DataSet
    Dim dv As DataView
    ''' <summary>
    ''' One flag per strategy slot, True when that slot's name column has at least one real entry.
    ''' </summary>
    Dim 判定() As Boolean
    Dim tb保存 As DataTable
    Dim tb行列 As DataTable
    Dim tb戦略 As DataTable
    Private clo As Color
    ''' <summary>
    ''' Scenario input window opened by rb_sinario_Click.
    ''' </summary>
    Public form2 As sinario

    ''' <summary>
    ''' Sets the default radio choices and makes only the first step active; saving stays off until
    ''' a calculation finishes.
    ''' </summary>
    Private Sub 補修戦略_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bt保存.Enabled = False
        rb最適.Checked = True
        rb平均.Checked = True
        rb最適化.Checked = True

        step1有効(True)
        gp1.BackColor = Color.WhiteSmoke

    End Sub

    ''' <summary>
    ''' Step one: reads the transition matrix from Sheet1 of a chosen workbook into a new
    ''' OptimizationState.opt, sets OptimizationState.nc to the last state index, draws the matrix
    ''' as a grid on tab推移 and opens step two.
    ''' </summary>
    Private Sub btP読込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btP読込.Click

        ' A new model is created on every load, so strategies and results from an earlier pass are
        ' discarded even if the dialog is then cancelled.
        OptimizationState.opt = New MaintenanceModel
        tab推移.Controls.Clear()

        Dim cnc As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
        Dim daapt As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand
        tab.SelectedIndex = 0
        tab補修工法.Controls.Clear()
        Dim path As String = System.IO.Directory.GetCurrentDirectory
        Dim i As Integer
        Dim cnt As Integer
        Dim cnt_c As Integer
        Dim all As Integer
        Dim FN As String = Nothing

        With OpenFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = path

            ' ファイル名の取得 
            If .ShowDialog() = DialogResult.Cancel Then
                ' キャンセルされた 
                Exit Sub
            Else
                FN = System.IO.Path.GetFullPath(.FileName)

            End If
        End With
        Try

            ds = New DataSet
            ' With HDR=Yes the first sheet row is taken as column headers, so dv row 0 is the
            ' first data row.
            cnc.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FN + ";Extended Properties=" & Chr(34) & "Excel 8.0; HDR=Yes:imex=1" & Chr(34)
            With cmd
                .CommandText = "Select * From[Sheet1$]"
                .Connection = cnc
            End With
            daapt.SelectCommand = cmd
            ' A read failure shows the message and stops with nc unchanged.
            daapt.Fill(ds, "prob")

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        dv = New DataView
        dv.Table = ds.Tables("prob")

        ' all is the last column index; column 0 is never read, so matrix column c comes from
        ' sheet column c+1.
        all = dv.Table.Columns.Count - 1
        cnt = dv.Table.Rows.Count - 1
        ' Used when no blank row is found, so that every data row becomes a state.
        OptimizationState.nc = cnt

        For i = 0 To cnt
            ' The first row whose column 1 is empty ends the matrix; five filled rows followed by
            ' a blank one give nc = 4, i.e. states 0 to 4.
            If dv(i)(1).GetType().ToString() = "System.DBNull" Then
                OptimizationState.nc = i - 1
                Exit For
            End If
            For cnt_c = 0 To all - 1

                Dim temp As Object = dv(i)(cnt_c + 1)
                ' Empty cells are not written to opt.
                If temp.GetType().ToString <> "System.DBNull" Then
                    OptimizationState.opt(i, cnt_c) = temp

                End If

            Next
        Next

        ReDim tx(OptimizationState.nc, OptimizationState.nc)
        ReDim lb_c(OptimizationState.nc)
        ReDim lb_r(OptimizationState.nc)
        For cnt_c = 0 To OptimizationState.nc
            ' Row labels sit one column left of the grid: with nc = 4, l = 300 - 50*3 - 10 = 140.
            Dim l As Integer = CInt(300 - 50 * (1 + (OptimizationState.nc / 2)) - 10)
            ' Rows are 28 apart and centred on 180; with nc = 4 the tops run from 124 for state 0
            ' to 236 for state 4.
            Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - cnt_c)))

            Dim o As String = (cnt_c + 1).ToString
            OptimizationState.タブl(lb_c(cnt_c), Me.tab推移, 40, 23, l, t, o, 9)
        Next
        For cnt = 0 To OptimizationState.nc
            ' Column labels are 50 apart and centred on 300; with nc = 4, cnt = 0 gives 200 and
            ' cnt = 4 gives 400.
            Dim l As Integer = CInt(300 - 50 * ((OptimizationState.nc / 2) - cnt))
            ' Placed one row above the first grid row, raised a further 10.
            Dim t As Integer = CInt(180 - (28 * (1 + (OptimizationState.nc / 2))) - 10)
            Dim o As String = (cnt + 1).ToString
            OptimizationState.タブl(lb_r(cnt), Me.tab推移, 40, 23, l, t, o, 9)
        Next
        Dim d As Double
        For cnt = 0 To OptimizationState.nc
            For cnt_c = 0 To OptimizationState.nc
                Dim l As Integer = CInt(300 - 50 * ((OptimizationState.nc / 2) - cnt_c))
                Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - cnt)))
                ' Only the square nc+1 by nc+1 part is shown, to five decimal places.
                d = OptimizationState.opt(cnt, cnt_c)
                Dim o As String = d.ToString("F5")
                OptimizationState.タブt(tx(cnt, cnt_c), Me.tab推移, 40, 20, l, t, o, 8.25)
            Next
        Next

        ' Locks step one and opens step two; the analysis-type radios stay off until strategies
        ' are loaded.
        gp1.Enabled = False
        gp1.BackColor = Color.Gray

        gp2.Enabled = True
        gp2.BackColor = Color.WhiteSmoke

        btR読込.Enabled = True
        rb最適化.Enabled = False
        rb_sinario.Enabled = False
    End Sub

    ''' <summary>
    ''' Step two: reads the repair strategy table from Sheet1 of a second workbook into opt.b戦略名,
    ''' b補修費 and b回復水準. It checks the row count against nc, sets OptimizationState.strn and draws
    ''' names, costs and recovery levels on tab補修工法.
    ''' </summary>
    Private Sub btR読込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btR読込.Click
        tab.SelectedIndex = 1
        tab補修工法.Controls.Clear()
        Dim cnc As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
        Dim daapt As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand
        ' One entry per state; in scenario mode bt計算_Click copies it into d_ave and d_dis.
        ReDim OptimizationState.d_sin(OptimizationState.nc)
        Dim path As String = System.IO.Directory.GetCurrentDirectory
        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer
        Dim FN As String = Nothing

        With OpenFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = path

            ' ファイル名の取得 
            If .ShowDialog() = DialogResult.Cancel Then
                ' キャンセルされた 
                Exit Sub
            Else
                FN = System.IO.Path.GetFullPath(.FileName)

            End If
        End With
        Try

            ds = New DataSet
            cnc.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FN + ";Extended Properties=" & Chr(34) & "Excel 8.0; HDR=Yes:imex=1" & Chr(34)
            With cmd
                .CommandText = "Select * From[Sheet1$]"
                .Connection = cnc
            End With
            daapt.SelectCommand = cmd
            daapt.Fill(ds, "strate")

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        dv = New DataView
        dv.Table = ds.Tables("strate")

        ' Same blank-row rule as the matrix: cnt ends as the index of the last row with a value in
        ' column 1.
        cnt = dv.Table.Rows.Count - 1
        For i = 0 To cnt
            If dv(i)(1).GetType().ToString = "System.DBNull" Then
                cnt = i - 1
                Exit For
            End If
        Next
        ' Having more strategy rows than states can be accepted, and rows past nc are then
        ' ignored; having fewer rows always aborts.
        If cnt > OptimizationState.nc Then
            Dim r As DialogResult = MessageBox.Show("状態数が一致していません。続けてよろしいですか？", "確認", _
           MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            If r = DialogResult.No Then
                MessageBox.Show("補修戦略のExcelシートを入力しなおしてください。", "やり直し", MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
                Exit Sub
            End If
        ElseIf cnt < OptimizationState.nc Then
            MessageBox.Show("状態数が一致していません。Excelシートを入力し直して下さい。", "エラー", MessageBoxButtons.OK, _
                           MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' 判定 always has strnmax slots, even when the sheet has fewer strategy columns.
        ReDim 判定(strnmax - 1)
        Dim item As Integer = 0
        ' Each strategy slot takes three sheet columns after column 0: name at 3j+1, cost at 3j+2,
        ' level at 3j+3. The slot count is capped by strnmax, so 10 columns give (10-1)\3 = 3
        ' slots.
        For j = 0 To Math.Min(strnmax, (dv.Table.Columns.Count - 1) \ 3) - 1
            判定(j) = False
            For i = 0 To OptimizationState.nc
                ' An empty name stores "" and 放置 stores only the name; in both cases no cost or
                ' level is read and the slot is not marked as used.
                If dv(i)(3 * j + 1).GetType.ToString = "System.DBNull" Then
                    OptimizationState.opt.b戦略名(i, j) = ""
                ElseIf dv(i)(3 * j + 1) = "放置" Then
                    OptimizationState.opt.b戦略名(i, j) = "放置"
                Else
                    OptimizationState.opt.b戦略名(i, j) = dv(i)(3 * j + 1)
                    OptimizationState.opt.b補修費(i, j) = dv(i)(3 * j + 2)
                    OptimizationState.opt.b回復水準(i, j) = dv(i)(3 * j + 3)
                    判定(j) = True
                End If
            Next
            If 判定(j) Then
                item += 1
            End If
        Next
        ' With no real strategy the step stops here, so the analysis radios and the calculation
        ' step stay disabled.
        If item = 0 Then
            MessageBox.Show("補修戦略が定義されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' strn counts the slots with at least one real strategy; it sizes every per-strategy array
        ' and the layout below.
        OptimizationState.strn = item
        rb最適化.Enabled = True
        rb_sinario.Enabled = True

        ' tx_r, tx_r2 and tx_r3 hold the name, cost and level boxes per state and slot.
        ReDim tx_r(OptimizationState.nc, OptimizationState.strn - 1)
        ReDim lb_c_r(OptimizationState.nc)
        ReDim lb_r_r(OptimizationState.strn - 1)
        ReDim tx_r2(OptimizationState.nc, OptimizationState.strn - 1)
        ReDim tx_r3(OptimizationState.nc, OptimizationState.strn - 1)
        ReDim lb_r_r2(OptimizationState.strn - 1)
        ReDim lb_r_r3(OptimizationState.strn - 1)


        ReDim tx(OptimizationState.nc, OptimizationState.nc)
        ReDim lb_c(OptimizationState.nc)
        ReDim lb_r(OptimizationState.nc)
        For cnt_c = 0 To OptimizationState.nc
            ' State labels go left of the first strategy block; with strn = 2, l = 250 - 116*1.5 +
            ' 55 = 131.
            Dim l As Integer = CInt(250 - (58 * 2 * (((OptimizationState.strn - 1) / 2) + 1)) + 55)
            Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - cnt_c)))
            Dim o As String = (cnt_c + 1).ToString
            OptimizationState.タブl(lb_c_r(cnt_c), Me.tab補修工法, 15, 23, l, t, o, 10)
        Next
        For cnt = 0 To OptimizationState.strn - 1
            ' Strategy blocks are 139 apart and centred on 250; with strn = 2 the name columns
            ' start at 170 and 310, because CInt rounds 170.5 and 309.5 to the even number.
            Dim l As Integer = CInt(250 - (139 * ((OptimizationState.strn - 1) / 2 - cnt)) - 10)
            Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) + 1)))
            Dim o As String = "戦略名" & (cnt + 1).ToString
            OptimizationState.タブl(lb_r_r(cnt), Me.tab補修工法, 60, 23, l, t, o, 10)
        Next
        For cnt = 0 To OptimizationState.strn - 1
            ' The cost column sits 68 to the right of its name column.
            Dim l As Integer = CInt(250 - (139 * ((OptimizationState.strn - 1) / 2 - cnt)) + 68 - 10)
            Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) + 1)))
            Dim o As String = "費用" & (cnt + 1).ToString
            OptimizationState.タブl(lb_r_r2(cnt), Me.tab補修工法, 40, 23, l, t, o, 10)
        Next
        For cnt = 0 To OptimizationState.strn - 1
            ' The level heading sits 116 right of the name column, 3 further left and 2 lower than
            ' its boxes.
            Dim l As Integer = CInt(250 - (139 * ((OptimizationState.strn - 1) / 2 - cnt)) + (58 * 2) - 10 - 3)
            Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) + 1)) + 2)

            Dim o As String = "R.L."
            OptimizationState.タブl(lb_r_r3(cnt), Me.tab補修工法, 23, 23, l, t, o, 8)
        Next
        For j = 0 To OptimizationState.nc
            For cnt = 0 To OptimizationState.strn - 1
                Dim l As Integer = CInt(250 - 139 * ((OptimizationState.strn - 1) / 2 - cnt) - 10)
                Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - j)))
                Dim o As String = OptimizationState.opt.b戦略名(j, cnt)
                OptimizationState.タブt(tx_r(j, cnt), Me.tab補修工法, 60, 20, l, t, o, 9)
            Next
        Next
        For j = 0 To OptimizationState.nc
            For cnt = 0 To OptimizationState.strn - 1
                Dim l As Integer = CInt(250 - (139 * ((OptimizationState.strn - 1) / 2 - cnt)) + 68 - 10)
                Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - j)))
                Dim d As Double = OptimizationState.opt.b補修費(j, cnt)
                ' Costs use the current culture's currency format; empty and 放置 entries show a
                ' blank box.
                Dim o As String = d.ToString("C")
                If OptimizationState.opt.b戦略名(j, cnt) = "" Then
                    o = ""
                ElseIf OptimizationState.opt.b戦略名(j, cnt) = "放置" Then
                    o = ""
                End If
                OptimizationState.タブt(tx_r2(j, cnt), Me.tab補修工法, 40, 20, l, t, o, 9)
            Next
        Next
        For j = 0 To OptimizationState.nc
            For cnt = 0 To OptimizationState.strn - 1
                Dim l As Integer = CInt(250 - (139 * ((OptimizationState.strn - 1) / 2 - cnt)) + (58 * 2) - 10)
                Dim t As Integer = CInt(180 - (28 * ((OptimizationState.nc / 2) - j)))
                ' The recovery level is shown as an Integer and is blanked in the same way as the
                ' costs.
                Dim ii As Integer = OptimizationState.opt.b回復水準(j, cnt)
                Dim o As String = ii.ToString
                If OptimizationState.opt.b戦略名(j, cnt) = "" Then
                    o = ""
                ElseIf OptimizationState.opt.b戦略名(j, cnt) = "放置" Then
                    o = ""
                End If
                OptimizationState.タブt(tx_r3(j, cnt), Me.tab補修工法, 15, 20, l, t, o, 9)
            Next
        Next

        ' Strategies load once per pass; bt_ret returns to step one to reload them.
        btR読込.Enabled = False
        gp3.Enabled = True
        gp3.BackColor = Color.WhiteSmoke
        bt計算.Enabled = True

    End Sub

    ''' <summary>
    ''' Step three: checks the discount rate and packs the matrix and strategies into p. It then
    ''' runs either the optimization pair chosen by rb最適, rb予防 or rb事後, or the scenario pair started
    ''' from d_sin, and writes the outcome onto OptimizationState.opt for display and saving.
    ''' </summary>
    Private Sub bt計算_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt計算.Click
        ' p has nc+1 rows and nc+1+2*strn columns; with nc = 4 and strn = 2 that is 5 by 9.
        ReDim p(OptimizationState.nc, OptimizationState.nc + (OptimizationState.strn * 2))

        ReDim d_ave(OptimizationState.nc)
        ReDim d_dis(OptimizationState.nc)
        ReDim uu(OptimizationState.nc)
        ReDim lcc(OptimizationState.nc)
        ReDim b_ave(OptimizationState.nc)
        ReDim b_dis(OptimizationState.nc)
        ReDim c_ave(OptimizationState.nc)
        ReDim c_dis(OptimizationState.nc)
        ReDim LCCA(OptimizationState.nc)
        ReDim uua(OptimizationState.nc)
        ReDim ek_dis(OptimizationState.nc)
        ReDim ek_ave(OptimizationState.nc)
        ' Rejects text that is not a number or a rate of 100 or more; the result arrays above have
        ' already been reset by then.
        If Not IsNumeric(Me.tx割引率.Text) OrElse CDbl(Me.tx割引率.Text) >= 100 Then
            MessageBox.Show("割引率が正しくありません。", "エラー", MessageBoxButtons.OK)
            Exit Sub
        End If
        gp2.Enabled = False
        gp2.BackColor = Color.Gray
        ' The rate is in percent: 5 gives 1/1.05, about 0.952.
        dr = (1 / (1 + (CDbl(Me.tx割引率.Text) * 0.01)))
        With OptimizationState.opt
            For i = 0 To OptimizationState.nc
                For j = 0 To OptimizationState.nc
                    p(i, j) = OptimizationState.opt(i, j)
                Next
            Next
            For i = 0 To OptimizationState.nc
                For j = 0 To (OptimizationState.strn - 1)
                    ' Strategy j's cost goes in column nc+2j+1; with nc = 4, strategy 0 uses
                    ' column 5 and strategy 1 column 7.
                    p(i, OptimizationState.nc + (2 * j) + 1) = OptimizationState.opt.b補修費(i, j)
                Next
            Next
            For i = 0 To OptimizationState.nc
                For j = 0 To (OptimizationState.strn - 1)
                    ' The sheet's one-based recovery level is stored zero-based in column nc+2j+2,
                    ' so level 1 becomes 0.
                    p(i, (OptimizationState.nc + 2 * j) + 2) = OptimizationState.opt.b回復水準(i, j) - 1
                Next
            Next
        End With
        ' Select Case True takes the first checked radio; every branch passes strn+1 as the
        ' strategy count, and results are then read from d_ave, d_dis, lcc, uu and v.
        Select Case True
            Case rb最適化.Checked
                Select Case True
                    Case rb最適.Checked
                        OptimizationState.opt.o補修シナリオ = rb最適.Text
                        OptimizationState.Opt_ave(p, OptimizationState.nc, OptimizationState.strn + 1, d_ave, v, uu, ek_ave)
                        OptimizationState.Opt_dis(p, OptimizationState.nc, OptimizationState.strn + 1, dr, d_dis, lcc, b_dis, c_dis)

                    Case rb予防.Checked
                        OptimizationState.opt.o補修シナリオ = rb予防.Text
                        OptimizationState.O_pre_ave(p, OptimizationState.nc, OptimizationState.strn + 1, d_ave, v, uu, ek_ave)
                        OptimizationState.O_pre_dis(p, OptimizationState.nc, OptimizationState.strn + 1, dr, d_dis, lcc, b_dis, c_dis)

                    Case rb事後.Checked
                        OptimizationState.opt.o補修シナリオ = rb事後.Text
                        OptimizationState.O_aft_ave(p, OptimizationState.nc, OptimizationState.strn + 1, d_ave, v, uu, ek_ave)
                        OptimizationState.O_aft_dis(p, OptimizationState.nc, OptimizationState.strn + 1, dr, d_dis, lcc, b_dis, c_dis)
                End Select
            Case rb_sinario.Checked
                ' Scenario mode fills both d_ave and d_dis from d_sin before the two calls.
                OptimizationState.d_sin.CopyTo(d_ave, 0)
                OptimizationState.d_sin.CopyTo(d_dis, 0)
                OptimizationState.ライフサイクル(p, OptimizationState.nc, OptimizationState.strn + 1, d_ave, dr, lcc, b_ave, c_ave)
                OptimizationState.平均費用Ｄ(p, OptimizationState.nc, OptimizationState.strn + 1, d_dis, v, uu, ek_ave)
        End Select

        With OptimizationState.opt
            .r平均費用 = v
            .o戦略数 = OptimizationState.strn + 1
            .o状態数 = OptimizationState.nc + 1
            For j = 0 To OptimizationState.nc
                .rLCC(j) = lcc(j)
                .r相対費用(j) = uu(j)

                ' A choice of k maps to strategy slot k-1; 0 gives an empty name.
                If d_ave(j) <> 0 Then
                    .r平均戦略名(j) = .b戦略名(j, (d_ave(j) - 1))
                Else
                    .r平均戦略名(j) = ""
                End If

                If d_dis(j) <> 0 Then
                    .r割引戦略名(j) = .b戦略名(j, (d_dis(j) - 1))
                Else
                    .r割引戦略名(j) = ""
                End If
            Next
        End With

        gp4.Enabled = True
        gp5.Enabled = True
        bt_ret.Enabled = True
        bt_ret.BackColor = Color.WhiteSmoke

        gp3.Enabled = False
        gp3.BackColor = Color.Gray
        gp4.BackColor = Color.WhiteSmoke
        gp5.BackColor = Color.WhiteSmoke
        ' Saving is allowed after each calculation and counts as pending until bt保存 succeeds.
        bt保存.Enabled = True
        保存判定 = False
        MessageBox.Show("計算が終了しました！！", "補修戦略", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub


    ''' <summary>
    ''' Draws the results on tab結果 in one of two views chosen by rb平均. The average view shows each
    ''' state's average-based strategy, its relative cost and the average cost; the other view shows
    ''' the discounted strategy and LCC.
    ''' </summary>
    Private Sub bt結果_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt結果.Click
        Dim l As Integer
        Dim t As Integer
        Dim d As Double
        Dim o As String = Nothing

        tab.SelectedIndex = 2
        tab結果.Controls.Clear()
        ReDim tx_a(OptimizationState.nc, OptimizationState.nc)
        ReDim lb_c_a(OptimizationState.nc)
        ReDim lb_r_a(OptimizationState.nc)
        ReDim tx_a2(OptimizationState.nc, OptimizationState.nc)
        ReDim lb_r_a2(OptimizationState.nc)

        For i = 0 To OptimizationState.nc
            l = CInt(300 - (58 * 2 * ((OptimizationState.strn / 2) + 1)) + 40 - 30)
            t = CInt(180 - (28 * ((OptimizationState.nc / 2) - i)))
            o = (i + 1).ToString
            OptimizationState.タブl(lb_c_a(i), Me.tab結果, 40, 23, l, t, o, 10)
        Next
        For i = 0 To 1
            ' Two headings 120 apart: i = 0 at 300 - 60 - 40 = 200 and i = 1 at 320.
            l = CInt(300 - (120 * (0.5 - i)) - 10 - 30)
            t = CInt(180 - (28 * ((OptimizationState.nc / 2) + 1)))
            Select Case i
                Case 0
                    o = "最適工法"

                Case 1
                    Select Case rb平均.Checked
                        Case True
                            o = "相対費用"
                        Case False
                            o = "LCC"
                    End Select
            End Select
            OptimizationState.タブl(lb_r_a(i), Me.tab結果, 60, 23, l, t, o, 10)

        Next

        Select Case rb平均.Checked
            Case True
                l = 200
                ' Placed one row below the last state row, plus 5.
                t = CInt(180 + (28 * ((OptimizationState.nc / 2) + 1)) + 5)
                o = "平均費用"
                OptimizationState.タブl(lb_h(0), Me.tab結果, 70, 23, l, t, o, 10)

                l = 200 + 110
                t = CInt(180 + (28 * ((OptimizationState.nc / 2) + 1)) + 5)
                d = OptimizationState.opt.r平均費用
                Dim oo As String = d.ToString("C")
                OptimizationState.タブt(tx_h(0), Me.tab結果, 80, 20, l, t, oo, 9)

            Case False
        End Select
        For i = 0 To OptimizationState.nc
            l = 180
            t = CInt(180 - (28 * ((OptimizationState.nc / 2) - i)))
            Select Case rb平均.Checked
                Case True
                    o = OptimizationState.opt.r平均戦略名(i).ToString
                    OptimizationState.タブt(tx_a(0, i), Me.tab結果, 95, 20, l, t, o, 9)
                Case False
                    o = OptimizationState.opt.r割引戦略名(i).ToString
                    OptimizationState.タブt(tx_a(0, i), Me.tab結果, 95, 20, l, t, o, 9)
            End Select


        Next
        ' The cost column stops at nc-1, so the last state has no cost box; the save step leaves
        ' out the same value.
        For i = 0 To OptimizationState.nc - 1
            l = 180 + 130
            t = CInt(180 - (28 * ((OptimizationState.nc / 2) - i)))
            Select Case rb平均.Checked
                Case True
                    d = OptimizationState.opt.r相対費用(i)
                    Dim ii As String = d.ToString("C")
                    OptimizationState.タブt(tx_a2(0, i), Me.tab結果, 95, 20, l, t, ii, 9)
                Case False
                    d = OptimizationState.opt.rLCC(i)
                    Dim ii As String = d.ToString("C")
                    OptimizationState.タブt(tx_a2(0, i), Me.tab結果, 95, 20, l, t, ii, 9)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Writes three tables to a chosen workbook as sheets 結果, 劣化推移確率行列 and 補修戦略選択肢: per-state
    ''' results followed by the run settings, the square transition matrix, and the strategy
    ''' options.
    ''' </summary>
    Private Sub bt保存_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt保存.Click
        Dim path As String
        Dim row As DataRow
        tb保存 = New DataTable
        tb行列 = New DataTable
        tb戦略 = New DataTable

        With tb保存.Columns
            .Add("健全度", GetType(System.Object))
            .Add("割引補修戦略", GetType(System.Object))
            .Add("ライフサイクルコスト", GetType(System.Object))
            .Add("平均補修戦略", GetType(System.Object))
            .Add("相対費用", GetType(System.Object))
            .Add("平均費用", GetType(System.Object))
        End With
        For j = 0 To OptimizationState.nc
            With OptimizationState.opt
                row = tb保存.NewRow
                row("健全度") = (j + 1).ToString
                row("割引補修戦略") = .r割引戦略名(j)
                ' LCC and relative cost stay empty for the last state, and the average cost
                ' appears only in the first row.
                If j <> OptimizationState.nc Then
                    row("ライフサイクルコスト") = .rLCC(j)
                End If
                row("平均補修戦略") = .r平均戦略名(j)
                If j <> OptimizationState.nc Then
                    row("相対費用") = .r相対費用(j)
                End If
                If j = 0 Then
                    row("平均費用") = .r平均費用
                End If
                tb保存.Rows.Add(row)
            End With
        Next
        ' Setting rows fill only the first two columns, as label and value, below the per-state
        ' rows.
        With tb保存.Rows
            .Add(New Object() {"状態数", (OptimizationState.nc + 1).ToString})
            .Add(New Object() {"最大戦略数", OptimizationState.strn.ToString})
            Select Case True
                Case rb最適化.Checked
                    .Add(New Object() {"最適化分析？orシナリオ分析？", "最適化分析"})
                Case rb_sinario.Checked
                    .Add(New Object() {"最適化分析？orシナリオ分析？", "シナリオ分析"})
            End Select
            .Add(New Object() {"計算条件", OptimizationState.opt.o補修シナリオ})
            .Add(New Object() {"割引率", tx割引率.Text})
        End With
        With tb行列.Columns
            .Add("健全度", GetType(System.Object))
            For j = 0 To OptimizationState.nc
                .Add((j + 1).ToString, GetType(System.Object))
            Next
        End With
        For j = 0 To OptimizationState.nc
            row = tb行列.NewRow
            row("健全度") = (j + 1).ToString
            For i = 0 To OptimizationState.nc
                row((i + 1).ToString) = OptimizationState.opt(j, i)
            Next
            tb行列.Rows.Add(row)
        Next

        With tb戦略.Columns
            .Add("健全度", GetType(System.Object))
            For j = 0 To OptimizationState.strn - 1
                .Add("戦略名" & (j + 1).ToString, GetType(System.Object))
                .Add("費用" & (j + 1).ToString, GetType(System.Object))
                .Add("回復水準" & (j + 1).ToString, GetType(System.Object))
            Next
        End With

        For j = 0 To OptimizationState.nc
            row = tb戦略.NewRow
            row("健全度") = (j + 1).ToString
            For i = 0 To OptimizationState.strn - 1
                row("戦略名" & (i + 1).ToString) = OptimizationState.opt.b戦略名(j, i)
                ' Cost and level are written only for real strategies; empty and 放置 cells keep the
                ' name alone.
                If OptimizationState.opt.b戦略名(j, i) <> "" AndAlso OptimizationState.opt.b戦略名(j, i) <> "放置" Then
                    row("費用" & (i + 1).ToString) = OptimizationState.opt.b補修費(j, i)
                    row("回復水準" & (i + 1).ToString) = OptimizationState.opt.b回復水準(j, i)
                End If
            Next
            tb戦略.Rows.Add(row)
        Next

        Dim mdt(2) As DataTable
        Dim name(2) As String

        name(0) = "結果"
        name(1) = "劣化推移確率行列"
        name(2) = "補修戦略選択肢"

        path = System.IO.Directory.GetCurrentDirectory

        With SaveFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = path
            If .ShowDialog() = DialogResult.Cancel Then
                ' キャンセルされた 
                Exit Sub
            End If

        End With
        Try
            mdt(0) = tb保存
            mdt(1) = tb行列
            mdt(2) = tb戦略
            ' Runs only after the dialog is confirmed; a failure shows the full exception and
            ' leaves the save pending.
            OptimizationState.xls_from_table_adding_sheet(SaveFileDialog1.FileName, mdt, name, 3)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Exit Sub
        End Try

        MessageBox.Show("保存しました")
        保存判定 = True
        gp5.BackColor = Color.Gray
        gp5.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns to step one, first asking for confirmation when the last result has not been saved;
    ''' the model stays in OptimizationState until the next matrix load replaces it.
    ''' </summary>
    Private Sub bt_ret_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ret.Click
        If 保存判定 = False Then
            Dim result As DialogResult = MessageBox.Show("結果が保存されていませんがよろしいですか？", "確認", _
                           MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            If result = DialogResult.Cancel Then
                Return
            End If
        End If
        tab補修工法.Controls.Clear()
        tab推移.Controls.Clear()
        tab結果.Controls.Clear()
        gp1.BackColor = Color.WhiteSmoke
        gp2.BackColor = Color.Gray
        gp3.BackColor = Color.Gray
        gp4.BackColor = Color.Gray
        gp5.BackColor = Color.Gray
        bt_ret.BackColor = Color.Gray
        step1有効(True)

    End Sub

    ''' <summary>
    ''' Turns the first step's controls on or off, and the later groups and the return button the
    ''' opposite way.
    ''' </summary>
    Public Sub step1有効(ByVal 有効 As Boolean)
        btP読込.Enabled = 有効
        gp1.Enabled = 有効
        gp2.Enabled = Not (有効)
        gp3.Enabled = Not (有効)
        gp4.Enabled = Not (有効)
        gp5.Enabled = Not (有効)
        bt_ret.Enabled = Not (有効)
    End Sub

    ''' <summary>
    ''' Each click opens a new sinario window and disables the three optimization-type choices;
    ''' rb最適化_CheckedChanged turns them back on.
    ''' </summary>
    Private Sub rb_sinario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_sinario.Click
        form2 = New sinario
        form2.Show()
        rb最適.Enabled = False
        rb事後.Enabled = False
        rb予防.Enabled = False
    End Sub

    ''' <summary>
    ''' Acts only on becoming checked; rb_sinario_Click does the disabling.
    ''' </summary>
    Private Sub rb最適化_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb最適化.CheckedChanged
        If rb最適化.Checked Then
            rb最適.Enabled = True
            rb事後.Enabled = True
            rb予防.Enabled = True
        End If
    End Sub

End Class
