' Installs the framework's assemblies into the global assembly cache, or removes them, from a form
' with one button that switches between the two actions. The button's Tag (1 for load, 2 for
' unload) picks the path. Form_Load chooses the first state from the saved "Mode/Loaded" setting,
' which LoadToCache writes as "1" and UnLoadFromCache writes as "2". Loading collects candidate
' files through AssemblyList and FileCheck, adds each one to the cache, and then copies INI, EXE
' and GIF files into the folder from Environment.FindGACRoot. Unloading removes the assemblies by
' full name and deletes those EXE and GIF files. Errors go to the base form's RaiseException, and
' events from the lazily created Process helper are passed on to the form's own reporting.
Imports ValreRa.NetzFrame.Syztem
Imports System.Collections.Specialized
Imports ValreRa.NetzFrame.Data.HardDrive
Imports ValreRa.NetzFrame.Desk
Imports ComReg.FusionInstall

''' <summary>Action class for NetzFrame Fusion</summary>
''' <remarks>This form loads the framework's assemblies into the GAC or removes them.</remarks>
<Global.System.Serializable()> _
Public Class Form : Inherits SDIForm

    Private mstrCommandLineArgs As String

    Private WithEvents mobjProcess As Syztem.Process
    ''' <summary>
    ''' Creates the helper on first access and keeps it in mobjProcess, so its forwarded events
    ''' below are always wired to the one instance. If construction throws, the error is reported
    ''' and the property returns Nothing.
    ''' </summary>
    Private ReadOnly Property Process() As Syztem.Process
        Get
            Try
                If mobjProcess Is Nothing Then
                    mobjProcess = New Syztem.Process
                End If
                Process = mobjProcess
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    Private WithEvents mobjFile As ValreRa.NetzFrame.Data.HardDrive.File
    ''' <summary>
    ''' Created lazily like Process, and reused by all the copy and delete routines through Me.File.
    ''' </summary>
    Private ReadOnly Property File() As ValreRa.NetzFrame.Data.HardDrive.File
        Get
            Try
                If mobjFile Is Nothing Then
                    mobjFile = New ValreRa.NetzFrame.Data.HardDrive.File
                End If
                File = mobjFile
            Catch ex As Exception
                RaiseException(ex)
            End Try
        End Get
    End Property

    ''' <summary>Load form.</summary>
    ''' <remarks>Get the load so we know what button label to use.</remarks>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' GetSetting returns the default "" when nothing has been saved, so a first run offers
            ' Load. Only "1" selects UnLoad, so the "2" saved after an unload also leads back to
            ' Load.
            If GetSetting("ValreRa.NetzFrame.Fusion.Desk", "Mode", "Loaded", "") = "1" Then
                SetGUI(GUISet.UnLoad)
            Else
                SetGUI(GUISet.Load)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The picture stays hidden until LinkLabel1 is double-clicked or Button1 is clicked.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        PictureBox1.Hide()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The browser form is given the same CallerAssemblyLocation that AssemblyList
            ' searches.
            Dim Home As New ValreRa.NetzFrame.Desk.ValreRaHomeBrowserForm(Me.CallerAssemblyLocation)
            Home.Show()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    'These are the different screen GUI settings.
    Private Enum GUISet
        ''' <summary>
        ''' Null has no branch in SetGUI, so passing it falls to Case Else and is reported as an
        ''' error.
        ''' </summary>
        Null
        Load
        UnLoad
        Loaded
        UnLoaded
    End Enum

    ''' <summary>
    ''' Load and UnLoad set only the caption and the Tag (1 or 2) that the mouse and click handlers
    ''' read back. Loaded and UnLoaded call SetGUI again to switch the button to the opposite action
    ''' and then post a status line.
    ''' </summary>
    Private Sub SetGUI(ByVal GUISet As GUISet)
        Try
            Select Case GUISet
                Case ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.Load
                    Button1.Text = "&Load"
                    Button1.Tag = 1
                Case ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.UnLoad
                    Button1.Text = "&Unload"
                    Button1.Tag = 2
                Case ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.Loaded
                    ' After a load the button offers Unload. For example, a Tag of 1 becomes 2.
                    SetGUI(ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.UnLoad)
                    RaiseMessage("NetzFrame fusion complete.", HorizontalAlignment.Center)
                Case ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.UnLoaded
                    SetGUI(ValreRa.NetzFrame.Fusion.Desk.Form.GUISet.Load)
                    RaiseMessage("NetzFrame was removed.", HorizontalAlignment.Center)
                Case Else
                    ' Reached for Null or any value not listed above.
                    Throw New Exception("GUISet case error.")
            End Select
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '/ GUI controls
    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseEnter
        Try
            Me.Cursor = Cursors.Hand
            ' Only Tags 1 and 2 show a hint. A Tag that was never set converts through CShort to 0
            ' and shows nothing.
            If CShort(Button1.Tag) = 1 Then
                RaiseMessage("Load NetzFrame into cache.", HorizontalAlignment.Center)
            ElseIf CShort(Button1.Tag) = 2 Then
                RaiseMessage("Unload NetzFrame from cache.", HorizontalAlignment.Center)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseLeave
        Try
            Me.Cursor = Cursors.Default
            ' Clears the hint posted on MouseEnter.
            RaiseMessage("", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Shows the picture and clears the log before each run, so the log only holds this
            ' run's results.
            PictureBox1.Show()
            RichTextBox1.Text = ""
            ' Assemblies are handled before the support files in both directions. The INI files
            ' are copied on load but are not deleted on unload.
            If CShort(Button1.Tag) = 1 Then
                LoadToCache()
                CopyIniFiles()
                CopyExeFiles()
                CopyGIFFiles()
                SetGUI(GUISet.Loaded)
            ElseIf CShort(Button1.Tag) = 2 Then
                UnLoadFromCache()
                DeleteExeFiles()
                DeleteGIFFiles()
                SetGUI(GUISet.UnLoaded)
            End If
            ' Posted after SetGUI's completion message, so this is the last status text shown.
            RaiseMessage("Done.", HorizontalAlignment.Center)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns bare file names from CallerAssemblyLocation, every *.exe match first and then every
    ''' *.dll match, each kept only if FileCheck allows it for the given direction.
    ''' CallerAssemblyLocation is joined to the pattern with no separator, so it must end in one to
    ''' search inside that folder.
    ''' </summary>
    Private Function AssemblyList(ByVal Remove As Boolean) As StringCollection
        Try
            Dim Files As New StringCollection
            Dim Temp As String

            Temp = CallerAssemblyLocation & "*.exe"
            ' Dir with a pattern starts a new search and returns the first match, or "" when there
            ' is none. Later Dir() calls with no argument continue the same search.
            Temp = Dir(Temp)
            If Temp <> "" Then
                ' The first match is checked here because the loop below only fetches the second
                ' and later names.
                If FileCheck(Temp, Remove) Then
                    Files.Add(Temp)
                End If
                Do
                    Temp = Dir()
                    If Temp = "" Then Exit Do
                    If FileCheck(Temp, Remove) Then
                        Files.Add(Temp)
                    End If
                Loop
            End If

            Temp = CallerAssemblyLocation & "*.dll"
            Temp = Dir(Temp)
            If Temp <> "" Then
                If FileCheck(Temp, Remove) Then
                    Files.Add(Temp)
                End If
                Do
                    ' Dir() returns "" after the last match, which ends the loop.
                    Temp = Dir()
                    If Temp = "" Then Exit Do
                    If FileCheck(Temp, Remove) Then
                        Files.Add(Temp)
                    End If
                Loop
            End If

            AssemblyList = Files

        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when a file name may be added to or removed from the cache. The removal-only
    ''' exclusion applies only when Remove is True. The ".AlbeMex." rule and the fixed list apply in
    ''' both directions.
    ''' </summary>
    Private Function FileCheck(ByVal FileName As String, ByVal Remove As Boolean) As Boolean
        Try
            ' A Nothing name is rejected before the InStr and ToLower calls.
            If FileName Is Nothing Then Return False

            '* Remove == True.
            If Remove And InStr(FileName, "Microsoft.mshtml") > 0 Then Return False

            ' Any name containing ".AlbeMex." is skipped in both directions.
            If InStr(FileName, ".AlbeMex.") > 0 Then Return False

            'These files can't be removed or added to GAC.
            Static Skip(4) As String
            ' The static array keeps its values across calls. It is filled on the first call, when
            ' its last slot is still Nothing, and reused after that.
            If Skip(4) = Nothing Then
                Skip(0) = "ValreRa.NetzFrame.Fusion.Desk.exe"
                Skip(1) = "comreg.fusion.install.dll"
                Skip(2) = "ValreRa.NetzFrame.Assembly.Local.dll"
                Skip(3) = "regsvr32.exe"
                Skip(4) = "caspol.exe"
            End If
            For Each Item As String In Skip
                ' Names are compared whole and without regard to case. For example, "CASPOL.EXE"
                ' matches "caspol.exe" and is skipped, but "mycaspol.exe" is not.
                If Item.ToLower = FileName.ToLower Then Return False
            Next
            Return True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Sub LoadToCache()
        Try
            ' Passing False requests the add-direction filter of FileCheck.
            Dim StringCollection As StringCollection = Me.AssemblyList(False)
            ' When no candidate exists, the method returns before saving the mode, so the stored
            ' state stays as it was.
            If StringCollection.Count < 1 Then
                AppendText("Nothing was cached.")
                Exit Sub
            End If

            Dim I As Integer
            Dim Count As Integer = StringCollection.Count - 1
            Dim SBuilder As New System.Text.StringBuilder
            For I = 0 To Count
                Dim Item As String = StringCollection.Item(I)
                ' Each item has its own Try, so one failing assembly does not stop the rest of the
                ' loop.
                Try
                    ' Any nonzero return from AddAssemblyToCache counts as a failure. Failures are
                    ' written to the log at once, while successes wait in SBuilder until after the
                    ' loop. As a result, all error lines appear above the success block.
                    If ComReg.FusionInstall.AddAssemblyToCache(Item) <> 0 Then
                        AppendText("Cached load error : " & Item)
                    Else
                        SBuilder.Append("Cached loaded : " & Item & vbNewLine)
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            Next
            AppendText(SBuilder.ToString)
            ' Saved after any pass that had candidates, even if some of them failed. Form_Load
            ' reads this value to offer Unload next time.
            SaveSetting("ValreRa.NetzFrame.Fusion.Desk", "Mode", "Loaded", "1")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub UnLoadFromCache()
        Try
            ' Passing True also applies FileCheck's removal-only exclusion.
            Dim StringCollection As StringCollection = Me.AssemblyList(True)
            If StringCollection.Count < 1 Then
                AppendText("Nothing was unloaded.")
                Exit Sub
            End If

            Dim I As Integer
            Dim Count As Integer = StringCollection.Count - 1
            Dim SBuilder As New System.Text.StringBuilder
            For I = 0 To Count
                Try
                    Dim Item As String = StringCollection.Item(I)
                    ' The file name is converted through FullAssemblyName before removal, and the
                    ' log messages show that converted name rather than the file name.
                    Item = ComReg.FusionInstall.FullAssemblyName(Item)
                    If ComReg.FusionInstall.RemoveAssemblyFromCache(Item) <> 0 Then
                        AppendText("Cached unload error : " & Item)
                    Else
                        SBuilder.Append("Cached unloaded : " & Item & vbNewLine)
                    End If
                Catch ex As Exception
                    RaiseException(ex)
                End Try
            Next
            AppendText(SBuilder.ToString)
            ' "2" is not "1", so the next Form_Load offers Load.
            SaveSetting("ValreRa.NetzFrame.Fusion.Desk", "Mode", "Loaded", "2")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs regsvr32 silently for each name in COMList through the lazily created Process helper,
    ''' and logs a registered or failed line for each one.
    ''' </summary>
    Private Sub RegisterCOM()
        Try
            Dim SBuilder As New System.Text.StringBuilder
            For Each Item As String In COMList()
                SBuilder.Append(Process.Run("regsvr32 /s", Item, False, ProcessWindowStyle.Normal))
                ' Success is judged by CheckRegOut on all the text gathered in SBuilder so far.
                Dim Success As Boolean = CheckRegOut(SBuilder.ToString)
                If Success Then
                    AppendText("COM registered : " & Item)
                Else
                    AppendText("COM registration failed : " & Item)
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Succeeds when the text contains "regsvr32". InStr gives 0 both when the text is missing and
    ''' when Output is empty or Nothing, and all of these count as failure.
    ''' </summary>
    Private Function CheckRegOut(ByVal Output As String) As Boolean
        Try
            If InStr(Output, "regsvr32") <= 0 Then Return False
            Return True
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Sub UnRegisterCOM()
        Try
            Dim SBuilder As New System.Text.StringBuilder
            For Each Item As String In COMList()
                ' The same as RegisterCOM, with /u added to unregister.
                SBuilder.Append(Process.Run("regsvr32 /u /s", Item, False, ProcessWindowStyle.Normal))
                Dim Success As Boolean = CheckRegOut(SBuilder.ToString)
                If Success Then
                    AppendText("COM unregistered : " & Item)
                Else
                    AppendText("COM failed to unregister : " & Item)
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each INI file only when the target is missing, so an INI file already present in the
    ''' destination folder is left as it is. A message is logged only for the files actually copied.
    ''' </summary>
    Private Sub CopyIniFiles()
        Try
            Static INIs() As String
            ' The list is fetched once per method and then kept in this static array.
            If INIs Is Nothing Then INIs = INIList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each INIFile As String In INIs
                Dim Path As String = GACPath & INIFile
                ' The existence check uses System.IO.File, while the copy goes through the File
                ' property's wrapper.
                If Not System.IO.File.Exists(Path) Then
                    File.Copy(INIFile, Path)
                    AppendText(INIMessage(INIFile, True))
                End If
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs two passes. Every existing target is deleted first, then every file is copied, so each
    ''' copy replaces whatever was in the destination before.
    ''' </summary>
    Private Sub CopyExeFiles()
        Try
            Static EXEs() As String
            If EXEs Is Nothing Then EXEs = ExeList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each ExeFile As String In EXEs
                Dim Path As String = GACPath & ExeFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
            Next
            For Each ExeFile As String In EXEs
                Dim Path As String = GACPath & ExeFile
                Me.File.Copy(ExeFile, Path)
                ' Logs the message that EXEMessage gives for the file's position in ExeList.
                AppendText(EXEMessage(ExeFile, True))
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same delete-then-copy passes as CopyExeFiles, but logs one summary line instead of
    ''' a line per file.
    ''' </summary>
    Private Sub CopyWavFiles()
        Try
            Static WAVs() As String
            If WAVs Is Nothing Then WAVs = WavList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each WavFile As String In WAVs
                Dim Path As String = GACPath & WavFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
            Next
            For Each WavFile As String In WAVs
                Dim Path As String = GACPath & WavFile
                Me.File.Copy(WavFile, Path)
            Next
            AppendText("Sound files installed.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same delete-then-copy passes. The GIF names come from GIFList.
    ''' </summary>
    Private Sub CopyGIFFiles()
        Try
            Static GIFs() As String
            If GIFs Is Nothing Then GIFs = GIFList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each GIFFile As String In GIFs
                Dim Path As String = GACPath & GIFFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
            Next
            For Each GIFFile As String In GIFs
                Dim Path As String = GACPath & GIFFile
                Me.File.Copy(GIFFile, Path)
            Next
            AppendText("Image files installed.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a file name to a status line by its position in INIList: index 0 gives the database
    ''' text and index 1 gives the registration text. Any other name falls through and returns
    ''' Nothing, which AppendText turns into a blank line.
    ''' </summary>
    Private Function INIMessage(ByVal FileName As String, ByVal Copy As Boolean) As String
        Try
            Static INIs() As String
            If INIs Is Nothing Then INIs = INIList()
            ' Copy selects the "initialized" wording. False selects the "removed" wording used by
            ' DeleteIniFiles.
            If Copy Then
                If FileName = INIs(0) Then Return "Database support initialized."
                If FileName = INIs(1) Then Return "Registration support initialized."
            Else
                If FileName = INIs(0) Then Return "Database support removed."
                If FileName = INIs(1) Then Return "Registration support removed."
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only the first ExeList entry has a message. Any other name returns Nothing and leads to an
    ''' empty log line.
    ''' </summary>
    Private Function EXEMessage(ByVal FileName As String, ByVal Copy As Boolean) As String
        Try
            Static EXEs() As String
            If EXEs Is Nothing Then EXEs = ExeList()
            If Copy Then
                If FileName = EXEs(0) Then Return "Code security support initialized."
            Else
                If FileName = EXEs(0) Then Return "Code security support removed."
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Logs a line for every listed file, whether or not the file existed.
    ''' </summary>
    Private Sub DeleteIniFiles()
        Try
            Static INIs() As String
            If INIs Is Nothing Then INIs = INIList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each INIFile As String In INIs
                Dim Path As String = GACPath & INIFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
                AppendText(INIMessage(INIFile, False))
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Like DeleteIniFiles, it logs for every listed EXE, even when there was nothing to delete.
    ''' </summary>
    Private Sub DeleteExeFiles()
        Try
            Static EXEs() As String
            If EXEs Is Nothing Then EXEs = ExeList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each ExeFile As String In EXEs
                Dim Path As String = GACPath & ExeFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
                AppendText(EXEMessage(ExeFile, False))
            Next
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes each listed WAV file if present, then logs one summary line.
    ''' </summary>
    Private Sub DeleteWavFiles()
        Try
            Static WAVs() As String
            If WAVs Is Nothing Then WAVs = WavList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each WavFile As String In WAVs
                Dim Path As String = GACPath & WavFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
            Next
            AppendText("Sound files removed.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes each listed GIF file if present, then logs one summary line.
    ''' </summary>
    Private Sub DeleteGIFFiles()
        Try
            Static GIFs() As String
            If GIFs Is Nothing Then GIFs = GIFList()
            Dim GACPath As String = Environment.FindGACRoot
            For Each GIFFile As String In GIFs
                Dim Path As String = GACPath & GIFFile
                If Me.File.Exists(Path) Then Me.File.Delete(Path)
            Next
            AppendText("Image files removed.")
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '// Gather which files to load into GAC
    Private Function COMList() As String()
        Try
            '/ Get COM DLL's to load.
            Static COMDLLs(0) As String
            ' The static array is filled on the first call and returned unchanged after that.
            If COMDLLs(0) Is Nothing Then
                COMDLLs(0) = "MSCOMM32.dll"

            End If
            COMList = COMDLLs
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function INIList() As String()
        Try
            '/ Get INI files to load.
            Static DLLs(1) As String
            ' The last slot being Nothing marks an unfilled list. The order matters because
            ' INIMessage matches by index 0 and 1.
            If DLLs(1) = Nothing Then
                DLLs(0) = "ValreRa.NetzFrame.Data.base.ini"
                DLLs(1) = "ValreRa.NetzFrame.Registration.ini"
            End If
            INIList = DLLs
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function ExeList() As String()
        Try
            '/ Get EXE's to load.
            Static EXEs(0) As String
            If EXEs(0) = Nothing Then
                ' This name is also in FileCheck's skip list, so it is copied as a plain file but
                ' never cached.
                EXEs(0) = "caspol.exe"
            End If
            ExeList = EXEs
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function WavList() As String()
        Try
            '/ Get WAVs to load.
            Static WAVs(2) As String
            ' Filled once when the last slot is still empty.
            If WAVs(2) = Nothing Then
                WAVs(0) = "notify.wav"
                WAVs(1) = "chord.wav"
                WAVs(2) = "softring.wav"
            End If
            WavList = WAVs
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function

    Private Function GIFList() As String()
        Try
            '/ Get GIFs to load.
            Static GIFs(1) As String
            ' The order sets the order in which CopyGIFFiles and DeleteGIFFiles process the files.
            If GIFs(1) = Nothing Then
                GIFs(0) = "WebBrowser.Background.gif"
                GIFs(1) = "WebBrowser.Error.gif"
            End If
            GIFList = GIFs
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Function
    '\

    Private Sub Button1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.DoubleClick
        ' Switches the button between Load and Unload without running either action and without
        ' changing the saved mode.
        Try
            If CShort(Button1.Tag) = 1 Then
                SetGUI(GUISet.UnLoad)
            ElseIf CShort(Button1.Tag) = 2 Then
                SetGUI(GUISet.Load)
            End If
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    '/ Picture control.
    Private Sub LinkLabel1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.DoubleClick
        Try
            ' Shows the picture again after PictureBox1_DoubleClick has hidden it.
            PictureBox1.Show()
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub
    '\

    Private Sub AppendText(ByVal Text As String)
        Try
            ' Adds a line break after each entry, so a Nothing or empty Text still adds one empty
            ' line.
            Me.RichTextBox1.AppendText(Text & vbNewLine)
        Catch ex As Exception
            RaiseException(ex)
        End Try
    End Sub

    Private Sub mobjProcess_Exception(ByVal Ex As System.Exception) Handles mobjProcess.Exception
        ' This and the following Process handlers pass each helper event on to the form's own
        ' reporting. All messages are centred.
        RaiseException(Ex)
    End Sub

    Private Sub mobjProcess_ExceptionMessage(ByVal ErrorMessage As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles mobjProcess.ExceptionMessage
        RaiseException(ErrorMessage, ExceptionType)
    End Sub

    Private Sub mobjProcess_ExceptionMessages(ByVal ErrorMessages As System.Collections.Specialized.StringCollection) Handles mobjProcess.ExceptionMessages
        RaiseException(ErrorMessages)
    End Sub

    Private Sub mobjProcess_ExceptionPage(ByVal ErrorPageURL As String) Handles mobjProcess.ExceptionPage
        RaiseException(ErrorPageURL)
    End Sub

    Private Sub mobjProcess_ExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles mobjProcess.ExceptionReflection
        RaiseException(Ex, BustedObjectToReflect)
    End Sub

    Private Sub mobjProcess_Message(ByVal What As String) Handles mobjProcess.Message
        RaiseMessage(What, HorizontalAlignment.Center)
    End Sub

    Private Sub mobjProcess_Message2(ByVal What As String, ByVal What2 As String) Handles mobjProcess.Message2
        ' Two-part messages keep both parts.
        RaiseMessage(What, What2, HorizontalAlignment.Center)
    End Sub

    Private Sub mobjProcess_Message3(ByVal What As String, ByVal What2 As String, ByVal What3 As String) Handles mobjProcess.Message3
        RaiseMessage(What, What2, What3, HorizontalAlignment.Center)
    End Sub

    Private Sub MeException(ByVal Ex As System.Exception) Handles Me.Exception
        ' The form's own exception events are raised again with an extra True argument, unlike the
        ' Process forwards above.
        RaiseException(Ex, True)
    End Sub

    Private Sub MeExceptionMessage(ByVal Message As String, ByVal ExceptionType As ValreRa.NetzFrame.Syztem.ExceptionType) Handles Me.ExceptionMessage
        RaiseException(Message, ExceptionType, True)
    End Sub

    Private Sub MeExceptionMessages(ByVal Messages As System.Collections.Specialized.StringCollection) Handles Me.ExceptionMessages
        ' Raises each message separately with ExceptionType.None.
        For Each Message As String In Messages
            RaiseException(Message, ValreRa.NetzFrame.Syztem.ExceptionType.None, True)
        Next
    End Sub

    Private Sub MeExceptionReflection(ByVal Ex As System.Exception, ByVal BustedObjectToReflect As Object) Handles Me.ExceptionReflection
        ' The reflected object is not passed on; only the exception is.
        RaiseException(Ex, True)
    End Sub

    Private Sub MeExceptionReset(ByVal Mode As ValreRa.NetzFrame.Desk.ErrorMessage) Handles Me.ExceptionReset
        ' Passes the reset mode on unchanged.
        RaiseException(Mode)
    End Sub

    Private Sub MeExceptionURL(ByVal ErrorPageURL As String) Handles Me.ExceptionURL
        RaiseException(ErrorPageURL)
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop until the form is closed.
        Application.Run(New Form)
    End Sub

#Region "NetzFrame.Form"

    Public Sub New()
        ' The base form receives the Local assembly's location, and CallerAssemblyLocation (used
        ' by AssemblyList and the browser link) comes from the base form.
        MyBase.New(ValreRa.NetzFrame.Assembly.Local.Location)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
