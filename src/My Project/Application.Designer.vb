Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The compiler's Main runs My.Application, which shows this form and ends the program when
        ''' it closes.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ATarget.ATarget
        End Sub

    End Class

End Namespace
