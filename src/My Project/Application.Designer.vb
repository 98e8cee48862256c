Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ScriptVISA.Frm_ScripGPIB
        End Sub

    End Class

End Namespace
