' Helper members of the uploader form that fill the upload queue and start uploads, keep the queue
' timer running, and write queue tables and file checks to the log. They also toggle the BRR and
' ATS mods and handle the queue grid's context menu for re-ranking and removing entries. The queue
' methods share form state, mainly oTableQueue, iOnline, bFill and oTimerADU.
Imports System.IO

Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iSource and bError only feed the debug log lines. The queue is always filled first, then the
    ''' timer is ensured, then an upload runs only if the server state allows it.
    ''' </summary>
    Public Sub FillAndUploadQueues(ByVal iSource As Integer, ByVal bError As Boolean, ByVal bOverride As Boolean)
        AddToLog("DEBUG FILL AND UPLOAD START >>>>>>>>>>>> ", True)
        AddToLog("DEBUG FILL AND UPLOAD " & [Enum].GetName(GetType(iSources), iSource) & " " & bError, True)

        lblLastCheck.Text = DateTime.Now

        ' bFill stays True for the whole fill-and-upload pass and is cleared only at the end of
        ' this method.
        bFill = True
        FillQueues()
        ' The timer is rebuilt when it was never created or has been stopped, so every pass leaves
        ' a running timer behind.
        If oTimerADU Is Nothing Then
            ResetTimerADU()
        Else
            If Not oTimerADU.Enabled Then
                ResetTimerADU()
            End If
        End If


        If iOnline = iServerStatus.Online Then
            UploadFromQueue()
        End If

        ' The two upload conditions cannot both hold, because iOnline has one value. At most one
        ' UploadFromQueue call runs per pass, and bOverride only matters when the user went
        ' offline.
        If bOverride = True And iOnline = iServerStatus.OfflineByUser Then
            UploadFromQueue()
        End If
        bFill = False
        AddToLog("DEBUG FILL AND UPLOAD " & [Enum].GetName(GetType(iSources), iSource) & " " & bError, True)
        AddToLog("DEBUG FILL AND UPLOAD DONE <<<<<<<<<<<< ", True)
    End Sub

    Private Sub btnUpdateADU_Click(sender As Object, e As EventArgs) Handles btnUpdateADU.Click
        ReplaceADU()
    End Sub

    ''' <summary>
    ''' Sleeps in 250 ms slices and pumps messages between them so the form stays responsive.
    ''' HandleCancel is checked after each slice. For iMS = 1000, the count runs 250, 500, 750,
    ''' 1000, 1250, so it sleeps five slices (1250 ms). For iMS = 0, it still sleeps one slice.
    ''' </summary>
    Public Sub ADUSleep(iMS As Integer)
        AddToLog("ADU Sleep " & iMS, True)
        Dim iCount As Integer
        iCount = 0
        Do
            iCount += 250
            Threading.Thread.Sleep(250)
            Application.DoEvents()
        Loop While Not HandleCancel() AndAlso iCount <= iMS
    End Sub

    Public Sub PrintTable(oTable As DataTable, bVisible As Boolean)
        'Lets print the Table
        If oTable.Rows.Count = 0 Then
            AddToLog("Queue Table is empty", bVisible)
            Exit Sub
        End If


        Dim oCopyTable As DataTable
        ' Rows are read from a copy, and the original is only used for its column list.
        oCopyTable = oTable.Copy
        'Lets print the Headers

        Dim sRow As String
        sRow = String.Empty
        For Each col As DataColumn In oCopyTable.Columns
            ' Each line joins values with " # ". The header line uses column captions in the same
            ' order as the values below.
            sRow = sRow & col.Caption & " # "
        Next
        AddToLog(sRow, bVisible)
        sRow = String.Empty


        ' Any failure while reading a cell ends the printout quietly, so later rows are not
        ' logged.
        Try
            'Now lets print the rows
            For Each row As DataRow In oCopyTable.Rows
                For Each col As DataColumn In oTable.Columns
                    sRow = sRow & row("" & col.Caption & "").ToString & " # "
                Next
                AddToLog(sRow, bVisible)
                sRow = String.Empty
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Function CheckForNulledDossierFile(oFile As FileInfo) As Boolean
        Dim bNotNulled As Boolean
        bNotNulled = False
        Try
            Dim fs As New FileStream(oFile.FullName, FileMode.Open, FileAccess.Read)
            Dim br As New BinaryReader(fs)
            Try
                ' Only the first 8 bytes are read as an Int64, and a value above zero counts as
                ' not nulled. A file shorter than 8 bytes throws here and stays nulled.
                If br.ReadInt64() > 0 Then bNotNulled = True
            Catch ex As Exception
            End Try

            br.Close()
            fs.Close()
            AddToLog("CheckForNulledDossier: " & oFile.Name & ": " & IIf(bNotNulled, "File is NOT NULLED", "NULL!"), True)
        Catch ex As Exception
        End Try
        ' True means the file is NOT nulled. Open or read failures also return False.
        Return bNotNulled
    End Function

#Region "Battle Summary"
    Private Sub btnQuickSummary_Click(sender As Object, e As EventArgs) Handles btnQuickSummary.Click
        CallSummary(sPAQuick)
    End Sub

    Public Sub CallSummary(sURL As String)
        ' The summary browser opens only when BattleResults is enabled, and otherwise the request
        ' is just logged.
        If Not HasBattleResultsEnabled() Then
            AddToLog("No BattleResults enabled, no Quick Summary", True)
            Exit Sub
        End If

        AddToLog("Quick Summary: " & sURL, False)

        StartBrowser(sURL)
    End Sub
#End Region

    Public Sub MyBase_LocationChanged()
        ' The form's current Left and Top are stored under these two keys.
        cRegistry.MyITSet("ADU_Location_L", Left)
        cRegistry.MyITSet("ADU_Location_T", Top)
    End Sub

    ''' <summary>
    ''' Only the top-left corner is tested, so a window can count as on screen while most of it lies
    ''' outside every working area.
    ''' </summary>
    Function IsOnScreen(iLeft As Integer, iTop As Integer) As Boolean
        For Each oScreen As Screen In Screen.AllScreens
            Dim oTopLeft As New Point(iLeft, iTop)
            If oScreen.WorkingArea.Contains(oTopLeft) Then Return True
        Next
        Return False
    End Function

#Region "DeleteVBACache"
    Public Sub DeleteVBACache()
        Dim sVBACache As String
        AddToLog("Cleaning VBA Cache", True)
        ' A missing folder is skipped, and only files matching *.JSON inside it are deleted, not
        ' subfolders.
        sVBACache = GetWoTRoot(False) & "\jalvaVex"
        If Directory.Exists(sVBACache) Then
            Dim oDirectory As New DirectoryInfo(sVBACache)
            For Each oFile As FileInfo In oDirectory.GetFiles("*.JSON")
                DeleteFile(oFile.FullName)
            Next
        End If
    End Sub
#End Region

    Private Sub lblModBRR_Click(sender As Object, e As EventArgs)
        InstallBRR()
    End Sub

    Private Sub lblModATS_Click(sender As Object, e As EventArgs)
        InstallATS()
    End Sub

    Sub InstallBRR()
        ' The click handler is detached while the install or uninstall runs and reattached
        ' afterwards.
        RemoveHandler lblModBRR.Click, AddressOf lblModBRR_Click
        If Not HasBRREnabled() Then
            ModInstaller.GI.InstallMod("BRR")
        Else
            ModInstaller.GI.UninstallMod("BRR")
        End If
        ' Called again only for its side effects, because its return value is discarded.
        HasBRREnabled()
        AddHandler lblModBRR.Click, AddressOf lblModBRR_Click

    End Sub

    Public Sub PrintAdminPrivileges()
        If Not IsAdmin() Then
            AddToLog("Notice: ADU started without Admin privilegs, installation of Mods can fail.", False)
        Else
            AddToLog("Notice: ADU started with Admin privilegs.", True)
        End If
    End Sub

    Sub InstallATS()
        RemoveHandler lblModATS.Click, AddressOf lblModATS_Click
        If Not HasATSEnabled() Then
            ModInstaller.GI.InstallMod("ATS")
            ' ATS also records its state under UploadATS as "1" or "0", matching the direction of
            ' the toggle.
            cRegistry.MyITSet("UploadATS", "1")
        Else
            ModInstaller.GI.UninstallMod("ATS")
            cRegistry.MyITSet("UploadATS", "0")
        End If
        HasATSEnabled()
        AddHandler lblModATS.Click, AddressOf lblModATS_Click
    End Sub

    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role.
    ''' </summary>
    Public Function IsAdmin()
        Dim identity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim principal = New System.Security.Principal.WindowsPrincipal(identity)
        Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    Public Function CreateDirectoryStructure(sDirectory As String) As Boolean
        ' An existing directory returns True without any attempt. CreateDirectory also creates
        ' missing parent folders. An access failure adds a hint about admin rights.
        If Not Directory.Exists(sDirectory) Then
            Try
                Directory.CreateDirectory(sDirectory)
            Catch ue As UnauthorizedAccessException
                AddToLog("Error: Cannot create Directory: " & ue.Message.ToString, False)
                AddToLog("Error: Please start ADU with temporary Admin privilegs", False)
                Return False
            Catch ex As Exception
                AddToLog("Error: Cannot create Directory: " & ex.Message.ToString, False)
                Return False
            End Try
        End If
        Return True
    End Function


    Public Sub gridQueue_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles gridQueue.CellMouseDown
        ' RowIndex -1 is the header row. A right click on a data row selects only that row, so the
        ' context menu actions act on exactly it.
        If e.Button = MouseButtons.Right AndAlso e.RowIndex <> -1 Then
            Try
                gridQueue.ClearSelection()
                gridQueue.Rows(e.RowIndex).Selected = True
                ContextMenuStrip1.Show(Cursor.Position)
            Catch ex As Exception
            End Try

        End If
    End Sub

    Public Sub handleRank(ByVal iNewRank As Object)
        '' Check which rows are selected.
        Dim rowCount As Integer

        rowCount = gridQueue.Rows.GetRowCount(DataGridViewElementStates.Selected)
        If rowCount = 0 Then Exit Sub
        For i As Integer = 0 To rowCount - 1
            Dim sMD5 As String
            sMD5 = String.Empty
            Try
                ' Column index 2 of the grid holds the MD5 used to find the queue row. If reading
                ' it fails, sMD5 stays empty and is still used in the filter.
                sMD5 = gridQueue.SelectedRows(i).Cells(2).Value.ToString
            Catch ex As Exception
            End Try
            Dim oRow As DataRow()
            oRow = oTableQueue.Select("MD5='" & sMD5 & "'")
            If oRow.Length > 0 Then
                ' Only the first table row with that MD5 gets the new rank.
                ChangeQueueRank(oRow(0), iNewRank)
            End If
        Next i
    End Sub

    Private Sub lblCMHigh_Click(sender As Object, e As EventArgs) Handles lblCMHigh.Click
        ' The High menu item passes rank 1 and Low passes 1500.
        handleRank(1)
    End Sub

    Private Sub lblCMLow_Click(sender As Object, e As EventArgs) Handles lblCMLow.Click
        handleRank(1500)
    End Sub

    Private Sub lblCMDelete_Click(sender As Object, e As EventArgs) Handles lblCMDelete.Click
        Dim rowCount As Integer

        rowCount = gridQueue.Rows.GetRowCount(DataGridViewElementStates.Selected)
        If rowCount = 0 Then Exit Sub

        ' Nothing is removed unless the user answers Yes.
        If MsgBox("Really remove file from uploading Queue?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub


        For i As Integer = 0 To rowCount - 1
            Dim sMD5 As String
            sMD5 = String.Empty
            Try
                sMD5 = gridQueue.SelectedRows(i).Cells(2).Value.ToString
            Catch ex As Exception
            End Try
            Dim oRow As DataRow()
            oRow = oTableQueue.Select("MD5='" & sMD5 & "'")
            If oRow.Length > 0 Then
                For Each row In oRow
                    Try
                        row.Delete()
                        ' AcceptChanges right after Delete removes the row from oTableQueue at
                        ' once instead of leaving it marked as deleted.
                        row.AcceptChanges()
                    Catch ex As Exception
                    End Try
                Next
                ' The grid is redrawn after each selected entry's rows are removed.
                PrintQueueToGrid()
            End If
        Next i

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, and the base Dispose runs even
            ' if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
