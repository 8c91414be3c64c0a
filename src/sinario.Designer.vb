<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sinario
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents bt決定 As System.Windows.Forms.Button

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bt決定 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'bt決定
        '
        Me.bt決定.Location = New System.Drawing.Point(104, 16)
        Me.bt決定.Name = "bt決定"
        Me.bt決定.Size = New System.Drawing.Size(72, 32)
        Me.bt決定.TabIndex = 0
        Me.bt決定.Text = "決定"
        '
        'sinario
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.bt決定)
        Me.Name = "sinario"
        Me.Text = "sinario"
        Me.ResumeLayout(False)

    End Sub

End Class
