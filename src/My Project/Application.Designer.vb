Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Lyric_Grabr.appwindow
        End Sub
    End Class
End Namespace
