' Uploads queued files to a remote server one at a time and tracks whether that server can be
' reached. UploadFromQueue picks the next Pending or Error row and starts a BackgroundWorker that
' calls the web client's throttled upload. While the worker runs, it polls the client's progress
' and error state on the UI thread. When the worker finishes, ProcessResponseAfterUpload reads the
' XML reply, moves the row to Uploaded, Pending, Error or NotFound, and refills the queues.
' Reachability lives in iOnline, which ChangeServerStatus sets from CheckServerStatus's
' asynchronous check, and a failed check arms a five-minute timer that checks again. MD5 hashes of
' sent files are loaded from cache text files into oSentFiles and appended by AddToCache.
Imports Microsoft.Win32
Imports System.Net
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Xml

Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Starts at most one upload per call and returns early when a client is busy, a row is still
    ''' Uploading, the queue has nothing to do or the server is offline. It then blocks in a
    ''' message-pumping loop until the worker ends. Any unexpected exception is logged with the last
    ''' file path confirmed to exist, or "unknown" if none was reached yet.
    ''' </summary>
    Public Sub UploadFromQueue()
        Dim sFileLast As String = "unknown"

        Try
            ' ProcessResponseAfterUpload sets this field back to Nothing, so a client that exists
            ' and is busy means an upload is still in flight; the call waits through ADUSleep and
            ' leaves the work to a later call.
            If oWebClientQueue IsNot Nothing Then
                If oWebClientQueue.IsBusy Then
                    ADUSleep(3005)
                    Exit Sub
                End If
            End If

            ' A row left in the Uploading state means an earlier upload has not been settled.
            ' VerifyUploading is asked to deal with it, and no new upload is started in the same
            ' call.
            If HasItemsInQueue(iQueueStatus.Uploading) Then
                VerifyUploading()
                ADUSleep(3001)
                Exit Sub
            End If

            AddToLog("STARTED UploadFromQueue", True)

            If HasItemsInQueue(iQueueStatus.Uploading) Then
                AddToLog("Upload already in progress!", True)
                Exit Sub
            End If

            ' Only Pending and Error rows are upload candidates, so with neither present there is
            ' nothing to pick.
            If HasItemsInQueue(iQueueStatus.Pending) = False And HasItemsInQueue(iQueueStatus.Error) = False Then
                AddToLog("Nothing to do, queue is empty", True)
                Exit Sub
            End If

            ' The Checking state is not treated as offline here, so an upload may start during a
            ' check.
            If iOnline = iServerStatus.Offline Or iOnline = iServerStatus.OfflineByUser Then
                AddToLog("Nothing to do, OFFLINE", True)
                Exit Sub
            End If

            ' GetNextEntryFromQueue may return Nothing, in which case no upload starts.
            Dim oNextEntry As DataRow = GetNextEntryFromQueue()
            If oNextEntry Is Nothing Then Exit Sub

            ' Replays need a live synchronous check through isServerOnline. On failure the row
            ' goes back to Pending with progress 0 and an asynchronous status check is started, so
            ' the replay is picked up again on a later call.
            If oNextEntry("Type") = iQueueTypes.Replay AndAlso Not isServerOnline() Then
                ChangeQueueStatus(oNextEntry, iQueueStatus.Pending, 0)
                CheckServerStatus()
                Exit Sub
            End If

            ' Keeps the row being uploaded in a class field where other members of the form can
            ' reach it.
            oCurrentRow = oNextEntry

            AddToLog("Pulled for upload: " + oNextEntry.Item("File").ToString, True)

            Dim oFileInfo As FileInfo = New FileInfo(oNextEntry.Item("File").ToString)
            If oFileInfo Is Nothing Then Exit Sub

            ' A new client is made for every upload; the IsBusy test at the top of this method
            ' relies on this field.
            oWebClientQueue = New ADUWebClient()

            AddToLog("Uploading " + System.Enum.GetName(GetType(iQueueTypes), oNextEntry("Type")) + ": " + oNextEntry("FileShort").ToString, False)
            ChangeStatus(iStates.Uploading)
            Application.DoEvents()

            ' The client is configured before the worker starts. The referer is the dossier file
            ' name passed through FilterLogins. The stopwatch is stopped again in
            ' ProcessResponseAfterUpload.
            oWebClientQueue.setContentType = "application/octet-stream"
            oWebClientQueue.setReferer = FilterLogins(GetDossierFile.Name)
            oWebClientQueue.setRealm = getRealm()
            oWebClientQueue.setUsername = getUsername
            oSW = New Stopwatch
            oSW.Start()

            ' The ADU timer is stopped before the existence check, and the missing-file branch
            ' restarts it with ResetTimerADU. That branch also switches the server state to
            ' Offline and marks the row NotFound.
            StopTimerADU()
            If Not oFileInfo.Exists Then
                ChangeServerStatus(iServerStatus.Offline, False)
                ChangeQueueStatus(oNextEntry, iQueueStatus.NotFound, 0)
                AddToLog("File does not exists, removing from queue.", False)
                ResetTimerADU()
                Exit Sub
            End If
            ' Recorded only once the file is known to exist, so the catch message names a real
            ' path.
            sFileLast = oFileInfo.FullName


            ' DoWork runs the upload off the UI thread, and RunWorkerCompleted hands the reply to
            ' ProcessResponseAfterUpload. Because the loop below pumps messages with
            ' Application.DoEvents, the Completed handler can run before this method returns.
            Dim oBW As BackgroundWorker
            oBW = New BackgroundWorker

            AddHandler oBW.DoWork, AddressOf UploadFile_DoWork
            AddHandler oBW.RunWorkerCompleted, AddressOf UploadFile_Completed
            AddHandler oBW.ProgressChanged, AddressOf UploadFile_Progress

            oBW.WorkerReportsProgress = True
            oBW.WorkerSupportsCancellation = True

            oBW.RunWorkerAsync(oNextEntry) ' Start the asynchronous operation.

            ' The loop runs every 250 ms. A non-empty error text from the client requests
            ' cancellation and ends the loop. A progress value that differs from the last one is
            ' written to the row as Uploading with that percentage. For example, 0 to 37 writes 37
            ' once, and further reads of 37 write nothing.
            Dim lastError As String = String.Empty
            Dim lastProgress As Integer = 0
            Dim thisProgress As Integer = 0

            While oBW.IsBusy
                lastError = oWebClientQueue.getLastError.Trim
                If lastError.Length > 0 Then
                    oBW.CancelAsync()
                    Exit While
                End If

                thisProgress = oWebClientQueue.getProgress
                If thisProgress <> lastProgress Then
                    ChangeQueueStatus(oNextEntry, iQueueStatus.Uploading, thisProgress)
                    lastProgress = thisProgress
                End If

                Thread.Sleep(250)
                Application.DoEvents()
            End While
            ' Failures are sorted by exception type. A WebException marks the file Error. A
            ' FileNotFoundException marks it NotFound, both by path and by row. Anything else
            ' marks it Error. Every branch sets bCancel and calls HandleCancel before the queue is
            ' updated.
            If lastError.Length > 0 Then
                Dim oEx As Exception = oWebClientQueue.getLastErrorException
                If TypeOf oEx Is WebException Then
                    ChangeStatus(iStates.Errors)
                    AddToLog("Error: WE " + oEx.Message.ToString, False)
                    bCancel = True
                    HandleCancel()
                    ChangeQueueStatus(oFileInfo.FullName, iQueueStatus.Error)
                ElseIf TypeOf oEx Is FileNotFoundException Then
                    ChangeStatus(iStates.Errors)
                    AddToLog("Error: NF " + oEx.Message.ToString, False)
                    bCancel = True
                    HandleCancel()
                    ChangeQueueStatus(oFileInfo.FullName, iQueueStatus.NotFound)
                    AddToLog("File does not exists, removing from queue.", False)
                    ChangeQueueStatus(oNextEntry, iQueueStatus.NotFound, 0)
                Else
                    ChangeStatus(iStates.Errors)
                    AddToLog("Error: EX " + oEx.Message.ToString, False)
                    bCancel = True
                    HandleCancel()
                    ChangeQueueStatus(oFileInfo.FullName, iQueueStatus.Error)
                End If
            End If
        Catch ex As Exception
            AddToLog(String.Format("Error occured while uploading file {0}: {1}", sFileLast, ex.Message), False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The row is copied to oGlobalRow so the Completed handler can find
    ''' it.
    ''' </summary>
    Public Sub UploadFile_DoWork(sender As Object, e As DoWorkEventArgs)
        Dim oRow As DataRow
        oRow = e.Argument
        oGlobalRow = oRow

        ' The reply travels through the sResponse field rather than e.Result, and the Completed
        ' handler never reads e.Cancelled. So flagging the work as cancelled here does not stop
        ' the reply from being processed.
        e.Cancel = True

        ' The Completed handler reads the returned array as error count, response body, HTTP
        ' status code and speed, at indexes 0 to 3.
        sResponse = oWebClientQueue.UploadThrottledFile(oRow)
    End Sub

    Private Sub UploadFile_Completed(sender As Object, e As RunWorkerCompletedEventArgs)
        ' Converts the four reply elements to their types, which throws if any element cannot be
        ' converted, and passes them on together with the row stored by DoWork.
        ProcessResponseAfterUpload(CInt(sResponse(0)), sResponse(1), CInt(sResponse(2)), CDbl(sResponse(3)), oGlobalRow)
    End Sub

    Private Sub UploadFile_Progress(sender As Object, e As ProgressChangedEventArgs)

    End Sub

    ''' <summary>
    ''' Checks run in order: client error count, then empty body, then presence of a
    ''' &lt;response&gt; tag, then the numeric status. Transport errors, an empty body or a body
    ''' without the tag put the row back to Pending and copy the file into the offline backup.
    ''' Status 0 is success. Status -1 and 1 mean the server is busy. Statuses 3, 5 and 6 are
    ''' permanent failures. Any other status falls through to the shared tail.
    ''' </summary>
    Public Sub ProcessResponseAfterUpload(iErrors As Integer, sResponse As String, iStatusCode As Integer, dSpeed As Double, oUploadingRow As DataRow)

        If Not oSW Is Nothing Then oSW.Stop()

        ' Clearing the client is what lets the next UploadFromQueue call get past its busy check.
        oWebClientQueue = Nothing

        If iErrors > 0 Then
            ChangeQueueStatus(oUploadingRow, iQueueStatus.Pending, 0)
            AddToLog("oWebClientQueue_UploadFileCompleted Error!", True)
            AddToLog(String.Format("Server is unable to parse uploaded data (errorstate ADUClient: {0} - {1} - {2}), adding file to offline cache for later try.", iErrors, iStatusCode, sResponse), False)
            BackupOfflineFile(oUploadingRow("File"), oUploadingRow("Type"))
            ADUSleep(2000)
            Exit Sub
        ElseIf sResponse.Length = 0 Then
            ChangeQueueStatus(oUploadingRow, iQueueStatus.Pending, 0)
            AddToLog("Error: ResultLength is 0", True)
            AddToLog(String.Format("Server is unable to parse uploaded data (invalid length), adding file to offline cache for later try. ({0} - {1})", iErrors, iStatusCode), False)
            BackupOfflineFile(oUploadingRow("File"), oUploadingRow("Type"))
            ADUSleep(2000)
            Exit Sub
        Else
            ' This is only a substring test; a body that has the tag but is not well-formed XML
            ' ends up in the parse catch below.
            If sResponse.Contains("<response>") Then

                Dim xmlDoc As New XmlDocument()
                ' With no resolver, external DTDs and entities in the server's reply are not
                ' fetched.
                xmlDoc.XmlResolver = Nothing
                Try
                    xmlDoc.LoadXml(sResponse)
                Catch ex As Exception
                    ' A reply that cannot be parsed marks the row Error and runs the same clean-up
                    ' block used by statuses 3, 5 and 6.
                    AddToLog("Error: Processing XML output: " + ex.Message.ToString, True)
                    Console.WriteLine(sResponse)
                    ChangeQueueStatus(oUploadingRow, iQueueStatus.Error, 0)
                    ChangeStatus(iStates.Errors)
                    bRetry = False
                    btnVisit.Focus()
                    iErrors = 0
                    btnUploadManually.Enabled = True
                    ChangeStatus(iStates.Errors)
                    FillAndUploadQueues(iSources.UploadQueue, True, False)
                    Exit Sub
                End Try

                ' A missing or non-numeric status node leaves -1, which the Select handles the
                ' same as status 1 (busy).
                Dim iResponseStatus As Integer = -1
                Try
                    iResponseStatus = CInt(xmlDoc.SelectSingleNode("response/status").InnerText)
                Catch ex As Exception

                End Try

                Select Case iResponseStatus
                    Case 0
                        ' The profile link is stored in the registry under ProfileURL and offered
                        ' through the Visit button. The link and the row are then passed to
                        ' ParseQuickResult before the row is marked Uploaded.
                        sPAURL = xmlDoc.SelectSingleNode("response/data/player/link").InnerText
                        cRegistry.MyITSet("ProfileURL", sPAURL)
                        btnVisit.Text = "Visit your Profile"
                        AddToLog("Profile returned by vBA: " + sPAURL, True)

                        ParseQuickResult(sPAURL, oUploadingRow)

                        ChangeQueueStatus(oUploadingRow, iQueueStatus.Uploaded, 0)
                        ChangeStatus(iStates.Ok)

                        ' dSpeed is treated as kbit/s. Above 1000 it is divided by 1024 and shown
                        ' with one decimal. For example, 2048 gives "2.0 Mbit/s", 900 gives "900
                        ' kbit/s" and 1010 gives "1.0 Mbit/s".
                        Dim sSpeed As String = FormatNumber(dSpeed, 0) & " kbit/s"
                        If dSpeed > 1000 Then
                            sSpeed = FormatNumber((dSpeed / 1024), 1) & " Mbit/s"
                        End If

                        ' Reading Type or FileShort from the row can throw, and in that case a
                        ' shorter success line is logged instead.
                        Try
                            AddToLog(String.Format("Uploading {0}: {1} was a SUCCESS ({2})", System.Enum.GetName(GetType(iQueueTypes), oUploadingRow("Type")), oUploadingRow("FileShort").ToString, sSpeed), False)
                        Catch ex As Exception
                            AddToLog("Empty row, Upload was a SUCCESS", True)
                        End Try
                    ' A busy server backs up the file and switches to Offline, which stops
                    ' UploadFromQueue until a later check succeeds. The row's queue status is not
                    ' changed here.
                    Case -1, 1
                        AddToLog(String.Format("Server is busy, adding file to offline cache for later upload."), False)
                        BackupOfflineFile(oUploadingRow("File"), oUploadingRow("Type"))
                        ChangeServerStatus(iServerStatus.Offline, False)
                        bRetry = False
                        btnVisit.Focus()
                        iErrors = 0
                        btnUploadManually.Enabled = True
                        FillAndUploadQueues(iSources.UploadQueue, False, False)
                        Exit Sub
                    ' The server rejected the dossier's origin; the row becomes Error and is not
                    ' backed up offline.
                    Case 3
                        AddToLog("Error: Dossier from unknown Server", False)
                        ChangeQueueStatus(oUploadingRow, iQueueStatus.Error, 0)
                        ChangeStatus(iStates.Errors)
                        bRetry = False
                        btnVisit.Focus()
                        iErrors = 0
                        btnUploadManually.Enabled = True
                        ChangeStatus(iStates.Errors)
                        FillAndUploadQueues(iSources.UploadQueue, True, False)
                        Exit Sub
                    ' The token was refused; the row becomes Error. The token comes from the
                    ' registry in GetURLByType.
                    Case 5
                        AddToLog("Error: Bad Token. Verify you are using the token you got from jalvaVex by visiting http://www.tokens.example/token.php", False)
                        ChangeQueueStatus(oUploadingRow, iQueueStatus.Error, 0)
                        ChangeStatus(iStates.Errors)
                        bRetry = False
                        btnVisit.Focus()
                        iErrors = 0
                        btnUploadManually.Enabled = True
                        ChangeStatus(iStates.Errors)
                        FillAndUploadQueues(iSources.UploadQueue, True, False)
                        Exit Sub
                    Case 6
                        ' For status 6, a file status of 2 marks the row NotFound and anything
                        ' else marks it Error. The reason is read from file/message and stays
                        ' "Unknown" when that node is missing.
                        Dim iFileStatus As Integer = -1

                        Try
                            iFileStatus = CInt(xmlDoc.SelectSingleNode("response/data/file/status").InnerText)
                        Catch ex As Exception

                        End Try
                        AddToLog(String.Format("Uploading {0}: {1} FAILED!", System.Enum.GetName(GetType(iQueueTypes), oUploadingRow("Type")), oUploadingRow("FileShort").ToString), False)

                        If iFileStatus = 2 Then
                            ChangeQueueStatus(oUploadingRow, iQueueStatus.NotFound, 0)
                        Else
                            ChangeQueueStatus(oUploadingRow, iQueueStatus.Error, 0)
                        End If

                        Dim sFileMessage As String = "Unknown"

                        Try
                            sFileMessage = xmlDoc.SelectSingleNode("response/data/file/message").InnerText
                        Catch ex As Exception

                        End Try

                        AddToLog("Error: Cannot upload faile, reason: " + sFileMessage, False)
                        ChangeStatus(iStates.Errors)
                        bRetry = False
                        btnVisit.Focus()
                        iErrors = 0
                        btnUploadManually.Enabled = True
                        ChangeStatus(iStates.Errors)
                        FillAndUploadQueues(iSources.UploadQueue, True, False)
                        Exit Sub
                    ' Any status not listed leaves the row's queue status as it is and continues
                    ' to the shared tail.
                    Case Else
                End Select
            Else
                ChangeQueueStatus(oUploadingRow, iQueueStatus.Pending, 0)
                AddToLog("Error: No ResponseField", True)
                AddToLog(String.Format("Server is unable to parse uploaded data (invalid response), adding file to offline cache for later try."), False)
                BackupOfflineFile(oUploadingRow("File"), oUploadingRow("Type"))
                ADUSleep(2000)
                Exit Sub
            End If
        End If

        ' The tail is reached only after status 0 or an unlisted status. Setting oLastCheck makes
        ' CheckServerStatus answer from the cached state for the next four minutes instead of
        ' making a new request.
        btnUploadManually.Enabled = True
        oLastCheck = DateTime.Now
        FillAndUploadQueues(iSources.UploadQueue, False, False)
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Builds {server}/upload_file/{kind}/{realm}/{user}/{token}/xml/ from the first active server
    ''' only. A trimmed token shorter than three characters becomes "0". For example, a Replay row
    ''' with server S, realm R, user U and token "ab" gives S/upload_file/replay/R/U/0/xml/. Types
    ''' that are not listed use "dossier".
    ''' </summary>
    Public Function GetURLByType(oFileRow As DataRow, sUsername As String, sRealm As String) As Uri
        Dim sURLFormat As String = "{0}/upload_file/{1}/{2}/{3}/{4}/xml/"
        Dim sToken = cRegistry.MyITGet("Token").Trim
        If sToken.Length < 3 Then
            sToken = "0"
        End If
        Dim oUriResult As Uri

        Select Case CInt(oFileRow("Type"))
            Case iQueueTypes.BattleResult
                oUriResult = New Uri(String.Format(sURLFormat, sActiveServer(0), "battleresult", sRealm, sUsername, sToken))
            Case iQueueTypes.Replay
                oUriResult = New Uri(String.Format(sURLFormat, sActiveServer(0), "replay", sRealm, sUsername, sToken))
            Case iQueueTypes.ATS
                oUriResult = New Uri(String.Format(sURLFormat, sActiveServer(0), "ats", sRealm, sUsername, sToken))
            Case Else
                oUriResult = New Uri(String.Format(sURLFormat, sActiveServer(0), "dossier", sRealm, sUsername, sToken))
        End Select

        Return oUriResult
    End Function

    ''' <summary>
    ''' Makes sure oSentFiles has its single MD5 column before any row is loaded. If either legacy
    ''' file exists, their hashed lines are merged with the queue file, every hash then in
    ''' oSentFiles is appended to UploadedQueue.txt, and both legacy files are deleted. Otherwise
    ''' only the queue file is read.
    ''' </summary>
    Public Sub ReadFileSent()
        If oSentFiles.Columns.Count = 0 Then
            oSentFiles.Columns.Add("MD5", System.Type.GetType("System.String"), "")
        End If

        If File.Exists(LocalCachePath + "\UploadedBattleResults.txt") Or File.Exists(LocalCachePath + "\UploadedReplays.txt") Then
            ReadSentFileToDB(LocalCachePath + "\UploadedQueue.txt", False)
            ReadSentFileToDB(LocalCachePath + "\UploadedBattleResults.txt", True)
            ReadSentFileToDB(LocalCachePath + "\UploadedReplays.txt", True)

            Dim oWriter As StreamWriter

            oWriter = New StreamWriter(LocalCachePath + "\UploadedQueue.txt", True)

            For Each oRow As DataRow In oSentFiles.Rows
                oWriter.WriteLine(oRow("MD5").ToString)
            Next
            oWriter.Close()

            Try
                DeleteFile(LocalCachePath + "\UploadedBattleResults.txt")
                DeleteFile(LocalCachePath + "\UploadedReplays.txt")
            Catch ex As Exception
                AddToLog("Error: " + ex.Message.ToString, True)
            End Try
        Else
            ReadSentFileToDB(LocalCachePath + "\UploadedQueue.txt", False)
        End If
    End Sub

    ''' <summary>
    ''' Archive files are read synchronously. Otherwise the read runs on a BackgroundWorker while
    ''' the UI pumps messages every 10 ms, so the call still returns only after reading ends. On
    ''' that path the worker always reads UploadedQueue.txt, whatever sFile is.
    ''' </summary>
    Public Sub ReadSentFileToDB(sFile As String, bArchive As Boolean)
        If bArchive = True Then
            DoReadSentFile(sFile, bArchive)
        Else
            Dim oBW As BackgroundWorker
            oBW = New BackgroundWorker

            AddHandler oBW.DoWork, AddressOf oBW_DoWork

            oBW.WorkerReportsProgress = False
            oBW.WorkerSupportsCancellation = True

            oBW.RunWorkerAsync()

            While oBW.IsBusy
                Thread.Sleep(10)
                Application.DoEvents()
            End While
        End If
    End Sub

    Private Sub oBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Call DoReadSentFile(LocalCachePath + "\UploadedQueue.txt", False)
    End Sub

    ''' <summary>
    ''' A missing file adds nothing, and blank lines are skipped. Archive lines hold values that are
    ''' hashed with md5 before storing, while queue lines are already hashes. LoadDataRow with True
    ''' commits each row at once.
    ''' </summary>
    Public Sub DoReadSentFile(sFile As String, bArchive As Boolean)
        If File.Exists(sFile) Then
            Dim reader As StreamReader = New StreamReader(sFile, System.Text.Encoding.Default)
            Dim sMD5 As String
            While Not reader.EndOfStream
                sMD5 = reader.ReadLine.Trim
                If sMD5.Length = 0 Then Continue While
                If bArchive Then
                    sMD5 = md5(sMD5)
                End If
                ' Stored hashes are upper case, so HasFileBeenSent matches only upper-case
                ' input.
                sMD5 = sMD5.ToUpper
                oSentFiles.LoadDataRow(New Object() {sMD5}, True)
            End While
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' ConvertSpeedToKBs supplies the speed pair, and the estimate is the file length divided by
    ''' the first value. For example, a 600,000-byte file at 5,000 gives 120, which logs an estimate
    ''' (over 10) but no warning, because the warning needs more than 120.
    ''' </summary>
    Public Function getSpeed(oFile As FileInfo) As Integer()
        Dim iSpeed() As Integer = ConvertSpeedToKBs(GetThrottleSpeed)

        Dim iSleep As Integer = Math.Round(oFile.Length / iSpeed(0))

        AddToLog("Speed: " & iSpeed(0), True)
        If iSleep > 10 Then
            AddToLog("Estimated upload time: " + FormatNumber(iSleep, 0) + " seconds", False)
        End If
        If iSleep > 120 Then
            AddToLog("Notice: File is too large for the selected Network Speed and can fail. Please set ""Throttle Network Speed"" to a higher speed", False)
        End If
        Return New Integer() {iSpeed(0), iSpeed(1)}
    End Function

    ''' <summary>
    ''' Returns True when at least one row in oSentFiles matches the hash through the DataTable
    ''' filter expression.
    ''' </summary>
    Public Function HasFileBeenSent(sMD5 As String) As Boolean
        If oSentFiles.Select("MD5='" + sMD5 + "'").Length > 0 Then
            HasFileBeenSent = True
        Else
            HasFileBeenSent = False
        End If
    End Function

    ''' <summary>
    ''' A failure to create the cache directory is only written to the console, and the file write
    ''' is still attempted. The hash is always appended to the file but added to oSentFiles only if
    ''' it is absent, so the file can hold duplicates while the table does not. This method does not
    ''' upper-case the hash.
    ''' </summary>
    Public Sub AddToCache(sMD5 As String)
        If Not Directory.Exists(LocalCachePath) Then
            Try
                CreateDirectoryStructure(LocalCachePath)
            Catch ex As Exception
                Console.WriteLine("Error: " + ex.Message.ToString)
            End Try
        End If
        Try
            Dim oWriter As StreamWriter

            oWriter = New StreamWriter(LocalCachePath + "\UploadedQueue.txt", True)
            oWriter.WriteLine(sMD5)
            oWriter.Close()

            If Not oSentFiles.Select("MD5='" + sMD5 + "'").Length > 0 Then
                oSentFiles.LoadDataRow(New Object() {sMD5}, True)
            End If
        Catch ex As Exception
            AddToLog("Error: " + ex.Message.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets iOnline and updates the server label and the Offline, Configuration and Upload buttons
    ''' to match. Checking disables those three buttons until a result arrives. A value not listed
    ''' is only logged and refreshes the form.
    ''' </summary>
    Public Sub ChangeServerStatus(iStatus As Integer, bSilent As Boolean)
        AddToLog("DEBUG CHANGE SERVER STATUS TO " + System.Enum.GetName(GetType(iServerStatus), iStatus), True)
        Select Case iStatus
            Case iServerStatus.Offline
                If Not bSilent Then
                    AddToLog(String.Format("Offline: ADU is now working in offline mode. (Reason: {0})", sLastOfflineMessage), False)
                End If
                ' Offline records Online as the previous state.
                iOnlinePrev = iServerStatus.Online
                Application.DoEvents()
                btnOffline.Text = "Go Online"
                btnOffline.Image = My.Resources.nav_plain_green_32
                btnOffline.Enabled = True
                lblServerStatus.Image = My.Resources.nav_plain_red_16
                lblServerStatus.Text = "OFFLINE"
                iOnline = iServerStatus.Offline
                btnConfiguration.Enabled = True
                btnUploadManually.Enabled = True
            Case iServerStatus.Online
                If Not bSilent Then
                    AddToLog("Online: ADU is now working online.", False)
                End If
                ' Offline is recorded as the previous state. FillAndUploadQueues is called before
                ' iOnline becomes Online, so anything it reads still sees the earlier state.
                iOnlinePrev = iServerStatus.Offline
                FillAndUploadQueues(iSources.ServerCheck, False, False)
                btnOffline.Text = "Go Offline"
                btnOffline.Image = My.Resources.nav_plain_red_32
                btnOffline.Enabled = True
                lblServerStatus.Image = My.Resources.nav_plain_green_16
                lblServerStatus.Text = "ONLINE"
                iOnline = iServerStatus.Online
                btnConfiguration.Enabled = True
                btnUploadManually.Enabled = True
            Case iServerStatus.Checking
                lblServerStatus.Image = My.Resources.nav_plain_yellow_16
                lblServerStatus.Text = "Checking...."
                iOnline = iServerStatus.Checking
                btnOffline.Text = "Checking..."
                btnOffline.Image = My.Resources.nav_plain_yellow_32
                btnOffline.Enabled = False
                btnConfiguration.Enabled = False
                btnUploadManually.Enabled = False
            Case iServerStatus.OfflineByUser
                ' The notice is suppressed when the previous state was already OfflineByUser. This
                ' case does not update iOnlinePrev.
                If iOnlinePrev <> iServerStatus.OfflineByUser AndAlso Not bSilent Then
                    AddToLog("Offline: ADU is now working in offline mode set by user.", False)
                End If
                btnOffline.Text = "Go Online"
                btnOffline.Image = My.Resources.nav_plain_green_32
                btnOffline.Enabled = True
                lblServerStatus.Image = My.Resources.nav_plain_red_16
                lblServerStatus.Text = "OFFLINE (by User)"
                iOnline = iServerStatus.OfflineByUser
                btnConfiguration.Enabled = True
                btnUploadManually.Enabled = True
        End Select
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Handles the asynchronous check started by CheckServerStatus. A transport error replaces the
    ''' result text with the error message, and only a body containing &lt;response&gt; is parsed.
    ''' Status 0 switches to Online. Anything else switches to Offline, with the server's message
    ''' when one is present and "Server is offline" otherwise.
    ''' </summary>
    Public Sub oWebClientCHECK_DownloadStringCompleted(sender As Object, e As DownloadStringCompletedEventArgs) Handles oWebClientCHECK.DownloadStringCompleted
        sLastOfflineMessage = "Server is offline"
        Dim sResult As String = "BUSY"
        If e.Error IsNot Nothing Then
            sResult = e.Error.Message.ToString
        Else
            sResult = e.Result
        End If

        Dim sXmlError As String = String.Empty
        Dim xmlDoc As New XmlDocument()
        If sResult.Contains("<response>") Then
            xmlDoc.XmlResolver = Nothing
            Console.WriteLine(sResult)
            Try
                xmlDoc.LoadXml(sResult)
            Catch ex As Exception
                sXmlError = ex.Message
            End Try
        End If

        Dim iResponseStatus As Integer = -1
        Try
            ' If nothing was parsed, the empty document has no status node and the status stays
            ' -1, which counts as offline.
            iResponseStatus = CInt(xmlDoc.SelectSingleNode("response/status").InnerText)
        Catch ex As Exception

        End Try

        If iResponseStatus = 0 Then
            sLastOfflineMessage = String.Empty
            ChangeServerStatus(iServerStatus.Online, False)
        Else
            Try
                sLastOfflineMessage = xmlDoc.SelectSingleNode("response/message").InnerText
            Catch ex As Exception

            End Try
            ChangeServerStatus(iServerStatus.Offline, False)
            If sXmlError.Trim.Length > 0 Then
                AddToLog("Error: " + sResult + " " + sXmlError + " " + sLastOfflineMessage, True)
            End If

            ' A new Windows Forms timer calls oTimer_Tick after 300000 ms (five minutes) to check
            ' the server again.
            oTimer = Nothing
            oTimer = New System.Windows.Forms.Timer
            AddHandler oTimer.Tick, AddressOf oTimer_Tick
            oTimer.Interval = 300000
            oTimer.Enabled = True
            oTimer.Start()
        End If
        ' Clearing this flag releases the wait loop in CheckServerStatus; without it that loop
        ' would never end.
        bChecking = False
    End Sub

    ''' <summary>
    ''' Returns False without a request while offline (either offline state). Any network, parse or status failure
    ''' also yields False.
    ''' </summary>
    Public Function isServerOnline() As Boolean
        If iOnline = iServerStatus.Offline Then
            Return False
        ElseIf iOnline = iServerStatus.OfflineByUser Then
            Return False
        Else
            ' The request is synchronous and blocks the UI thread. Unlike CheckServerStatus, it
            ' changes neither iOnline nor oLastCheck. A body without <response> leaves the
            ' document empty, so the status lookup throws and the function returns False.
            oWebClientCHECK = New ADUWebClient()
            Dim oUri As Uri = New Uri("http://status.example:82/upload_check/xml/")
            Dim xmlDoc As New XmlDocument()
            Try
                Dim sResult As String = oWebClientCHECK.DownloadString(oUri)
                If sResult.Contains("<response>") Then
                    xmlDoc.XmlResolver = Nothing
                    Console.WriteLine(sResult)
                    Try
                        xmlDoc.LoadXml(sResult)
                    Catch ex As Exception
                        Return False
                    End Try
                End If

                Dim iResponseStatus As Integer = -1
                Try
                    iResponseStatus = CInt(xmlDoc.SelectSingleNode("response/status").InnerText)
                Catch ex As Exception
                    Return False
                End Try

                If iResponseStatus = 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' OfflineByUser answers False without any request. Online stops the retry timer and answers
    ''' True. Offline or Checking either reuse a recent result or run a new check and wait for it.
    ''' </summary>
    Public Function CheckServerStatus() As Boolean
        If iOnline = iServerStatus.OfflineByUser Then
            Return False
        ElseIf iOnline = iServerStatus.Online Then
            If oTimer IsNot Nothing Then oTimer.Stop()
            Return True
        Else
            ' A check within the last four minutes is not repeated and the cached state answers
            ' instead. Checking counts as online.
            If oLastCheck > DateTime.Now.AddMinutes(-4) Then
                Return iOnline <> iServerStatus.Offline
            Else
                ' The state before the check is saved. The label then shows Checking, and the
                ' retry timer is stopped so it cannot start a second check while this one runs.
                iOnlinePrev = iOnline
                ChangeServerStatus(iServerStatus.Checking, False)
                If oTimer IsNot Nothing Then oTimer.Stop()

                oWebClientCHECK = New ADUWebClient()
                Dim oUri As Uri = New Uri("http://status.example:82/upload_check/xml/")
                Try
                    oWebClientCHECK.DownloadStringAsync(oUri)
                    ' oLastCheck and bChecking are set only if the request started, so a failed
                    ' start does not hold off the next check.
                    oLastCheck = DateTime.Now
                    bChecking = True
                Catch ex As Exception
                    AddToLog("Error: " + ex.Message.ToString, False)
                End Try

                ' Busy-waits without sleeping until oWebClientCHECK_DownloadStringCompleted clears
                ' bChecking. If DownloadStringAsync threw, the flag stays False and the loop is
                ' skipped.
                While bChecking
                    Application.DoEvents()
                End While
                ' After the handler runs, iOnline is Online or Offline, so this returns True only
                ' for a successful check.
                Return iOnline <> iServerStatus.Offline
            End If
        End If
    End Function

    ''' <summary>
    ''' Does nothing while the user has chosen offline mode; otherwise CheckServerStatus applies its
    ''' own four-minute guard.
    ''' </summary>
    Public Sub oTimer_Tick()
        If Not iOnline = iServerStatus.OfflineByUser Then
            AddToLog("Verifying Server status", False)
            CheckServerStatus()
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the directory already exists or was created. It returns False, with a log
    ''' entry, only if creating it throws.
    ''' </summary>
    Public Function CreateOfflineDirectory(sBackupDirectory As String) As Boolean
        If Not Directory.Exists(sBackupDirectory) Then
            AddToLog("DEBUG CREATE OFFLINE BACKUP DIRECTORY " + sBackupDirectory, True)
            Try
                CreateDirectoryStructure(sBackupDirectory)
            Catch ex As Exception
                AddToLog("Error: Cannot create Offline Backup: " & ex.Message.ToString, False)
                Return False
            End Try
        End If
        Return True
    End Function

End Class
