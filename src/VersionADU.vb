Imports System.Security.Cryptography
Imports System.Xml
Imports Microsoft.Win32
Imports System.IO

Class VersionADU
    Dim sVersionATS As String = String.Empty, sVersionBRR As String = String.Empty
    Public WithEvents oWebDLClient As New ADUWebClient
    Dim bDownloadError As Boolean = False

    Public Sub oWebDLClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles oWebDLClient.DownloadProgressChanged
        Application.DoEvents()
    End Sub
    Public Sub oWebDLClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles oWebDLClient.DownloadFileCompleted
    End Sub

    ''' <summary>
    ''' Returns an empty string both when up to date and on any download or parse failure, so
    ''' callers cannot tell these apart; otherwise returns the notice text.
    ''' </summary>
    Public Function CheckForNewVersion() As String
        'This function is to check for new version of ADU via xml file...
        Dim oWebDLClientUri As System.Uri
        Dim sOutput As String

        'first, delete the local file if it is there locally
        ActiveDossierUploader.DeleteFile(ActiveDossierUploader.sVersionADULocal)
        'download the file, must be as user, so no temp needed
        oWebDLClientUri = New System.Uri(ActiveDossierUploader.sVersionADUServer)

        Try
            oWebDLClient.DownloadFile(oWebDLClientUri, ActiveDossierUploader.sVersionADULocal)
            Application.DoEvents()
        Catch ex As Exception
            'It could raise exception if the version.xml is not present
            ActiveDossierUploader.AddToLog("Error: " + ex.Message.ToString, False)
            bDownloadError = True
        End Try

        sOutput = String.Empty

        If Not File.Exists(ActiveDossierUploader.sVersionADULocal) Then
            'The file is not there, we can't check for update, so it will do nothing
            bDownloadError = True
        End If

        'now, open and read xml file
        Dim xmlDoc As New XmlDocument()
        ' Stops Load from fetching DTDs or external entities named in the downloaded file.
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(ActiveDossierUploader.sVersionADULocal)
        Catch ex As Exception
            'It could raise exception if the version.xml is not present
            ActiveDossierUploader.AddToLog("Error: " + ex.Message.ToString, False)
            bDownloadError = True
            Return sOutput
        End Try

        ' Set when the download threw or left no file; the version nodes are then not read at all.
        If bDownloadError Then
            Return sOutput
        End If

        For Each node As XmlNode In xmlDoc.DocumentElement.ChildNodes
            Select Case node.Name
                Case "Version"
                    Dim sVersionADUApp As String = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString()
                    ' Exact string comparison: any server version that differs from this
                    ' assembly's, older ones included, raises the notice, except the three listed
                    ' ones.
                    If node.InnerText = "3.4.0.4" OrElse node.InnerText = "3.4.0.5" OrElse node.InnerText = "3.4.0.6" OrElse sVersionADUApp = node.InnerText Then
                    Else
                        sOutput = "Important: There is a new version of ADU (v" & node.InnerText & ") available, click on the ""Update ADU"" button to install the new version automatically."
                    End If
                Case "SupportedWoT"
                    'Convert it into array...
                    Try
                        ' Split does not trim, so "1.0, 2.0" yields "1.0" and " 2.0"; if the node
                        ' is absent, the earlier list is kept.
                        ActiveDossierUploader.sWoTVersions = node.InnerText.Split(","c)
                    Catch ex As Exception
                        ActiveDossierUploader.AddToLog("Cannot read SupportedWoT", True)
                    End Try
            End Select
        Next

        Return sOutput
    End Function
End Class
