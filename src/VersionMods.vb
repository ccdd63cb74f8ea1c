''' <summary>
''' Downloads the remote version-mods XML to its local path and checks that it parses as XML. Any
''' failure along the way sets bDownloadError, and a single summary line is logged at the end.
''' </summary>
Friend Class VersionMods

#Region " Varis "
    Private sVersionATS As String = String.Empty
    Private sVersionBRR As String = String.Empty
    Private bNewVersion As Boolean = False
    Private bNewMessage As Boolean = False
    Private sNewMessage As String = String.Empty
    Private sNewVersion As String = String.Empty
    Private bDownloadError As Boolean = False
#End Region

    Public Sub CheckForNewVersion()

        Dim clsDL As New ADUWebClient
        ' NoCacheNoStore forces a fresh fetch instead of a cached copy.
        clsDL.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)

        ' The local file is deleted first, so a stale copy cannot pass the existence check below.
        ActiveDossierUploader.DeleteFile(ActiveDossierUploader.sVersionModsLocal)

        Dim sourceURI As New Uri(ActiveDossierUploader.sVersionModsServer)

        Try
            clsDL.DownloadFile(sourceURI, ActiveDossierUploader.sVersionModsLocal)
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Error: " & ex.Message.ToString, False)
            bDownloadError = True
        End Try

        If Not (System.IO.File.Exists(ActiveDossierUploader.sVersionModsLocal)) Then
            bDownloadError = True
        End If

        Dim oXMLDoc = New System.Xml.XmlDocument
        oXMLDoc.XmlResolver = Nothing
        Try
            ' Load runs even after a failed download, and its own error only sets the same flag.
            oXMLDoc.Load(ActiveDossierUploader.sVersionModsLocal)
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Error: " & ex.Message.ToString, False)
            bDownloadError = True
        End Try

        ' bDownloadError is not cleared anywhere in this method, so once it is set on an instance
        ' it stays True for later calls.
        If bDownloadError Then
            ActiveDossierUploader.AddToLog("Cannot get Version Info", True)
            Exit Sub
        End If

    End Sub

End Class
