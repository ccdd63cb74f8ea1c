Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The form's default instance is the main form, so the code that reaches the running form
        ''' through ActiveDossierUploader.X finds this one.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Active_Dossier_Uploader.ActiveDossierUploader
        End Sub
    End Class

End Namespace
