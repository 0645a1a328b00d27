Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.N1MMClubLogGateway.frmMain
        End Sub

    End Class

End Namespace
