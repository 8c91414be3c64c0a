' Builds a form at run time with one numbered label and one drop-down list per state, from 0 to
' OptimizationState.nc, where the user picks a strategy for each state. The shared position and
' size fields must be set before each CreateLabel or CreateComboBox call, because those methods
' read them instead of taking parameters. On confirm, every choice is checked, and the selected
' indices are written to OptimizationState.d_sin before the form closes.
Partial Public Class sinario
    Inherits System.Windows.Forms.Form
    Friend _repairStrategyForm As New 補修戦略
    Private ラベル As String
    Private 幅 As Integer
    Private 高さ As Integer

    Private 横位置 As Integer
    Private 縦位置 As Integer
    Private フォント As Single

    Dim lab() As Label
    Dim cb() As ComboBox

    Private Sub sinario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form grows by 35 pixels per row; for example, nc = 4 gives 80 + 140 + 100 = 320.
        Height = 80 + OptimizationState.nc * 35 + 100
        ReDim lab(OptimizationState.nc), cb(OptimizationState.nc)

        フォント = 8.25

        Dim i As Integer
        ' Each row's label sits at y = 80 + i*35, so with nc = 4 the rows run from y = 80 to y =
        ' 220, and the combo boxes in the second loop line up with them.
        For i = 0 To OptimizationState.nc
            ラベル = (i + 1).ToString

            横位置 = 65
            縦位置 = 80 + i * 35
            幅 = 20
            高さ = 20

            CreateLabel(lab(i), ラベル)
        Next


        For i = 0 To OptimizationState.nc
            横位置 = 90
            縦位置 = 80 + i * 35
            幅 = 110
            高さ = 20

            CreateComboBox(cb(i), i)
        Next




    End Sub

    Private Sub bt決定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt決定.Click
        Dim i As Integer
        For i = 0 To OptimizationState.nc
            ' Any row left on "-" (a blank or duplicate strategy slot, or the last row's leading
            ' placeholder) aborts the save, so d_sin is updated only when every row is valid.
            If cb(i).SelectedItem = "-" Then
                MessageBox.Show("補修戦略が定義されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            End If
        Next
        For i = 0 To OptimizationState.nc
            ' The stored value is the list position, not the text: 0 means the leading item ("放置"
            ' on ordinary rows), and k ≥ 1 means strategy column k-1 of b戦略名.
            OptimizationState.d_sin(i) = cb(i).SelectedIndex()

        Next
        Me.Close()
    End Sub

    Public Sub CreateLabel(ByVal lb As System.Windows.Forms.Label, ByVal ラベル As String)
        lb = New System.Windows.Forms.Label

        With lb
            .Font = New System.Drawing.Font("MS UI Gothic", フォント, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            .Size = New System.Drawing.Size(幅, 高さ)
            .TabIndex = 300
            .Text = ラベル
            .Location = New System.Drawing.Point(横位置, 縦位置)

        End With

        Me.Controls.Add(lb)

    End Sub
    ''' <summary>
    ''' cb is passed ByRef, so the new control lands in the caller's array slot, and later reads of
    ''' cb(i) in the confirm handler see it.
    ''' </summary>
    Public Sub CreateComboBox(ByRef cb As System.Windows.Forms.ComboBox, ByVal i As Integer)
        cb = New System.Windows.Forms.ComboBox

        With cb
            .Font = New System.Drawing.Font("MS UI Gothic", フォント, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            .Size = New System.Drawing.Size(幅, 高さ)
            .TabIndex = 300
            .DropDownStyle = ComboBoxStyle.DropDownList

            .Location = New System.Drawing.Point(横位置, 縦位置)

        End With

        Me.Controls.Add(cb)

        ''''''''''''''''''''''''''''
        ''''' 以下コンボボックス処理
        ''''''''''''''''''''''''''''
        cb.Items.Clear()

        ' The last row (i = nc) gets "-" instead of "放置" as its first item, so it cannot be
        ' confirmed without choosing a real strategy.
        If i <> OptimizationState.nc Then
            cb.Items.Add("放置")
        Else
            cb.Items.Add("-")
        End If

        Dim j As Integer
        For j = 0 To OptimizationState.strn - 1
            ' Blank or "放置" names become "-" but still take a slot, which keeps list position k
            ' aligned with strategy column k-1.
            If OptimizationState.opt.b戦略名(i, j) = "放置" Then
                cb.Items.Add("-") '放置戦略の重複定義対応
            ElseIf OptimizationState.opt.b戦略名(i, j) = "" Then
                cb.Items.Add("-")
            Else
                cb.Items.Add(OptimizationState.opt.b戦略名(i, j))
            End If

        Next

        ' Ordinary rows default to "放置"; the last row defaults to position 1, its first strategy
        ' column.
        If i <> OptimizationState.nc Then '目標状態でない場合
            cb.SelectedIndex = 0 '最初項目を選択
        Else
            cb.SelectedIndex = 1
        End If


    End Sub
End Class
