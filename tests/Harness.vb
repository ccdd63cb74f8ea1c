Imports Active_Dossier_Uploader.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test harness. Runs the program's form on one UI thread (its default instance is per thread),
''' gives each test fresh settings, cache and game data, starts the server stand-in, answers modal
''' dialogs, and runs the program as a child process for the jobs that end it.
''' </summary>
Public Class Harness
    Public Shared ReadOnly sBin As String = Path.GetDirectoryName(GetType(Harness).Assembly.Location)
    Public Shared ReadOnly sRoot As String = FindRoot()
    Public Shared ReadOnly sGame As String = Environ("APPDATA")
    Public Shared ReadOnly sWoT As String = Path.Combine(Environ("APPDATA"), "WoT")
    Public Shared ReadOnly sCache As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ActiveDossierUploader")
    Public Shared ReadOnly sWww As String = Path.Combine(Path.GetTempPath, "adu-www-" & Process.GetCurrentProcess.Id)
    Public Shared ReadOnly sUploads As String = Path.Combine(Path.GetTempPath, "adu-uploads-" & Process.GetCurrentProcess.Id)
    Public Shared ReadOnly sDossier As String = "NRXWO2LOFVWWC43UMVZC453POJWGI33GORQW423TFZSXKORSGAYDCNR3KRSXG5CQNRQXSZLS.dat"
    Private Shared oServer As Process
    Private Shared sServerToken As String = Nothing
    Private Shared iPort As Integer = 0
    Private Shared oInvoker As Control

    Private Shared Function FindRoot() As String
        Dim sDir As String = sBin
        While sDir.Length > 1 AndAlso Not Directory.Exists(Path.Combine(sDir, "stubs"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd("/"c))
        End While
        Return sDir
    End Function

    ''' <summary>The running form, as the program's own code reaches it.</summary>
    Public Shared ReadOnly Property ADU As ActiveDossierUploader
        Get
            Return MyProject.Forms.ActiveDossierUploader
        End Get
    End Property

    ''' <summary>Runs oAction on the UI thread and rethrows what it throws.</summary>
    Public Shared Sub UI(ByVal oAction As Action)
        If oInvoker Is Nothing Then
            Dim oReady As New Threading.ManualResetEvent(False)
            Dim oThread As New Threading.Thread(Sub()
                                                   oInvoker = New Control
                                                   oInvoker.CreateControl()
                                                   oReady.Set()
                                                   ' Messages that reach a form disposed by Fresh must not end this loop.
                                                   AddHandler System.Windows.Forms.Application.ThreadException, Sub(s, e) Console.WriteLine(e.Exception.Message)
                                                   System.Windows.Forms.Application.Run()
                                               End Sub)
            oThread.IsBackground = True
            oThread.SetApartmentState(Threading.ApartmentState.STA)
            oThread.Start()
            oReady.WaitOne()
        End If
        Dim oError As Exception = Nothing
        oInvoker.Invoke(CType(Sub()
                                  Try
                                      oAction()
                                  Catch ex As Exception
                                      oError = ex
                                  End Try
                              End Sub, MethodInvoker))
        If oError IsNot Nothing Then Throw New Exception(oError.Message, oError)
    End Sub

    ''' <summary>
    ''' Once a visible dialog of the type named sType is open, runs oAction on it (on the UI thread,
    ''' inside the dialog's own message loop).
    ''' </summary>
    Public Shared Sub OnDialog(ByVal sType As String, ByVal oAction As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In System.Windows.Forms.Application.OpenForms
                                        If oForm.GetType.Name = sType AndAlso oForm.Visible Then
                                            oTimer.Stop()
                                            oAction(oForm)
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>Answers the next message box with oResult.</summary>
    Public Shared Sub AnswerMessageBox(ByVal oResult As DialogResult)
        OnDialog("MessageBoxForm", Sub(f) f.DialogResult = oResult)
    End Sub

    ''' <summary>Starts the server stand-in once, or again when the token changes.</summary>
    Public Shared Sub StartServer(Optional ByVal sToken As String = "")
        If oServer IsNot Nothing AndAlso sServerToken = sToken Then Return
        If oServer IsNot Nothing Then oServer.Kill() : oServer.WaitForExit()
        If Not Directory.Exists(sWww) Then CopyFolder(Path.Combine(sRoot, "stubs", "server", "data"), sWww)
        If iPort = 0 Then
            Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            oListener.Start()
            iPort = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
            oListener.Stop()
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() oServer.Kill()
        End If
        oServer = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" ""{3}"" {4}", Path.Combine(sBin, "AduServer.exe"), iPort, sWww, sUploads, sToken)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        oServer.StandardOutput.ReadLine()
        sServerToken = sToken
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & iPort)
    End Sub

    Public Shared Sub CopyFolder(ByVal sFrom As String, ByVal sTo As String)
        Directory.CreateDirectory(sTo)
        For Each sDir As String In Directory.GetDirectories(sFrom, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(sDir.Replace(sFrom, sTo))
        Next
        For Each sFile As String In Directory.GetFiles(sFrom, "*", SearchOption.AllDirectories)
            File.Copy(sFile, sFile.Replace(sFrom, sTo), True)
        Next
    End Sub

    ''' <summary>
    ''' Closes the running form, deletes settings, cache, uploads and game data, lays the game data
    ''' out anew and stores the settings a configured user has (account, WoT folder, reminders
    ''' answered) plus oSettings.
    ''' </summary>
    Public Shared Sub Fresh(ParamArray oSettings() As String)
        UI(Sub()
               If MyProject.Forms.m_ActiveDossierUploader IsNot Nothing Then
                   ADU.StopTimerADU()
                   ADU.Dispose()
               End If
           End Sub)
        Try
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\ActiveDossierUploader")
        Catch ex As Exception
        End Try
        For Each sDir As String In {sCache, sGame, sUploads}
            If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        Next
        CopyFolder(Path.Combine(sRoot, "stubs", "gamedata"), sGame)
        For Each sReplay As String In Directory.GetFiles(Path.Combine(sWoT, "replays"))
            File.SetLastWriteTime(sReplay, DateTime.Now.AddHours(-1))
        Next
        Dim oDefaults() As String = {"WoTRoot", sWoT, "DossierUser", "TestPlayer", "DossierRealm", "worldoftanks.eu",
            "EnableDossier", "1", "Reminder_ATS", "1", "Reminder_BRR", "1", "ReplayDirectory", Path.Combine(sWoT, "replays")}
        For Each oList In {oDefaults, oSettings}
            For i As Integer = 0 To oList.Length - 1 Step 2
                cRegistry.MyITSet(oList(i), oList(i + 1))
            Next
        Next
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ActiveDossierUploader").Flush()
    End Sub

    ''' <summary>Starts the program's form as the program does and waits until Shown has run.</summary>
    Public Shared Sub Start()
        UI(Sub()
               Dim bShown As Boolean = False
               AddHandler ADU.Shown, Sub() bShown = True
               ADU.Show()
               While Not bShown
                   System.Windows.Forms.Application.DoEvents()
                   Threading.Thread.Sleep(10)
               End While
           End Sub)
    End Sub

    ''' <summary>The files the stand-in stored for one upload type, in upload order.</summary>
    Public Shared Function Uploaded(ByVal sType As String) As String()
        Dim sDir As String = Path.Combine(sUploads, sType, "eu", "TestPlayer")
        If Not Directory.Exists(sDir) Then Return New String() {}
        Return Directory.GetFiles(sDir).OrderBy(Function(s) CInt(Path.GetFileNameWithoutExtension(s))).ToArray
    End Function

    ''' <summary>The queue rows as the program keeps them.</summary>
    Public Shared Function QueueRows() As DataRow()
        Dim oRows() As DataRow = Nothing
        UI(Sub() oRows = CType(GetType(ActiveDossierUploader).GetField("oTableQueue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ADU), DataTable).Select("", "Rank ASC"))
        Return oRows
    End Function

    Public Shared Function LogText() As String
        Dim sText As String = String.Empty
        For Each sFile As String In Directory.GetFiles(sCache, "*.log")
            sText &= File.ReadAllText(sFile)
        Next
        Return sText
    End Function

    ''' <summary>
    ''' Child process entry: runs the program through its own start with the scenario named in
    ''' args(0) attached to the main form's Shown event.
    ''' </summary>
    Public Shared Sub Main(ByVal args() As String)
        AddHandler ADU.Shown, Sub() ChildScenario(args(0))
        MyProject.Application.Run(args)
    End Sub

    Private Shared Sub ChildScenario(ByVal sScenario As String)
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToArray
                                        If oForm.GetType.Name = "MessageBoxForm" Then oForm.DialogResult = DialogResult.Yes
                                        If TypeOf oForm Is ReportError Then
                                            Console.WriteLine(CType(oForm, ReportError).txtError.Text)
                                            oForm.Invoke(CType(Sub() CType(oForm, ReportError).btnOK.PerformClick(), MethodInvoker))
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Select Case sScenario
            Case "exit"
                ADU.btnExit.PerformClick()
            Case "update"
                ADU.btnUpdateADU.PerformClick()
            Case "reset"
                OnDialog("Configuration", Sub(f)
                                             Dim oConfig As Configuration = CType(f, Configuration)
                                             oConfig.TabControl1.SelectedTab = oConfig.TabControl1.TabPages.Cast(Of TabPage).First(Function(p) p.Text = "Debug")
                                             oConfig.btnReset.PerformClick()
                                         End Sub)
                ADU.btnConfiguration.PerformClick()
            Case "error"
                Dim oThread As New Threading.Thread(Sub() Throw New InvalidOperationException("Test fault 20"))
                oThread.Start()
        End Select
    End Sub

    ''' <summary>
    ''' Starts the program as a child process on a copy of the build in sDir, with its own HOME
    ''' holding a copy of the current settings, and the scenario named sScenario.
    ''' </summary>
    Public Shared Function Child(ByVal sScenario As String, ByVal sDir As String) As Process
        CopyFolder(sBin, sDir)
        Dim sHome As String = Path.Combine(sDir, "home")
        CopyFolder(Path.Combine(Environ("HOME"), ".mono"), Path.Combine(sHome, ".mono"))
        Dim oInfo As New ProcessStartInfo("mono", String.Format("""{0}"" {1}", Path.Combine(sDir, "ActiveDossierUploader.Tests.exe"), sScenario)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        oInfo.EnvironmentVariables("HOME") = sHome
        Return Process.Start(oInfo)
    End Function
End Class
