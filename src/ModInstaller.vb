''' <summary>
''' Keeps an in-memory table of mod files read from a cached mods.xml and uses it to install,
''' uninstall, check and version-compare mods under the game root's res_mods folder. Every public
''' operation first calls InitModDB, which reloads the table only when it has no columns yet or a
''' reload is requested. Rows are selected by mod name and by each entry of
''' ActiveDossierUploader.sWoTVersions, and each row maps to root\res_mods\WoTVersion\Path\Filename.
''' IsInsideFolder must place that path under res_mods before a file is checked, deleted or
''' downloaded. Per-mod version and install flags are kept in the registry through cRegistry, and
''' one shared instance is reached through GI.
''' </summary>
Public Class ModInstaller
    Private Shared syncRoot As Object = New Object
    Private Shared oInstance As ModInstaller
    ''' <summary>
    ''' XMLToDB replaces this table as a whole, and an empty column set is what marks it as not yet
    ''' loaded.
    ''' </summary>
    Private oModTable As New DataTable

    Public Sub InitModDB(ByVal bClear As Boolean)

        ' Or evaluates both sides, so either condition triggers a full reload. Because XMLToDB
        ' adds the columns before it looks for the file, a missing mods.xml leaves a table with
        ' columns and no rows, and that table is not reloaded again unless bClear is passed.
        If oModTable.Columns.Count = 0 Or bClear Then
            XMLToDB(ActiveDossierUploader.LocalCachePath & "\mods.xml")
        End If

    End Sub

    Public Sub XMLToDB(ByVal sXML As String)

        ActiveDossierUploader.AddToLog("Initializing mods.xml ", True)

        Dim oXMLDoc = New System.Xml.XmlDocument

        oModTable = Nothing
        ' A fresh table is built on each call, so rows from an earlier load are dropped rather
        ' than merged.
        oModTable = New DataTable

        ' The column order here must match the object array passed to LoadDataRow below.
        ' DeleteOnUninstall is an integer column, so filters such as DeleteOnUninstall=1 compare
        ' numerically.
        oModTable.Columns.Add("Name", System.Type.GetType("System.String"))
        oModTable.Columns.Add("Version", System.Type.GetType("System.String"))
        oModTable.Columns.Add("WoTVersion", System.Type.GetType("System.String"))
        oModTable.Columns.Add("Filename", System.Type.GetType("System.String"))
        oModTable.Columns.Add("Path", System.Type.GetType("System.String"))
        oModTable.Columns.Add("DeleteOnUninstall", System.Type.GetType("System.Int32"))

        ' If the file is missing or cannot be parsed, the method returns with the columns defined
        ' but no rows, so every later Select finds nothing.
        If Not System.IO.File.Exists(sXML) Then
            ActiveDossierUploader.AddToLog("Cannot find mods.xml ", True)
            Exit Sub
        End If

        ' Setting the resolver to Nothing stops Load from fetching external DTDs or entities.
        oXMLDoc.XmlResolver = Nothing
        Try
            oXMLDoc.Load(sXML)
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Error: Processing mods.xml " & ex.Message.ToString, True)
            Exit Sub
        End Try

        'set to the child node.
        For Each oModNode As System.Xml.XmlNode In oXMLDoc.DocumentElement.ChildNodes
            ' Each child of the root element is one mod, and Name and Version must be present on
            ' every mod node.
            Dim sModName As String = oModNode.Attributes.GetNamedItem("Name").Value.ToString
            Dim sModVersion As String = oModNode.Attributes.GetNamedItem("Version").Value.ToString

            For Each oModFilesNode As System.Xml.XmlNode In oModNode.ChildNodes
                ' Children named Files_ plus a suffix group files per game version, and the suffix
                ' becomes the WoTVersion value. For example, a node named Files_1.0 yields
                ' WoTVersion 1.0.
                If oModFilesNode.Name.StartsWith("Files_") Then
                    Dim sWoTVersion As String = oModFilesNode.Name.Replace("Files_", String.Empty)
                    ' Every file node needs Name, TargetPath and DeleteOnUninstall attributes, and
                    ' DeleteOnUninstall must convert with CInt. LoadDataRow with True appends each
                    ' row as accepted, and since the table has no primary key, duplicate files
                    ' become separate rows.
                    For Each oModFileNode As System.Xml.XmlNode In oModFilesNode.ChildNodes
                        '          <File Name="momo_menue.dds" TargetPath="gui\maps" DeleteOnUninstall="True"/>
                        oModTable.LoadDataRow(New Object() {sModName, sModVersion, sWoTVersion, oModFileNode.Attributes.GetNamedItem("Name").Value.ToString, oModFileNode.Attributes.GetNamedItem("TargetPath").Value.ToString, CInt(oModFileNode.Attributes.GetNamedItem("DeleteOnUninstall").Value)}, True)
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Compares the version stored in the registry under Version_ plus the mod name with the
    ''' Version of the first table row for that mod. It returns a notice only when the mod is in the
    ''' table and the two differ. For example, stored 1.2 against table 1.3 gives a notice for v1.3.
    ''' A mod never installed reads back as 0, so it also gets a notice.
    ''' </summary>
    Public Function GetNewVersionString(ByVal sMod As Object) As String

        Me.InitModDB(False)

        Dim sMyVersion As String = cRegistry.MyITGet("Version_" & sMod)

        ActiveDossierUploader.AddToLog(String.Format("Checking for new Version for {0} (v{1})", sMod, sMyVersion), True)

        ' Only the first matching row is used. Rows loaded from one mod node all carry that node's
        ' Version.
        Dim aRows As DataRow() = oModTable.Select("Name='" & sMod & "'")

        If aRows.Length = 0 Then
            Return String.Empty
        End If
        If Not (sMyVersion = aRows(0)("Version").ToString) Then
            Return String.Format("Important: There is a new version of {0} (v{1}) available.", sMod, aRows(0)("Version"))
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Refuses to run unless the uploader is online. It then downloads every row for the mod across
    ''' each known game version and sums the 1 that DownloadAndInstallFile returns for each failed
    ''' file.
    ''' </summary>
    Public Sub InstallMod(ByVal sMod As String)

        If ActiveDossierUploader.iOnline <> ActiveDossierUploader.iServerStatus.Online Then
            ActiveDossierUploader.AddToLog("Installing Mod is only possible while ADU is Online.", False)
            Exit Sub
        End If

        Me.InitModDB(False)
        ' This loop only logs the first matching row's version and then exits. No file is
        ' installed here.
        For Each oModRow As DataRow In oModTable.Select("Name='" & sMod & "'")
            ActiveDossierUploader.AddToLog(String.Format("Installing Mod {0} v{1} into {2}", sMod, oModRow("Version"), ActiveDossierUploader.GetWoTRoot(False)), False)
            Exit For
        Next

        Dim iError As Integer = 0
        Dim sModVersion As String = String.Empty

        ' sModVersion ends up as the Version of the last row processed, and it stays empty if no
        ' row matched.
        For Each sWoTVersion As String In ActiveDossierUploader.sWoTVersions
            Dim aRows As DataRow() = oModTable.Select("Name='" & sMod & "' AND WoTVersion='" & sWoTVersion & "'")
            For Each oRow As DataRow In aRows
                ActiveDossierUploader.AddToLog("Installing File " & oRow("Filename").ToString, True)
                sModVersion = oRow("Version").ToString
                iError += DownloadAndInstallFile(oRow)
            Next
        Next

        If iError > 0 Then
            MsgBox(String.Format("Unable to install {0}", sMod), MsgBoxStyle.Critical, sMod)
            ActiveDossierUploader.PrintAdminPrivileges()
        Else
            ActiveDossierUploader.AddToLog("Installing Mod " & sMod & " was a success.", False)
        End If

        ' Both registry values are written whether or not errors occurred, so a partial install
        ' still records Mod_=1 and the version.
        cRegistry.MyITSet("Mod_" & sMod, "1")
        cRegistry.MyITSet("Version_" & sMod, sModVersion)

    End Sub

    ''' <summary>
    ''' Deletes only the rows flagged DeleteOnUninstall=1 for each known game version, then stores 0
    ''' as the version. The result of DeleteModFile is not checked, and success is logged
    ''' unconditionally.
    ''' </summary>
    Public Sub UninstallMod(ByVal sMod As String)

        ActiveDossierUploader.AddToLog(String.Format("Uninstalling Mod {0} from {1}", sMod, ActiveDossierUploader.GetWoTRoot(False)), False)
        Me.InitModDB(False)

        For Each sWoTVersion As String In ActiveDossierUploader.sWoTVersions
            Dim aRows As DataRow() = oModTable.Select("Name='" & sMod & "' AND WoTVersion='" & sWoTVersion & "' AND DeleteOnUninstall=1")
            For Each oRow As DataRow In aRows
                DeleteModFile(oRow)
            Next
        Next

        ' Storing 0 makes GetModStatus report the mod as not installed, because its check needs a
        ' stored version longer than one character.
        cRegistry.MyITSet("Version_" & sMod, "0")
        ActiveDossierUploader.AddToLog("Uninstalling Mod " & sMod & " was a success.", False)

    End Sub

    Public Function GetModStatus(ByVal sMod As String) As Boolean

        Me.InitModDB(False)

        ' A trimmed stored version of length 0 or 1 counts as not installed. For example, 1.0
        ' passes, while 5 or the 0 written on uninstall does not.
        If Not cRegistry.MyITGet("Version_" & sMod).Trim.Length > 1 Then
            Return False
        End If

        Dim sMessage As String = String.Empty
        Dim bStatus As Boolean = False

        ' Game versions whose res_mods subfolder does not exist are skipped. If none exists,
        ' bStatus stays False.
        For Each sWoTVersion As String In ActiveDossierUploader.sWoTVersions
            If Not System.IO.Directory.Exists(String.Format("{0}\res_mods\{1}", ActiveDossierUploader.GetWoTRoot(False), sWoTVersion)) Then
                Continue For
            End If
            Dim iInstalled As Integer = 0
            Dim aRows As DataRow() = oModTable.Select("Name='" & sMod & "' AND WoTVersion='" & sWoTVersion & "'")
            For Each oRow As DataRow In aRows
                iInstalled += CheckModFile(oRow)
            Next
            ' A version with no rows compares 0 = 0 and counts as installed. The first version
            ' with a missing file sets False and stops the loop.
            If iInstalled = oModTable.Select("Name='" & sMod & "' AND WoTVersion='" & sWoTVersion & "'").Length Then
                bStatus = True
            Else
                bStatus = False
                Exit For
            End If
        Next
        ActiveDossierUploader.AddToLog(" ModStatus " & sMod & ": " & bStatus, True)
        Return bStatus

    End Function
    ''' <summary>
    ''' GetFullPath resolves .. segments, and the base gets a trailing separator so that a sibling
    ''' such as res_mods2 does not match. For example, res_mods\..\x.dll resolves to the root and
    ''' returns False. The comparison ignores case, and any path error returns False.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal sBase As String, ByVal sTarget As String) As Boolean

        Try
            Dim sFullBase As String = System.IO.Path.GetFullPath(sBase).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim sFullTarget As String = System.IO.Path.GetFullPath(sTarget)
            Return sFullTarget.StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 when the row's file exists inside res_mods and 0 otherwise, so GetModStatus can
    ''' count present files by summing.
    ''' </summary>
    Public Function CheckModFile(ByVal oRow As DataRow) As Integer

        Dim sWoTBase As String = ActiveDossierUploader.GetWoTRoot(False)
        Dim sTarget As String = String.Format("{0}\res_mods\{1}\{2}\{3}", sWoTBase, oRow("WoTVersion").ToString, oRow("Path").ToString, oRow("Filename").ToString)

        If Not IsInsideFolder(sWoTBase & "\res_mods", sTarget) Then
            Return 0
        End If

        If System.IO.File.Exists(sTarget) Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Deletes the row's target file only after the res_mods containment check. It returns 0 on
    ''' every path.
    ''' </summary>
    Public Function DeleteModFile(ByVal oRow As DataRow) As Integer

        Dim sWoTBase As String = ActiveDossierUploader.GetWoTRoot(False)
        Dim sTarget As String = String.Format("{0}\res_mods\{1}\{2}\{3}", sWoTBase, oRow("WoTVersion").ToString, oRow("Path").ToString, oRow("Filename").ToString)

        If Not IsInsideFolder(sWoTBase & "\res_mods", sTarget) Then
            ActiveDossierUploader.AddToLog("Invalid target path: " & sTarget, True)
            Return 0
        End If

        ActiveDossierUploader.DeleteFile(sTarget)

        Return 0

    End Function

    ''' <summary>
    ''' Returns 0 on success, and also when an existing file flagged 0 is kept. It returns 1 for a
    ''' bad path or a failed download, so InstallMod can sum errors.
    ''' </summary>
    Public Function DownloadAndInstallFile(ByVal oRow As DataRow) As Integer

        Dim sWoTBase As String = ActiveDossierUploader.GetWoTRoot(False)

        ' The source URL uses the lowercased mod name and the Filename, for example
        ' sWebServer/mymod/1.0/a.dds, while the target uses the row's Path under res_mods.
        Dim sSource As String = String.Format("{0}/{1}/{2}/{3}", ActiveDossierUploader.sWebServer, oRow("Name").ToString.ToLower, oRow("WoTVersion").ToString, oRow("Filename").ToString)
        Dim sTarget As String = String.Format("{0}\res_mods\{1}\{2}\{3}", sWoTBase, oRow("WoTVersion").ToString, oRow("Path").ToString, oRow("Filename").ToString)
        Dim sPath As String = String.Format("{0}\res_mods\{1}\{2}", sWoTBase, oRow("WoTVersion").ToString, oRow("Path").ToString)

        ActiveDossierUploader.AddToLog("Downloading " & sSource & " Target: " & sTarget, True)

        ' Both the file and its folder are checked, because CreateDirectoryStructure runs on the
        ' folder next.
        If Not IsInsideFolder(sWoTBase & "\res_mods", sTarget) OrElse Not IsInsideFolder(sWoTBase & "\res_mods", sPath) Then
            ActiveDossierUploader.AddToLog("Invalid target path: " & sTarget, True)
            Return 1
        End If

        ' Does the target path exist?
        If Not (System.IO.Directory.Exists(sPath)) Then
            ActiveDossierUploader.CreateDirectoryStructure(sPath)
        End If

        ' When the file already exists, flag 1 removes it before the download. Flag 0 keeps it and
        ' returns 0, so keeping the file is not counted as an error.
        If IsNumeric(oRow("DeleteOnUninstall")) Then
            If CInt(oRow("DeleteOnUninstall")) = 1 And System.IO.File.Exists(sTarget) Then
                ActiveDossierUploader.AddToLog("File exists and can be safe deleted: " & sSource, True)
                ActiveDossierUploader.DeleteFile(sTarget)
            End If
            If CInt(oRow("DeleteOnUninstall")) = 0 And System.IO.File.Exists(sTarget) Then
                ActiveDossierUploader.AddToLog("Overwriting file not allowed: " & sSource, True)
                Return 0
            End If
        End If

        If Not DownloadFile(sSource, sTarget) Then
            ActiveDossierUploader.AddToLog("Cannot download file: " & sSource, True)
            Return 1
        End If

        If Not (System.IO.File.Exists(sTarget)) Then
            ActiveDossierUploader.AddToLog("Cannot find file: " & sTarget, True)
            Return 1
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Returns True only when the URI parses, the download raises no exception and the target file
    ''' exists afterwards. The client is disposed in every outcome, and an
    ''' UnauthorizedAccessException adds a log line about admin rights.
    ''' </summary>
    Public Function DownloadFile(ByVal sSource As String, ByVal sTarget As String) As Boolean

        Dim clsDL As New ADUWebClient
        Dim sourceURI As Uri = Nothing

        Try
            sourceURI = New Uri(sSource)
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Error: " & ex.Message.ToString, False)
            Return False
        End Try

        Try
            clsDL.DownloadFile(sourceURI, sTarget)
            ' DoEvents lets the form handle pending messages after the blocking download.
            System.Windows.Forms.Application.DoEvents()
        Catch TEX As System.UnauthorizedAccessException
            ActiveDossierUploader.AddToLog("Error: " & TEX.Message.ToString, False)
            ActiveDossierUploader.AddToLog("Error: Please start ADU with temporary Admin privilegs", False)
            Return False
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Error: " & ex.Message.ToString, False)
            Return False
        Finally
            clsDL.Dispose()
        End Try

        If System.IO.File.Exists(sTarget) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Creates the shared instance on first access under syncRoot. All callers then share one
    ''' oModTable.
    ''' </summary>
    Public Shared ReadOnly Property GI() As ModInstaller
        Get
            If (oInstance Is Nothing) Then
                SyncLock syncRoot
                    oInstance = New ModInstaller()
                End SyncLock
            End If
            Return oInstance
        End Get
    End Property
End Class
