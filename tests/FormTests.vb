<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The windows as a user meets them (steps 1–4, the scenario and はじめから); they need a display (xvfb-run).
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Searches the whole control tree by name; a missing name throws instead of returning Nothing.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ' Runs click while a timer answers each modal window that it opens (a file dialog, a message box)
    ' with the button named next in answers; returns the captions of the windows answered.
    Private Shared Function Answering(ByVal click As Action, ByVal ParamArray answers() As String) As List(Of String)
        Dim captions As New List(Of String)
        Dim last As Form = Nothing
        ' A Windows Forms timer ticks on the UI thread, so the loop of any modal window that click
        ' opens runs these ticks while click is blocked.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(w) w.Modal)
                                       ' last stops one window from being clicked twice while it
                                       ' closes; after the last answer, further windows are left
                                       ' alone.
                                       If dialog Is Nothing OrElse dialog Is last OrElse captions.Count = answers.Length Then Return
                                       last = dialog
                                       captions.Add(dialog.Text)
                                       ' The button is matched by its text; a window without that
                                       ' button makes First throw inside the tick.
                                       dialog.Controls.OfType(Of Button).First(Function(b) b.Text = answers(captions.Count - 1)).PerformClick()
                                   End Sub
            timer.Start()
            ' The timer is disposed as soon as click returns, so only windows opened during it are
            ' answered.
            click()
        End Using
        Return captions
    End Function

    <Fact>
    Public Sub Start_OnlyStep1IsEnabled()
        Using f As New 補修戦略
            f.Show()
            Assert.Equal("補修戦略モジュール", f.Text)
            ' A fresh form accepts only step 1; the later groups and the restart button wait for
            ' their steps.
            Assert.True(Find(Of Button)(f, "btP読込").Enabled)
            For Each name As String In {"gp2", "gp3", "gp4", "gp5", "bt_ret"}
                Assert.False(Find(Of Control)(f, name).Enabled, name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Steps1To3_ReadTheSheetsAndCalculate()
        Dim matrix As String = WorkbookTests.Book({"状態", "1", "2"}, {1, 0.6, 0.4}, {2, 0, 1})
        ' Three strategies for two states, in ten columns: no group for a fourth strategy.
        Dim strategies As String = WorkbookTests.Book({"状態", "戦略名1", "費用1", "回復水準1", "戦略名2", "費用2", "回復水準2", "戦略名3", "費用3", "回復水準3"},
                                                      {1, "放置"}, {2, "補修A", 30, 1, "補修B", 20, 2, "補修C", 25, 1})
        ' GetTempFileName creates an empty file, which cannot be read as a workbook.
        Dim unreadable As String = IO.Path.GetTempFileName
        ' Reset so the check on nc below reflects this load, not an earlier test.
        OptimizationState.nc = 0
        Using f As New 補修戦略
            f.Show()
            ' The dialog is reached through a non-public instance property; presetting FileName
            ' lets its Open button accept that file.
            Dim dialog As OpenFileDialog = GetType(補修戦略).GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
            ' An unreadable workbook: its message, and the step stays where it was.
            dialog.FileName = unreadable
            Assert.Equal({"Open", ""}, Answering(Sub() Find(Of Button)(f, "btP読込").PerformClick(), "Open", "OK"))
            Assert.False(Find(Of Control)(f, "gp2").Enabled)
            ' The matrix ends the sheet, with no blank row under it.
            dialog.FileName = matrix
            Answering(Sub() Find(Of Button)(f, "btP読込").PerformClick(), "Open")
            Assert.Equal(1, OptimizationState.nc)
            Assert.Equal({"0.60000", "0.40000", "0.00000", "1.00000"}, Find(Of TabPage)(f, "tab推移").Controls.OfType(Of TextBox).Select(Function(t) t.Text))

            dialog.FileName = unreadable
            Assert.Equal({"Open", ""}, Answering(Sub() Find(Of Button)(f, "btR読込").PerformClick(), "Open", "OK"))
            Assert.False(Find(Of Control)(f, "gp3").Enabled)
            dialog.FileName = strategies
            Answering(Sub() Find(Of Button)(f, "btR読込").PerformClick(), "Open")
            Assert.Equal(3, OptimizationState.strn)
            ' Three boxes per strategy for each of the two states.
            Assert.Equal(2 * 3 * 3, Find(Of TabPage)(f, "tab補修工法").Controls.OfType(Of TextBox).Count)

            ' 割引率 that is no number: its message, and step 2 stays open to correct it.
            Find(Of TextBox)(f, "tx割引率").Text = ""
            Assert.Equal({"エラー"}, Answering(Sub() Find(Of Button)(f, "bt計算").PerformClick(), "OK"))
            Assert.True(Find(Of Control)(f, "gp2").Enabled)
            Find(Of TextBox)(f, "tx割引率").Text = "4"
            ' A valid rate shows one box titled 補修戦略; the model then counts 2 states and 4
            ' strategies, one more than the three read.
            Assert.Equal({"補修戦略"}, Answering(Sub() Find(Of Button)(f, "bt計算").PerformClick(), "OK"))
            Assert.Equal(2, OptimizationState.opt.o状態数)
            Assert.Equal(4, OptimizationState.opt.o戦略数)
        End Using
        For Each FN As String In {matrix, strategies, unreadable}
            IO.File.Delete(FN)
        Next
    End Sub

    <Fact>
    Public Sub Scenario_StoresTheChoicePerStateAndCloses()
        ' Example fills the shared model that the scenario form lists; d_sin is sized for its
        ' three states first.
        CalculationTests.Example()
        ReDim OptimizationState.d_sin(2)
        Dim s As New sinario
        s.Show()
        Dim boxes As List(Of ComboBox) = s.Controls.OfType(Of ComboBox).ToList
        Assert.Equal(3, boxes.Count)
        ' Here an item's index is the action number, with - where the action is unavailable, so
        ' the chosen index is what d_sin receives.
        Assert.Equal({"放置", "-", "-"}, boxes(0).Items.Cast(Of String))
        Assert.Equal({"-", "補修A", "補修B"}, boxes(2).Items.Cast(Of String))
        ' Only the listed choices can be taken: typed text would leave no selection (-1).
        Assert.All(boxes, Sub(b) Assert.Equal(ComboBoxStyle.DropDownList, b.DropDownStyle))
        boxes(1).SelectedIndex = 1
        boxes(2).SelectedIndex = 2
        ' bt決定 stores the choices and disposes the form itself.
        Find(Of Button)(s, "bt決定").PerformClick()
        Assert.Equal({0, 1, 2}, OptimizationState.d_sin)
        Assert.True(s.IsDisposed)
    End Sub

    <Fact>
    Public Sub Results_ShowStrategyPerStateWithCosts()
        CalculationTests.Example()
        With OptimizationState.opt
            ' Results go into the model directly, so the display is checked without running the
            ' calculation.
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
            ' Before the discount button is chosen, the tab shows the average cost to two decimals
            ' first, then one strategy name per state.
            Assert.EndsWith("6.00", texts(0))
            Assert.Equal({"", "補修A", "補修B"}, texts.Skip(1).Take(3))
            Assert.Contains(texts, Function(t) t.EndsWith("20.00"))

            ' Choosing the discount method makes bt結果 redraw the tab with the discounted names and
            ' LCC values.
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
            ' The click below runs without Answering, so with 保存判定 True it must finish without
            ' showing a modal window.
            GetType(補修戦略).GetField("保存判定", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
            Dim page As TabPage = Find(Of TabPage)(f, "tab結果")
            ' A stray box on the results tab shows that restarting empties it.
            page.Controls.Add(New TextBox)
            Find(Of Button)(f, "bt_ret").Enabled = True
            Find(Of Button)(f, "bt_ret").PerformClick()
            Assert.Empty(page.Controls)
            Assert.True(Find(Of Button)(f, "btP読込").Enabled)
            Assert.False(Find(Of Control)(f, "gp2").Enabled)
        End Using
    End Sub
End Class
