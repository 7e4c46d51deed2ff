Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.EPUBToWord.frmEPUBToWord
        End Sub
    End Class
End Namespace
