' Finds the game folder from a cached value, the registry or a folder dialog, and checks it by
' looking for WorldOfTanks.exe inside. It also declares the enums for server state, results,
' sources, states, queue status and queue types; several of these give two names to the same
' value.
Imports System.IO
Partial Public Class ActiveDossierUploader
	Inherits System.Windows.Forms.Form

	Public Function GetWoTRoot(Optional bReset As Boolean = False) As String
		' The cached sWoTRoot wins unless bReset forces the lookup; a reset skips the registry
		' checks and goes straight to the dialog.
		If Not bReset AndAlso sWoTRoot.Trim.Length > 0 Then Return sWoTRoot

		Dim sDefault As String = "C:\Games\World_of_Tanks"
		Dim sCurrentSet As String = cRegistry.MyITGet("WoTRoot").Trim
		If Not bReset Then
			If sCurrentSet.Length = 0 Or sCurrentSet = "none" Or sCurrentSet = "0" Then sCurrentSet = sDefault
			If HasWorldOfTanksEXE(sCurrentSet) Then Return sCurrentSet
			' bAskedForWoTRoot limits the prompt to once per session; after that, the stored or
			' default path is returned even when the executable is missing.
			If bAskedForWoTRoot Then Return sCurrentSet
		End If

		Dim objFolderBrowser As New FolderBrowserDialog
		objFolderBrowser.SelectedPath = sCurrentSet
		objFolderBrowser.Description = "Please select your WoT Directory, where you have installed WoT."
		objFolderBrowser.ShowNewFolderButton = False
		bAskedForWoTRoot = True
		' Cancelling the dialog, or choosing a folder without the executable, saves and returns
		' the default path. None of the branches updates sWoTRoot.
		If Not objFolderBrowser.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			Call cRegistry.MyITSet("WoTRoot", sDefault)
			objFolderBrowser.Dispose()
			Return sDefault
		End If

		If Not HasWorldOfTanksEXE(objFolderBrowser.SelectedPath) Then
			MsgBox(String.Format("Cannot Find WorldOfTanks.exe!"), MsgBoxStyle.Critical, "WorldOfTanks.exe")
			Call cRegistry.MyITSet("WoTRoot", sDefault)
			objFolderBrowser.Dispose()
			Return sDefault
		Else
			Call cRegistry.MyITSet("WoTRoot", objFolderBrowser.SelectedPath)
			objFolderBrowser.Dispose()
			Return objFolderBrowser.SelectedPath
		End If
	End Function

	Function HasWorldOfTanksEXE(sPath) As Boolean
		If File.Exists(String.Format("{0}\WorldOfTanks.exe", sPath)) Then Return True
		Return False
	End Function

	#Region "Enums"

	Enum iServerStatus
		Offline = 0
		Online = 1
		Checking = 2
		OfflineByUser = 3
	End Enum

	Enum iResultCodes
		Unknown = 0
		Success = 1
		ErrorConnection = 2
		ErrorFile = 3
	End Enum

	Enum iSources
		Dossier = 1
		DossierFSW = 2
		BattleResult = 3
		Replay = 4
		ReplayManually = 5
		Configuration = 6
		Startup = 7
		Manually = 8
		ServerCheck = 9
		Timer = 10
		UploadQueue = 11
	End Enum

	Enum iStates
		Ok = 1
		Uploading = 2
		Errors = 3
		Monitoring = 4
		Critical = 5
		''' <summary>
		''' These names alias the first set by value: GREEN equals Ok, YELLOW equals Uploading, RED
		''' equals Errors, and so on.
		''' </summary>
		GREEN = 1
		YELLOW = 2
		RED = 3
		DOSSIER = 4
		STOPPED = 5
	End Enum

	Enum iQueueStatus
		Pending = 0
		Uploading = 1
		Success = 2
		Retry = 3
		Failed = 4		' Failed
		Corrupt = 5		' Done with Error
		''' <summary>
		''' Queued, Uploaded, Error and NotFound share values with Pending, Success, Retry and
		''' Corrupt, so turning a value back into a name may give either one.
		''' </summary>
		Queued = 0
		Uploaded = 2
		[Error] = 3
		NotFound = 5
		Automatic = 6
	End Enum

	Enum iQueueTypes
		' Do not change!
		Dossier = 1
		BattleResult = 2
		Replay = 3
		ATS = 4
		ReplayWoWS = 5
		Log_File = 6
	End Enum
#End Region

End Class
