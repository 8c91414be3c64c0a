<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The windows as a user meets them (jobs 1, 4, 9 and 11); they need a display (xvfb-run).
''' </summary>
Public Class FormTests
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub Start_OnlyStep1IsEnabled()
        Using f As New 補修戦略
            f.Show()
            Assert.Equal("補修戦略モジュール", f.Text)
            Assert.True(Find(Of Button)(f, "btP読込").Enabled)
            For Each name As String In {"gp2", "gp3", "gp4", "gp5", "bt_ret"}
                Assert.False(Find(Of Control)(f, name).Enabled, name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Scenario_StoresTheChoicePerStateAndCloses()
        CalculationTests.Example()
        ReDim OptimizationState.d_sin(2)
        Dim s As New sinario
        s.Show()
        Dim boxes As List(Of ComboBox) = s.Controls.OfType(Of ComboBox).ToList
        Assert.Equal(3, boxes.Count)
        Assert.Equal({"放置", "-", "-"}, boxes(0).Items.Cast(Of String))
        Assert.Equal({"-", "補修A", "補修B"}, boxes(2).Items.Cast(Of String))
        boxes(1).SelectedIndex = 1
        boxes(2).SelectedIndex = 2
        Find(Of Button)(s, "bt決定").PerformClick()
        Assert.Equal({0, 1, 2}, OptimizationState.d_sin)
        Assert.True(s.IsDisposed)
    End Sub

    <Fact>
    Public Sub Results_ShowStrategyPerStateWithCosts()
        CalculationTests.Example()
        With OptimizationState.opt
            .r平均費用 = 6
            .r相対費用(1) = 20 : .rLCC(0) = 150 : .rLCC(1) = 170
            .r平均戦略名(0) = "" : .r平均戦略名(1) = "補修A" : .r平均戦略名(2) = "補修B"
            .r割引戦略名(0) = "" : .r割引戦略名(1) = "補修A" : .r割引戦略名(2) = "補修A"
        End With
        Using f As New 補修戦略
            f.Show()
            Find(Of Control)(f, "gp4").Enabled = True
            Find(Of Button)(f, "bt結果").PerformClick()
            Dim texts As List(Of String) = Find(Of TabPage)(f, "tab結果").Controls.OfType(Of TextBox).Select(Function(t) t.Text).ToList
            Assert.EndsWith("6.00", texts(0))
            Assert.Equal({"", "補修A", "補修B"}, texts.Skip(1).Take(3))
            Assert.Contains(texts, Function(t) t.EndsWith("20.00"))

            Find(Of RadioButton)(f, "rb割引").Checked = True
            Find(Of Button)(f, "bt結果").PerformClick()
            texts = Find(Of TabPage)(f, "tab結果").Controls.OfType(Of TextBox).Select(Function(t) t.Text).ToList
            Assert.Equal({"", "補修A", "補修A"}, texts.Take(3))
            Assert.Contains(texts, Function(t) t.EndsWith("170.00"))
        End Using
    End Sub

    <Fact>
    Public Sub StartAgain_ClearsTheTabsAndReturnsToStep1()
        Using f As New 補修戦略
            f.Show()
            GetType(補修戦略).GetField("保存判定", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
            Dim page As TabPage = Find(Of TabPage)(f, "tab結果")
            page.Controls.Add(New TextBox)
            Find(Of Button)(f, "bt_ret").Enabled = True
            Find(Of Button)(f, "bt_ret").PerformClick()
            Assert.Empty(page.Controls)
            Assert.True(Find(Of Button)(f, "btP読込").Enabled)
            Assert.False(Find(Of Control)(f, "gp2").Enabled)
        End Using
    End Sub
End Class
