Namespace My

    Partial Friend Class MyApplication

        ' MainForm をスタートアップフォームにします。
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DigitalWatch.MainForm
        End Sub
    End Class
End Namespace
