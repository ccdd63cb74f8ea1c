Imports Active_Dossier_Uploader.Tests.Harness

''' <summary>
''' One test for each job of the program (numbers as in the jobs list), then the rules the jobs
''' rest on. Each test drives the program's own form as a user reaches it.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub Job01_03_StartFindsTheAccountsDossierAndUploadsIt()
        StartServer()
        Fresh()
        Start()
        UI(Sub()
               Assert.True(ADU.Visible)
               Assert.Equal("ONLINE", ADU.lblServerStatus.Text)
               Assert.Equal("Custom Speed", ADU.lblThrottleSpeed.Text)
               Assert.StartsWith("Polling: ", ADU.lblPollingInterval.Text)
               Assert.Equal(sDossier, ADU.oMF_FileDossier().Name)
               Assert.Equal("http://www.uploadservice.example/player/eu/TestPlayer", cRegistry.MyITGet("ProfileURL"))
           End Sub)
        Dim sFiles() As String = Uploaded("dossier")
        Assert.Single(sFiles)
        Assert.Equal(File.ReadAllBytes(Path.Combine(sGame, "Wargaming.net", "WorldOfTanks", "dossier_cache", sDossier)), File.ReadAllBytes(sFiles(0)))
        Assert.Equal(ActiveDossierUploader.iQueueStatus.Uploaded, CType(QueueRows().First(Function(r) CInt(r("Type")) = 1)("Status"), ActiveDossierUploader.iQueueStatus))
    End Sub

End Class
