Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.baseCode8a.fMain
        End Sub

    End Class

End Namespace
