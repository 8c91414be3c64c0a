''' <summary>
''' Step 3: the module's routines as bt計算 calls them, on the hand-worked example of a
''' 3-state matrix and two strategies at 割引率 4 %.
''' </summary>
Public Class CalculationTests
    ''' <summary>
    ''' Discount factor for a 4 % rate.
    ''' </summary>
    Private Const dr As Double = 1 / 1.04

    ' Builds p(nc, nc + 2·strn) from the model the way bt計算_Click does.
    Friend Shared Function Example(Optional ByVal cost2 As Double = 20) As Double(,)
        ' Writes the shared module fields, which the form tests also read.
        OptimizationState.nc = 2
        OptimizationState.strn = 2
        OptimizationState.opt = New MaintenanceModel
        Dim rows(,) As Double = {{0.7, 0.3, 0}, {0, 0.6, 0.4}, {0, 0, 1}}
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                OptimizationState.opt(i, j) = rows(i, j)
            Next
        Next
        With OptimizationState.opt
            .b戦略名(0, 0) = "放置" : .b戦略名(0, 1) = ""
            ' cost2 prices 補修A in state 1, the repair the optimal policy takes only when it is
            ' cheap.
            .b戦略名(1, 0) = "補修A" : .b補修費(1, 0) = cost2 : .b回復水準(1, 0) = 1 : .b戦略名(1, 1) = ""
            .b戦略名(2, 0) = "補修A" : .b補修費(2, 0) = 30 : .b回復水準(2, 0) = 1
            .b戦略名(2, 1) = "補修B" : .b補修費(2, 1) = 20 : .b回復水準(2, 1) = 2
        End With
        Dim p(2, 2 + 2 * 2) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                p(i, j) = OptimizationState.opt(i, j)
            Next
            For k As Integer = 0 To 1
                p(i, 2 + 2 * k + 1) = OptimizationState.opt.b補修費(i, k)
                ' The model's 1-based recovery level becomes 0-based, so level 1 sends the state
                ' back to row 0.
                p(i, 2 + 2 * k + 2) = OptimizationState.opt.b回復水準(i, k) - 1
            Next
        Next
        Return p
    End Function

    Private Shared Sub Near(ByVal expected() As Double, ByVal actual() As Double)
        For i As Integer = 0 To expected.Length - 1
            Assert.Equal(expected(i), actual(i), 3)
        Next
    End Sub

    <Fact>
    Public Sub Optimal_RepairsOnlyTheLastStateUntilARepairGetsCheap()
        Dim p(,) As Double = Example()
        Dim d(2), d2(2) As Integer
        Dim v As Double
        Dim uu(2), lcc(2), b(2), c(2) As Double
        Dim ek(2) As Object
        OptimizationState.Opt_ave(p, 2, 3, d, v, uu, ek)
        OptimizationState.Opt_dis(p, 2, 3, dr, d2, lcc, b, c)
        ' At 20, leaving state 1 is worth 0.6·17.14 + 0.4·30 ≈ 22.29 against 20 + 0.3·17.14 ≈
        ' 25.14 for repairing, so only state 2 repairs.
        Assert.Equal({0, 0, 1}, d)
        Assert.Equal({0, 0, 1}, d2)
        Assert.Equal(36 / 7, v, 5)
        Near({0, 17.142857, 30}, uu)
        Near({121.6216, 137.8378, 151.6216}, lcc)
        Near({0, 0, 30}, b)
        Near({121.6216, 137.8378, 121.6216}, c)
        ' Leaving the last state is barred under the optimal mode while it has a strategy, so its
        ' entry is NaN.
        Assert.True(Double.IsNaN(CType(ek(2), Double())(0)))
        Assert.Equal(30 + 0.3 * 17.142857, CType(ek(2), Double())(1), 3)

        ' At 10 the repair's 15.14 beats 22.29, so state 1 repairs too; v = 0.3u1 and u1 = 10 give
        ' v = 3.
        OptimizationState.Opt_ave(Example(10), 2, 3, d, v, uu, ek)
        Assert.Equal({0, 1, 1}, d)
        Assert.Equal(3, v, 5)
        Near({0, 10, 30}, uu)
    End Sub

    <Fact>
    Public Sub Preventive_RepairsEveryStateThatHasACandidate()
        Dim p(,) As Double = Example()
        Dim d(2), d2(2) As Integer
        Dim v As Double
        Dim uu(2), lcc(2), b(2), c(2) As Double
        Dim ek(2) As Object
        OptimizationState.O_pre_ave(p, 2, 3, d, v, uu, ek)
        OptimizationState.O_pre_dis(p, 2, 3, dr, d2, lcc, b, c)
        ' State 0 has no strategy and is left; 補修A wins in state 2 with 30 + 0.3·20 = 36 against
        ' 20 + 0.6·20 + 0.4·30 = 44.
        Assert.Equal({0, 1, 1}, d)
        Assert.Equal({0, 1, 1}, d2)
        Assert.Equal(6, v, 5)
        Near({0, 20, 30}, uu)
        Near({150, 170, 180}, lcc)
    End Sub

    <Fact>
    Public Sub Corrective_RepairsOnlyAtTheLastState()
        Dim p(,) As Double = Example(10)
        Dim d(2), d2(2) As Integer
        Dim v As Double
        Dim uu(2), lcc(2), b(2), c(2) As Double
        Dim ek(2) As Object
        OptimizationState.O_aft_ave(p, 2, 3, d, v, uu, ek)
        OptimizationState.O_aft_dis(p, 2, 3, dr, d2, lcc, b, c)
        ' Only state 2 may repair, so the cheap 補修A of state 1 is barred and the results equal the
        ' optimal case at 20.
        Assert.Equal({0, 0, 1}, d)
        Assert.Equal({0, 0, 1}, d2)
        Assert.Equal(36 / 7, v, 5)
        Near({121.6216, 137.8378, 151.6216}, lcc)
    End Sub

    <Fact>
    Public Sub Scenario_EvaluatesTheUsersChoices()
        Dim p(,) As Double = Example()
        Dim d() As Integer = {0, 1, 2}
        Dim v As Double
        Dim uu(2), lcc(2), b(2), c(2) As Double
        Dim ek(2) As Object
        OptimizationState.ライフサイクル(p, 2, 3, d, dr, lcc, b, c)
        OptimizationState.平均費用Ｄ(p, 2, 3, d, v, uu, ek)
        ' d is unchanged since nothing is optimized; 補修B in state 2 returns to row 1, so 6 + 0.6u2
        ' − 0.6·20 = 20 gives u2 = 43.333.
        Assert.Equal({0, 1, 2}, d)
        Assert.Equal(6, v, 5)
        Near({0, 20, 43.3333}, uu)
        Near({150, 170, 191.875}, lcc)
    End Sub
End Class
