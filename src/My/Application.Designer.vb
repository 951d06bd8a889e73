Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Wacom_UPad.frmUpad
        End Sub

    End Class

End Namespace
