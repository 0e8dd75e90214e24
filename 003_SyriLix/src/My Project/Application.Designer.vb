Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The Preferences dialog is the program's main form.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SyriLix.FormPreferences
        End Sub

    End Class

End Namespace
