Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.VB_SatelliteMessenger.frmMain
        End Sub

    End Class

End Namespace
