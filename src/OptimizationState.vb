''' <summary>
''' State shared by the two forms, the helpers that draw the tabs, the strategy calculations of
''' step 3 and the results workbook of step 5.
''' </summary>
Public Module OptimizationState
    ''' <summary>
    ''' The routines below take an nc parameter that shadows this field, so they use the caller's
    ''' value, not this one.
    ''' </summary>
    Public nc As Integer '最大の状態番号（0始まり）
    Public strn As Integer '使用中の補修戦略数
    Public opt As MaintenanceModel
    ''' <summary>
    ''' Uses the same numbering as the actions below, so it can be passed as d to ライフサイクル and 平均費用Ｄ.
    ''' </summary>
    Public d_sin() As Integer 'シナリオの選択：0 = 放置、k = 戦略 k-1

    Private Const 最適 As Integer = 0
    Private Const 予防 As Integer = 1
    Private Const 事後 As Integer = 2

    ''' <summary>
    ''' ByRef so the caller's variable ends up holding the new label; a repeat call adds another
    ''' label and leaves the old one on the page.
    ''' </summary>
    Public Sub タブl(ByRef lb As Label, ByVal page As TabPage, ByVal width As Integer, ByVal height As Integer, ByVal left As Integer, ByVal top As Integer, ByVal text As String, ByVal fontSize As Single)
        lb = New Label
        配置(lb, page, width, height, left, top, text, fontSize)
    End Sub

    Public Sub タブt(ByRef tx As TextBox, ByVal page As TabPage, ByVal width As Integer, ByVal height As Integer, ByVal left As Integer, ByVal top As Integer, ByVal text As String, ByVal fontSize As Single)
        tx = New TextBox
        配置(tx, page, width, height, left, top, text, fontSize)
    End Sub

    Private Sub 配置(ByVal c As Control, ByVal page As TabPage, ByVal width As Integer, ByVal height As Integer, ByVal left As Integer, ByVal top As Integer, ByVal text As String, ByVal fontSize As Single)
        With c
            .Font = New Font("MS UI Gothic", fontSize, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
            .Size = New Size(width, height)
            .Location = New Point(left, top)
            .Text = text
        End With
        page.Controls.Add(c)
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' p(i, 0..nc) は推移確率行列、戦略 k（0始まり）は p(i, nc+2k+1) が費用（未定義は -1）、
    ' p(i, nc+2k+2) が回復水準（0始まり）。行動 0 は放置、行動 k+1 は戦略 k。
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub Opt_ave(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByRef v As Double, ByVal uu() As Double, ByVal ek() As Object)
        平均費用(p, nc, ns, d, v, uu, ek, 最適, True)
    End Sub

    ''' <summary>
    ''' The public entry points differ only in mode and the 最適化 flag; the optimizing ones overwrite
    ''' d with the chosen actions, while ライフサイクル and 平均費用Ｄ read d as given.
    ''' </summary>
    Public Sub Opt_dis(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal dr As Double, ByVal d() As Integer, ByVal lcc() As Double, ByVal b() As Double, ByVal c() As Double)
        割引(p, nc, ns, dr, d, lcc, b, c, 最適, True)
    End Sub

    Public Sub O_pre_ave(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByRef v As Double, ByVal uu() As Double, ByVal ek() As Object)
        平均費用(p, nc, ns, d, v, uu, ek, 予防, True)
    End Sub

    Public Sub O_pre_dis(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal dr As Double, ByVal d() As Integer, ByVal lcc() As Double, ByVal b() As Double, ByVal c() As Double)
        割引(p, nc, ns, dr, d, lcc, b, c, 予防, True)
    End Sub

    Public Sub O_aft_ave(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByRef v As Double, ByVal uu() As Double, ByVal ek() As Object)
        平均費用(p, nc, ns, d, v, uu, ek, 事後, True)
    End Sub

    Public Sub O_aft_dis(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal dr As Double, ByVal d() As Integer, ByVal lcc() As Double, ByVal b() As Double, ByVal c() As Double)
        割引(p, nc, ns, dr, d, lcc, b, c, 事後, True)
    End Sub

    Public Sub ライフサイクル(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByVal dr As Double, ByVal lcc() As Double, ByVal b() As Double, ByVal c() As Double)
        割引(p, nc, ns, dr, d, lcc, b, c, 最適, False)
    End Sub

    Public Sub 平均費用Ｄ(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByRef v As Double, ByVal uu() As Double, ByVal ek() As Object)
        平均費用(p, nc, ns, d, v, uu, ek, 最適, False)
    End Sub

    ' 平均費用法：v + u(i) = 費用 + Σ q(i, j)·u(j)、u(0) = 0。ek(i) は各行動の判定値（許されない行動は NaN）。
    Private Sub 平均費用(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal d() As Integer, ByRef v As Double, ByVal uu() As Double, ByVal ek() As Object, ByVal mode As Integer, ByVal 最適化 As Boolean)
        ' Either way uu ends with u(0) = 0 and the other relative costs, and v is the average cost
        ' per period of the policy in d.
        v = If(最適化, 政策反復(p, nc, ns, 1, True, d, uu, mode), 評価(p, nc, 1, True, d, uu))
        For i As Integer = 0 To nc
            Dim ok() As Boolean = 許容(p, nc, ns, i, mode)
            Dim e(ns - 1) As Double
            For a As Integer = 0 To ns - 1
                ' Values use f = 1 and uu without subtracting v; after optimizing, the chosen
                ' action has the smallest allowed value up to the margin in 選択.
                e(a) = If(ok(a), 判定値(p, nc, i, a, 1, uu), Double.NaN)
            Next
            ek(i) = e
        Next
    End Sub

    ' 割引現在価値法：LCC(i) = 費用 + dr·Σ q(i, j)·LCC(j)。b = 当期の費用、c = 以後の割引費用。
    Private Sub 割引(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal dr As Double, ByVal d() As Integer, ByVal lcc() As Double, ByVal b() As Double, ByVal c() As Double, ByVal mode As Integer, ByVal 最適化 As Boolean)
        If 最適化 Then
            政策反復(p, nc, ns, dr, False, d, lcc, mode)
        Else
            評価(p, nc, dr, False, d, lcc)
        End If
        For i As Integer = 0 To nc
            ' Once d is settled, b(i) + c(i) equals lcc(i): in the example state 2 repairs with
            ' 補修A for 30 and returns to row 0, so c = (0.7·121.62 + 0.3·137.84)/1.04 ≈ 121.62 and
            ' lcc = 151.62.
            b(i) = 費用(p, nc, i, d(i))
            c(i) = 判定値(p, nc, i, d(i), dr, lcc) - b(i)
        Next
    End Sub

    ' Howard の政策反復：当期費用の最小から始め、どの状態も変わらなくなるまで評価と改善を繰り返す。
    Private Function 政策反復(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal f As Double, ByVal avg As Boolean, ByVal d() As Integer, ByVal w() As Double, ByVal mode As Integer) As Double
        Dim v As Double
        Dim i As Integer
        For i = 0 To nc
            ' f = 0 reduces 判定値 to the immediate cost and current = -1 starts from +∞, so each
            ' state first takes its cheapest allowed action; in the example state 2 starts at 補修B
            ' (20) and later moves to 補修A.
            d(i) = 選択(p, nc, ns, i, mode, 0, w, -1)
        Next
        Dim changed As Boolean = True
        Do While changed
            ' The loop ends only after a pass in which no state changed, so the last evaluation,
            ' and the returned v, belong to the d left in place.
            v = 評価(p, nc, f, avg, d, w)
            changed = False
            For i = 0 To nc
                Dim a As Integer = 選択(p, nc, ns, i, mode, f, w, d(i))
                If a <> d(i) Then
                    d(i) = a
                    changed = True
                End If
            Next
        Loop
        Return v
    End Function

    ' 許される行動のうち判定値が最小のもの。現在の行動は、他がわずかな差を超えて小さくない限り残す。
    Private Function 選択(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal i As Integer, ByVal mode As Integer, ByVal f As Double, ByVal w() As Double, ByVal current As Integer) As Integer
        Dim ok() As Boolean = 許容(p, nc, ns, i, mode)
        Dim best As Integer = current
        ' Holding the current action unless it is clearly beaten stops policy iteration from
        ' swapping forever between actions that tie within rounding.
        Dim bv As Double = If(current < 0, Double.PositiveInfinity, 判定値(p, nc, i, current, f, w))
        For a As Integer = 0 To ns - 1
            If ok(a) Then
                Dim x As Double = 判定値(p, nc, i, a, f, w)
                ' The margin grows with |x|: at x = 100 a challenger must be lower by 1.01e-7.
                If x < bv - 0.000000001 * (1 + Math.Abs(x)) Then
                    best = a
                    bv = x
                End If
            End If
        Next
        ' 許容 always allows at least one action, so from current = -1 best becomes a real action
        ' whenever that action's value is finite.
        Return best
    End Function

    ' 最適：放置と定義済みの戦略（最後の状態は補修必須）。予防：戦略があれば補修。事後：最後の状態だけ補修。
    Private Function 許容(ByVal p(,) As Double, ByVal nc As Integer, ByVal ns As Integer, ByVal i As Integer, ByVal mode As Integer) As Boolean()
        Dim ok(ns - 1) As Boolean
        Dim any As Boolean = False
        For a As Integer = 1 To ns - 1
            ' A strategy counts as defined unless its cost is exactly -1; 事後 bars every repair
            ' before the last state nc.
            ok(a) = p(i, nc + 2 * a - 1) <> -1 AndAlso Not (mode = 事後 AndAlso i < nc)
            any = any Or ok(a)
        Next
        ' Leaving is allowed whenever no repair is, so each state keeps an action; otherwise only
        ' 最適 allows it, and only before state nc, so 予防 repairs every state that has a strategy.
        ok(0) = Not any OrElse (mode = 最適 AndAlso i < nc)
        Return ok
    End Function

    Private Function 費用(ByVal p(,) As Double, ByVal nc As Integer, ByVal i As Integer, ByVal a As Integer) As Double
        Return If(a = 0, 0, p(i, nc + 2 * a - 1))
    End Function

    ' 次期の状態が従う行列の行：放置ではその状態、補修では回復水準（そこに戻ってから劣化する）。
    Private Function 遷移元(ByVal p(,) As Double, ByVal nc As Integer, ByVal i As Integer, ByVal a As Integer) As Integer
        ' CInt rounds the stored 0-based level to the row used.
        Return If(a = 0, i, CInt(p(i, nc + 2 * a)))
    End Function

    ' 費用 + f·Σ q(i, j)·w(j)。
    Private Function 判定値(ByVal p(,) As Double, ByVal nc As Integer, ByVal i As Integer, ByVal a As Integer, ByVal f As Double, ByVal w() As Double) As Double
        Dim r As Integer = 遷移元(p, nc, i, a)
        Dim s As Double = 0
        For j As Integer = 0 To nc
            s += p(r, j) * w(j)
        Next
        ' f = 1 gives the average method's test on relative costs, f = dr the discounted one.
        Return 費用(p, nc, i, a) + f * s
    End Function

    ' 政策 d を評価して w に入れる。avg では u(0) = 0 とし、その列で平均費用 v を解いて返す。
    Private Function 評価(ByVal p(,) As Double, ByVal nc As Integer, ByVal f As Double, ByVal avg As Boolean, ByVal d() As Integer, ByVal w() As Double) As Double
        Dim n As Integer = nc + 1
        Dim m(nc, n) As Double
        For i As Integer = 0 To nc
            Dim r As Integer = 遷移元(p, nc, i, d(i))
            For j As Integer = 0 To nc
                ' Row i reads δ(i,j) − f·q(r,j), r being the row 遷移元 gives for d(i).
                m(i, j) = If(i = j, 1, 0) - f * p(r, j)
            Next
            ' u(0) is fixed at 0, so column 0 is free and carries v, whose coefficient is 1 in
            ' every equation; x(0) is therefore v, not u(0).
            If avg Then m(i, 0) = 1
            m(i, n) = 費用(p, nc, i, d(i))
        Next
        Dim x() As Double = 解く(m, n)
        x.CopyTo(w, 0)
        If Not avg Then Return 0
        ' Example with d = {0, 0, 1}: v = 0.3u1, v + 0.4u1 − 0.4u2 = 0 and v + u2 − 0.3u1 = 30
        ' give u1 = 17.142857, u2 = 30 and v = 36/7.
        w(0) = 0
        Return x(0)
    End Function

    ' 部分ピボット選択付きのガウスの消去法。m は n 行 n+1 列の拡大係数行列。
    Private Function 解く(ByVal m(,) As Double, ByVal n As Integer) As Double()
        Dim i, j, k As Integer
        For k = 0 To n - 1
            Dim pv As Integer = k
            For i = k + 1 To n - 1
                If Math.Abs(m(i, k)) > Math.Abs(m(pv, k)) Then pv = i
            Next
            ' Only columns k to n are swapped because entries left of column k in rows k and below
            ' are never read again.
            For j = k To n
                Dim t As Double = m(k, j)
                m(k, j) = m(pv, j)
                m(pv, j) = t
            Next
            For i = k + 1 To n - 1
                Dim g As Double = m(i, k) / m(k, k)
                For j = k To n
                    m(i, j) -= g * m(k, j)
                Next
            Next
        Next
        Dim x(n - 1) As Double
        For i = n - 1 To 0 Step -1
            Dim s As Double = m(i, n)
            For j = i + 1 To n - 1
                s -= m(i, j) * x(j)
            Next
            x(i) = s / m(i, i)
        Next
        Return x
    End Function

    ' 表ごとに1シートの Excel 97-2003 ブックを書く：1行目は列名、以下は各行（数値は数値、文字は文字、DBNull は空）。
    Public Sub xls_from_table_adding_sheet(ByVal fileName As String, ByVal tables() As DataTable, ByVal names() As String, ByVal count As Integer)
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook
        ' count, not tables.Length, sets how many tables are written, and sheets appear in the
        ' order of names.
        For t As Integer = 0 To count - 1
            Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet(names(t))
            Dim head As NPOI.SS.UserModel.IRow = sheet.CreateRow(0)
            For j As Integer = 0 To tables(t).Columns.Count - 1
                head.CreateCell(j).SetCellValue(tables(t).Columns(j).ColumnName)
            Next
            For i As Integer = 0 To tables(t).Rows.Count - 1
                Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(i + 1)
                For j As Integer = 0 To tables(t).Columns.Count - 1
                    Dim value As Object = tables(t).Rows(i)(j)
                    ' Text that looks numeric still becomes a text cell, DBNull leaves no cell,
                    ' and any other value goes through CDbl, so it must convert to Double.
                    If TypeOf value Is String Then
                        row.CreateCell(j).SetCellValue(CStr(value))
                    ElseIf Not IsDBNull(value) Then
                        row.CreateCell(j).SetCellValue(CDbl(value))
                    End If
                Next
            Next
        Next
        ' The workbook is built in memory first; FileMode.Create then replaces any existing file
        ' of that name.
        Using stream As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
            book.Write(stream)
        End Using
    End Sub
End Module
