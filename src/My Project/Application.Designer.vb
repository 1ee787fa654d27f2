Namespace My

    'Visual Basic's application framework makes hKBTest the main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.hKBTest
        End Sub

    End Class

End Namespace
