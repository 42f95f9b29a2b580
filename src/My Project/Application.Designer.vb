Namespace My

    Partial Friend Class MyApplication

        ' Form1's default instance is the main form, as Module_GoogleSR writes to Form1.Label1.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ValdeRix.Form1
        End Sub

    End Class

End Namespace
