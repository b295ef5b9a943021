Namespace My

    'アプリケーション フレームワーク: コンパイラが生成する Main がこのクラスを起動します。
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.tr2d.tr2dMainForm
        End Sub
    End Class

End Namespace
