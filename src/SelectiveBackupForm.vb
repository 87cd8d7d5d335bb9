' Lets the user choose a source folder or file, lists the distinct extensions of the files it
' yields as checkable tree nodes, and copies the files with checked extensions into a backup
' folder. Input arrives from the command line, drag-and-drop or a folder browser. SetInput records
' it in m_RootDir or m_RootFile, clearing the other, picks an IBackupFilter and rebuilds the tree
' from GetFiles. Backup then combines RootTarget, the My.Settings flags and the checked extensions
' to either mirror relative paths or split files into day-of-year folders. Filters and workers are
' found by reflection at load, and named extension groups persist in Groups.xml through the lazily
' loaded m_Dataset.
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Reflection

Public Class SelectiveBackupForm

    ''' <summary>
    ''' OnLoad starts the update check. The installer is launched at application exit only if that
    ''' check reported True.
    ''' </summary>
    Private m_AutoUpdate As AutoUpdate = _
        New AutoUpdate("VelleDex.MSI")
    ''' <summary>
    ''' Set once the update check has completed. ApplicationExitHandler keeps polling until it is
    ''' True.
    ''' </summary>
    Private m_UpdateAvailableHandlerReturned As Boolean = _
        False
    ''' <summary>
    ''' The Boolean result of the update check, copied in UpdateAvailableHandler.
    ''' </summary>
    Private m_InstallOnExit As Boolean = _
        False
    ''' <summary>
    ''' After SetInput, exactly one of m_RootDir and m_RootFile is set and the other is Nothing.
    ''' Before any input, both are Nothing.
    ''' </summary>
    Private m_RootDir As DirectoryInfo
    Private m_RootFile As FileInfo
    ''' <summary>
    ''' Filled at load, internal filters first and then filters from DLLs. FindFilter returns the
    ''' first match, so this order decides which filter wins a shared extension.
    ''' </summary>
    Private m_BackupFilters As _
        List(Of IBackupFilter) = _
        New List(Of IBackupFilter)
    ''' <summary>
    ''' One instance per concrete IBackupWorker class in this assembly, each wired to a context-menu
    ''' item.
    ''' </summary>
    Private m_BackupWorkers As _
        List(Of IBackupWorker) = _
        New List(Of IBackupWorker)
    ''' <summary>
    ''' The filter for the current input. It is BaseBackupFilter for folder input and for files
    ''' whose extension no registered filter claims.
    ''' </summary>
    Private m_BackupFilter As IBackupFilter
    ''' <summary>
    ''' Stays Nothing until ForceDataSet first loads it. The same instance then serves every save
    ''' and pick.
    ''' </summary>
    Private m_Dataset As DataSet1 = Nothing

    ''' <summary>
    ''' Runs when the update check completes. CBool converts the worker's Result, so a non-Boolean
    ''' result must still convert.
    ''' </summary>
    Private Sub UpdateAvailableHandler( _
        ByVal sender As System.Object, _
        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        m_UpdateAvailableHandlerReturned = True
        m_InstallOnExit = CBool(e.Result)
    End Sub

    ''' <summary>
    ''' Holds up exit until the update check has reported back, showing a message and sleeping one
    ''' second per pass. Only then does it decide whether to start the installer.
    ''' </summary>
    Private Sub ApplicationExitHandler( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs)
        While (Not m_UpdateAvailableHandlerReturned)
            MsgBox("Waiting for the installer download to complete")
            System.Threading.Thread.Sleep(1000)
        End While
        If (Me.m_InstallOnExit) Then
            m_AutoUpdate.StartInstaller()
        End If
    End Sub

    Public Function IsFolderRoot() As Boolean
        Return Not IsNothing(m_RootDir)
    End Function

    Public Function IsFileRoot() As Boolean
        Return Not IsNothing(m_RootFile)
    End Function

    ''' <summary>
    ''' Prefers the folder. It returns the file (possibly Nothing) when no folder is set.
    ''' </summary>
    Public Function RootSource() As FileSystemInfo
        If (IsFolderRoot()) Then
            Return m_RootDir
        End If
        Return m_RootFile
    End Function

    ''' <summary>
    ''' Builds the destination under RootDir, named after the source. With RootDir "D:\Backups",
    ''' folder root "C:\Work\Proj" gives "D:\Backups\Proj", and file root "C:\Docs\Report.abc" gives
    ''' "D:\Backups\Report". An input must already be set.
    ''' </summary>
    Private Function RootTarget() As DirectoryInfo
        Dim liTargetPath As String = RootDir
        If (IsFolderRoot()) Then
            liTargetPath = System.IO.Path.Combine(liTargetPath, m_RootDir.Name)
        Else
            liTargetPath = System.IO.Path.Combine( _
                liTargetPath, _
                System.IO.Path.GetFileNameWithoutExtension(m_RootFile.FullName))
        End If
        Return New DirectoryInfo(liTargetPath)
    End Function

    ''' <summary>
    ''' The order matters: settings are upgraded before anything reads them, and filters are
    ''' registered before the command-line SetInput, because SetInput calls FindFilter.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Carries user settings forward from an earlier installed build, before anything reads
        ' them, once: at the first start of this build.
        If My.Settings.UpgradeRequired Then
            My.Settings.Upgrade()
            My.Settings.UpgradeRequired = False
            My.Settings.Save()
        End If

        Try
            ' If starting the check throws, the exit handler is never attached, so exit does not
            ' wait for an update result.
            m_AutoUpdate.StartIsUpdateAvailable( _
                New RunWorkerCompletedEventHandler(AddressOf UpdateAvailableHandler))
            AddHandler Application.ApplicationExit, _
                AddressOf Me.ApplicationExitHandler
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex)
        End Try

        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStrip1

        ' A compression failure is logged and still lets the workers and filters be registered.
        Try
            SetupCompression()
        Catch ex As Exception
            My.Application.Log.WriteException(ex)
        End Try
        Try
            RegisterWorkers()
            RegisterFilters()
        Catch ex As Exception
            My.Application.Log.WriteException(ex)
        End Try

        AutoHotKey.AssignHotKeys(Me)

        ' set the input, if given
        If (1 = My.Application.CommandLineArgs.Count) Then
            Dim liInput As String = My.Application.CommandLineArgs(0)
            If (System.IO.File.Exists(liInput)) Then
                SetInput(New FileInfo(liInput))
            ElseIf (System.IO.Directory.Exists(liInput)) Then
                SetInput(New DirectoryInfo(liInput))
            End If
        End If

    End Sub

    Private Sub RegisterWorkers()
        RegisterInternalWorkers()
    End Sub

    ''' <summary>
    ''' Creates each concrete IBackupWorker class in this assembly through its parameterless
    ''' constructor and adds a context-menu item whose Click goes to the worker. The item's Tag
    ''' carries this form. A type that fails to construct is logged, and the scan continues.
    ''' </summary>
    Private Sub RegisterInternalWorkers()
        Dim liThisAssembly As Assembly = Me.GetType.Assembly
        For Each liType As Type In liThisAssembly.GetTypes()
            If (liType.IsClass AndAlso Not liType.IsAbstract) Then
                Dim liInterface As Type = liType.GetInterface(GetType(IBackupWorker).FullName)
                If (Not IsNothing(liInterface)) Then
                    Try
                        Dim liWorker As IBackupWorker = _
                            Activator.CreateInstance(liType)
                        m_BackupWorkers.Add(liWorker)
                        ' The index is looked up again for each worker, so every new item lands
                        ' directly above the separator. Items therefore appear in discovery order.
                        Dim liInsertAt As Integer = Me.ContextMenuStrip1.Items.IndexOf(ToolStripBackupWorkersSeparator)
                        Dim liNew As New ToolStripMenuItem(liWorker.MenuName())
                        liNew.Tag = Me
                        AddHandler liNew.Click, AddressOf liWorker.ClickHandler
                        Me.ContextMenuStrip1.Items.Insert(liInsertAt, liNew)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex)
                    End Try
                End If
            End If
        Next
    End Sub

    Private Sub RegisterFilters()
        RegisterInternalFilters()
        RegisterExternalFilters()
    End Sub

    ''' <summary>
    ''' Same reflection scan as RegisterInternalWorkers, but for IBackupFilter. These filters only
    ''' join m_BackupFilters and get no menu item.
    ''' </summary>
    Private Sub RegisterInternalFilters()
        Dim liThisAssembly As Assembly = Me.GetType.Assembly
        For Each liType As Type In liThisAssembly.GetTypes()
            If (liType.IsClass AndAlso Not liType.IsAbstract) Then
                Dim liInterface As Type = liType.GetInterface(GetType(IBackupFilter).FullName)
                If (Not IsNothing(liInterface)) Then
                    Try
                        Dim liFilter As IBackupFilter = _
                            Activator.CreateInstance(liType)
                        Me.m_BackupFilters.Add(liFilter)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex)
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads every DLL in the folder holding this assembly and registers its filters. Each filter
    ''' extension is first associated with this program through RegistryUtility. LoadFrom and
    ''' GetTypes sit outside the Try, so an exception there propagates to OnLoad's catch and stops
    ''' the remaining DLLs.
    ''' </summary>
    Private Sub RegisterExternalFilters()
        Dim liThisAssembly As Assembly = Me.GetType.Assembly
        Dim liAppDir As DirectoryInfo = New DirectoryInfo(Path.GetDirectoryName(liThisAssembly.Location))
        For Each liFile As FileInfo In _
                liAppDir.GetFiles("*.DLL", SearchOption.TopDirectoryOnly)
            Dim liOtherAssembly As Assembly = Assembly.LoadFrom(liFile.FullName)
            For Each liType As Type In _
                    liOtherAssembly.GetTypes()
                If (liType.IsClass AndAlso Not liType.IsAbstract) Then
                    Dim liInterface As Type = liType.GetInterface(GetType(IBackupFilter).FullName)
                    If (Not IsNothing(liInterface)) Then
                        Try
                            Dim liFilter As IBackupFilter = _
                                Activator.CreateInstance(liType)
                            For Each liExtension As String In liFilter.GetExtensions()
                                RegistryUtility.AssociateUserCommandToFileExtension( _
                                    liThisAssembly, liExtension)
                            Next
                            Me.m_BackupFilters.Add(liFilter)
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex)
                        End Try
                    End If
                End If
            Next
        Next

    End Sub

    Protected Overloads Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        ' Opaque-ish while focused. OnDeactivate fades the form to 0.6.
        Me.Opacity = 0.95
    End Sub

    Protected Overloads Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        MyBase.OnDeactivate(e)
        Me.Opacity = 0.6
    End Sub

    ''' <summary>
    ''' If the user application-data folder lacks the Compressed attribute, this asks WMI to
    ''' compress it. WMI object paths need doubled backslashes, so "C:\Data\App" becomes
    ''' "Win32_Directory.Name='C:\\Data\\App'".
    ''' </summary>
    Private Sub SetupCompression()
        Dim liPath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        If (0 = (File.GetAttributes(liPath) And FileAttributes.Compressed)) Then
            Dim liManagementObjectPath As String = _
            String.Format("Win32_Directory.Name='{0}'", liPath.Replace("\", "\\"))

            Using liDirectory As New ManagementObject(liManagementObjectPath)
                Dim liOutParams As ManagementBaseObject
                liOutParams = liDirectory.InvokeMethod( _
                    "Compress", _
                    Nothing, _
                    Nothing)

                Dim liReturnValue As UInteger = CUInt(liOutParams.Properties("ReturnValue").Value)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Accepts exactly one dropped item: any existing folder, or an existing file whose extension a
    ''' registered filter claims. In every other case Effect keeps its default, so the drop is
    ''' refused.
    ''' </summary>
    Protected Overloads Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        If (drgevent.Data.GetDataPresent(DataFormats.FileDrop, False)) Then
            Dim file_names() As String = _
                CType(drgevent.Data.GetData(DataFormats.FileDrop, False), String())
            If (1 = file_names.Length) Then
                If (System.IO.Directory.Exists(file_names(0))) Then
                    drgevent.Effect = DragDropEffects.Copy
                ElseIf (System.IO.File.Exists(file_names(0))) Then
                    Dim liFileInfo As New FileInfo(file_names(0))
                    If (Not IsNothing(Me.FindFilter(liFileInfo))) Then
                        drgevent.Effect = DragDropEffects.Copy
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' No filter check is repeated here, because Windows Forms raises DragDrop only when
    ''' OnDragEnter set an effect.
    ''' </summary>
    Protected Overloads Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        Dim file_names() As String = CType(drgevent.Data.GetData(System.Windows.Forms.DataFormats.FileDrop, False), String())
        If (1 = file_names.Length) Then
            If (System.IO.Directory.Exists(file_names(0))) Then
                Me.SetInput(New System.IO.DirectoryInfo(file_names(0)))
            ElseIf (System.IO.File.Exists(file_names(0))) Then
                Me.SetInput(New System.IO.FileInfo(file_names(0)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the text of every node at any depth whose Checked state equals piChecked, without
    ''' duplicates, in pre-order. True gives the checked extensions and False the unchecked ones.
    ''' </summary>
    Private Overloads Function SelectedExtensions(ByVal piChecked As Boolean) As List(Of String)
        Dim liReturn As New List(Of String)
        For Each liNode As TreeNode In Me.TreeView1.Nodes
            SelectedExtensions(liReturn, liNode, piChecked)
        Next
        Return liReturn
    End Function

    Private Overloads Sub SelectedExtensions(ByVal piExt As List(Of String), ByVal piNode As TreeNode, ByVal piChecked As Boolean)
        If piChecked = piNode.Checked Then
            Dim liKey As String = piNode.Text
            If Not piExt.Contains(liKey) Then
                piExt.Add(liKey)
            End If
        End If
        For Each liNode As TreeNode In piNode.Nodes
            SelectedExtensions(piExt, liNode, piChecked)
        Next
    End Sub

    ''' <summary>
    ''' Extensions include the leading dot, e.g. ".TXT", so a filter must list its extensions in
    ''' that form to match, though case does not matter. The first filter in registration order
    ''' wins.
    ''' </summary>
    Private Function FindFilter( _
            ByVal piFileInfo As FileInfo) As IBackupFilter
        Dim liExt As String = piFileInfo.Extension.ToUpperInvariant()
        For Each liFilter As IBackupFilter In Me.m_BackupFilters
            For Each liSupportedExt As String In liFilter.GetExtensions
                If liExt.Equals(liSupportedExt, StringComparison.InvariantCultureIgnoreCase) Then
                    Return liFilter
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' File input: a matching filter is used, or BaseBackupFilter with a logged warning. The form
    ''' title shows the full path.
    ''' </summary>
    Private Overloads Sub SetInput(ByVal piFileInfo As FileInfo)
        m_RootFile = piFileInfo
        m_RootDir = Nothing
        Dim liExt As String = piFileInfo.Extension.ToUpperInvariant()
        m_BackupFilter = FindFilter(piFileInfo)
        If Not IsNothing(Me.m_BackupFilter) Then
            ' no problem; we have a filter
        Else
            My.Application.Log.WriteEntry(String.Format("No filter associated with {0}", liExt), TraceEventType.Warning)
            m_BackupFilter = New BaseBackupFilter
        End If
        Me.Text = piFileInfo.FullName
        ' GetFiles needs m_RootFile and m_BackupFilter, which are both set above.
        SetInput(GetFiles())
    End Sub

    ''' <summary>
    ''' Folder input always uses BaseBackupFilter; the extension-specific filters are not consulted.
    ''' </summary>
    Private Overloads Sub SetInput(ByVal piDirectory As DirectoryInfo)
        m_BackupFilter = New BaseBackupFilter
        m_RootDir = piDirectory
        m_RootFile = Nothing
        Me.Text = piDirectory.FullName
        SetInput(GetFiles())
    End Sub

    ''' <summary>
    ''' Rebuilds the tree and keeps checks across inputs. An extension starts checked if it was
    ''' checked before the rebuild or is saved in settings. With ".CS" checked before, ".TXT" saved,
    ''' and new files .cs/.txt/.md, the nodes .CS and .TXT start checked and .MD does not.
    ''' </summary>
    Private Overloads Sub SetInput(ByVal piFiles As List(Of FileInfo))
        ' This must be read before Clear below, or the previous checks are lost.
        Dim liPrevious As List(Of String) = SelectedExtensions(True)
        Me.TreeView1.Nodes.Clear()
        Dim liExt() As String = GetExtensions(piFiles)
        For Each liExtension As String In liExt
            Dim liChecked As Boolean = ( _
                liPrevious.Contains(liExtension) OrElse _
                My.Settings.SelectedExtensions.Contains(liExtension))
            Dim liNewNode As TreeNode = Me.TreeView1.Nodes.Add(liExtension)
            liNewNode.Checked = liChecked
        Next
    End Sub

    ''' <summary>
    ''' The backup root from settings, falling back to the user application-data folder when unset.
    ''' </summary>
    Private ReadOnly Property RootDir() As String
        Get
            If (String.IsNullOrEmpty(My.Settings.RootDir)) Then
                Return My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            End If
            Return My.Settings.RootDir
        End Get
    End Property

    ''' <summary>
    ''' Upper-cases and de-duplicates the extensions, then sorts them with the default string
    ''' comparer. The files a.txt, b.TXT and c.cs give {".CS", ".TXT"}.
    ''' </summary>
    Private Shared Function GetExtensions(ByVal piFiles As List(Of FileInfo)) As String()
        Dim liArray As List(Of String) = New List(Of String)
        For Each liFileInfo As FileInfo In piFiles
            Dim liKey As String = liFileInfo.Extension.ToUpperInvariant()
            If Not liArray.Contains(liKey) Then
                liArray.Add(liKey)
            End If
        Next
        liArray.Sort()
        Return liArray.ToArray()
    End Function

    ''' <summary>
    ''' Contains is case-sensitive. It matches here because the file extensions are upper-cased and
    ''' the tree texts come from GetExtensions, which also upper-cases them.
    ''' </summary>
    Private Shared Function FilterByExtension(ByVal piFiles As List(Of FileInfo), ByVal piExtensions As List(Of String)) As List(Of FileInfo)
        Dim liReturn As New List(Of FileInfo)
        For Each liFileInfo As FileInfo In piFiles
            Dim liKey As String = liFileInfo.Extension.ToUpperInvariant()
            If (piExtensions.Contains(liKey)) Then
                liReturn.Add(liFileInfo)
            End If
        Next
        Return liReturn
    End Function

    ''' <summary>
    ''' Asks the current filter for the files of the file or folder root. Unless
    ''' IgnoreAttributeArchive is set, it keeps only files with the Archive attribute that lie under
    ''' the source directory; other files are dropped, and those outside the directory are logged.
    ''' </summary>
    Private Function GetFiles() As List(Of FileInfo)
        Dim liFilter As IBackupFilter = Me.m_BackupFilter
        Dim liFilteredFiles As List(Of FileInfo)
        If Me.IsFileRoot Then
            liFilteredFiles = liFilter.GetFilesFromFile(Me.m_RootFile)
        Else
            liFilteredFiles = liFilter.GetFilesFromFolder(Me.m_RootDir)
        End If
        If Not My.Settings.IgnoreAttributeArchive Then
            Dim liDirectory As DirectoryInfo = Me.m_RootDir
            If IsNothing(liDirectory) Then
                liDirectory = Me.m_RootFile.Directory
            End If
            Dim liResult As New List(Of FileInfo)
            For Each liFileInfo As FileInfo In liFilteredFiles
                If (FileAttributes.Archive = (liFileInfo.Attributes() And FileAttributes.Archive)) Then
                    ' The appended separator keeps "C:\Work2\a.txt" from counting as inside
                    ' "C:\Work".
                    If (liFileInfo.FullName.StartsWith(liDirectory.FullName.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)) Then
                        liResult.Add(liFileInfo)
                    Else
                        My.Application.Log.WriteEntry( _
                            String.Format("Ignoring {0}", liFileInfo.FullName), _
                            TraceEventType.Information)
                    End If
                End If
            Next
            Return liResult
        Else
            Return liFilteredFiles
        End If
    End Function

    ''' <summary>
    ''' Unless OverwriteAll is set, an existing destination is replaced only when it is strictly
    ''' older than the source; equal times skip the copy. A missing destination is copied after
    ''' creating its folder. Archive is then cleared even when the copy was skipped, so the next
    ''' archive-filtered run passes the file over.
    ''' </summary>
    Private Sub Backup(ByVal piSourceFile As FileInfo, ByVal piDestFile As FileInfo)
        If Not My.Settings.OverwriteAll Then
            If piDestFile.Exists Then
                If (piDestFile.LastWriteTimeUtc < piSourceFile.LastWriteTimeUtc) Then
                    piSourceFile.CopyTo(piDestFile.FullName, True)
                End If
            Else
                piDestFile.Directory.Create()
                piSourceFile.CopyTo(piDestFile.FullName, False)
            End If
        Else
            piDestFile.Directory.Create()
            piSourceFile.CopyTo(piDestFile.FullName, True)
        End If
        If Not My.Settings.IgnoreAttributeArchive Then
            piSourceFile.Attributes = piSourceFile.Attributes And (Not FileAttributes.Archive)
        End If
    End Sub

    ''' <summary>
    ''' Split mode: each file goes to root\&lt;UTC day-of-year of its last
    ''' write&gt;\piDestDirPath\&lt;name&gt;. A file last written on day 32 lands in "...\32\name".
    ''' Only the file name is kept, so subfolders are not reproduced.
    ''' </summary>
    Private Sub Backup(ByVal piFiles As List(Of FileInfo), ByVal piDestDirRoot As DirectoryInfo, ByVal piDestDirPath As String)

        For Each liFile As FileInfo In piFiles

            Dim lastUpdated As DateTime = liFile.LastWriteTimeUtc
            Dim liDestDir = New DirectoryInfo( _
                Path.Combine( _
                    Path.Combine(piDestDirRoot.FullName, lastUpdated.DayOfYear.ToString()), _
                    piDestDirPath))
            If (Not liDestDir.Exists) Then
                liDestDir.Create()
            End If

            Dim liDestPath As String = Path.Combine( _
                liDestDir.FullName, _
                liFile.Name)

            ' perform the backup, of the file
            Backup(liFile, New FileInfo(liDestPath))

        Next

    End Sub

    ''' <summary>
    ''' Mirror mode: the destination path is piDestDir plus the file path after the source
    ''' directory. Source "C:\Work", file "C:\Work\src\a.vb" and destination "D:\B\Work" give
    ''' "D:\B\Work\src\a.vb". Files outside the source directory are logged and skipped.
    ''' </summary>
    Private Sub Backup(ByVal piFiles As List(Of FileInfo), ByVal piDestDir As DirectoryInfo)

        Dim liSourceDir As DirectoryInfo = Me.m_RootDir
        If IsNothing(liSourceDir) Then
            liSourceDir = Me.m_RootFile.Directory
        End If

        For Each liFile As FileInfo In piFiles

            If Not piDestDir.Exists Then
                piDestDir.Create()
            End If

            If (liFile.FullName.StartsWith(liSourceDir.FullName.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)) Then
                Dim liDestPath As String = piDestDir.FullName + liFile.FullName.Substring(liSourceDir.FullName.Length)
                Backup(liFile, New FileInfo(liDestPath))
            Else
                My.Application.Log.WriteEntry(String.Format("Skipping {0}", liFile.FullName), TraceEventType.Warning)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs one full backup: RootTarget, optionally a subfolder named after today's local date
    ''' (four-digit year, two-digit month, two-digit day), a fresh GetFiles listing limited to
    ''' checked extensions, a split or mirror copy, and then Explorer opened on the target.
    ''' </summary>
    Private Sub Backup()

        Dim liTargetDir As DirectoryInfo = Me.RootTarget()
        Dim liDate As DateTime = Now

        If My.Settings.IncrementalByDay Then
            liTargetDir = New DirectoryInfo(Path.Combine(liTargetDir.FullName, String.Format("{0:d4}{1:d2}{2:d2}", liDate.Year, liDate.Month, liDate.Day)))
        End If

        Dim liExtension As List(Of String) = SelectedExtensions(True)

        Dim liFiles As List(Of FileInfo) = FilterByExtension(Me.GetFiles(), liExtension)

        If Not My.Settings.SplitByDay Then
            Backup(liFiles, liTargetDir)
        Else
            ' An empty path puts the files directly in the day-of-year folders under the target.
            Backup(liFiles, liTargetDir, String.Empty)
        End If

        System.Diagnostics.Process.Start("explorer.exe", liTargetDir.FullName)

    End Sub

    Private Sub BackupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupToolStripMenuItem.Click
        Backup()
    End Sub

    Private Function AnythingChecked() As Boolean
        Return 0 < SelectedExtensions(True).Count
    End Function

    ''' <summary>
    ''' Both backup items are enabled only when the current source still exists on disk and at least
    ''' one extension is checked. The toggles mirror the settings; "overwrite older only" shows the
    ''' inverse of OverwriteAll.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim liChecked As Boolean = AnythingChecked()
        Dim liValid As Boolean = (Me.m_RootDir IsNot Nothing AndAlso Me.m_RootDir.Exists) OrElse (Me.m_RootFile IsNot Nothing AndAlso Me.m_RootFile.Exists)
        BackupToolStripMenuItem.Enabled = liValid AndAlso liChecked
        BackupToToolStripMenuItem.Enabled = liValid AndAlso liChecked
        RememberSelecToolStripMenuItem.Enabled = True
        SplitByDayToolStripMenuItem.Checked = My.Settings.SplitByDay
        IncrementalByDayToolStripMenuItem.Checked = My.Settings.IncrementalByDay
        OverwriteOlderOnlyToolStripMenuItem.Checked = Not My.Settings.OverwriteAll
        IgnoreArchiveFlagToolStripMenuItem.Checked = My.Settings.IgnoreAttributeArchive
    End Sub

    ''' <summary>
    ''' Merges the tree into the saved selection: checked extensions are added and unchecked ones
    ''' removed. Saved extensions that are absent from the current tree stay untouched.
    ''' </summary>
    Private Sub RememberSelecToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RememberSelecToolStripMenuItem.Click

        Dim liChecked As List(Of String) = SelectedExtensions(True)
        For Each liExtension As String In liChecked
            If Not My.Settings.SelectedExtensions.Contains(liExtension) Then
                My.Settings.SelectedExtensions.Add(liExtension)
            End If
        Next
        liChecked = SelectedExtensions(False)
        For Each liExtension As String In liChecked
            If My.Settings.SelectedExtensions.Contains(liExtension) Then
                My.Settings.SelectedExtensions.Remove(liExtension)
            End If
        Next

        My.Settings.Save()

    End Sub

    Private Sub IncrementalByDayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncrementalByDayToolStripMenuItem.Click
        My.Settings.IncrementalByDay = Not My.Settings.IncrementalByDay
    End Sub

    Private Sub SplitByDayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitByDayToolStripMenuItem.Click
        My.Settings.SplitByDay = Not My.Settings.SplitByDay
    End Sub

    Private Sub OverwriteOlderOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverwriteOlderOnlyToolStripMenuItem.Click
        My.Settings.OverwriteAll = Not My.Settings.OverwriteAll
    End Sub

    ''' <summary>
    ''' The chosen folder is stored as RootDir before Backup runs, because RootTarget reads it.
    ''' </summary>
    Private Sub BackupToToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupToToolStripMenuItem.Click
        Using liDialog As New FolderBrowserDialog()
            liDialog.SelectedPath = Me.RootDir
            Dim liResult As DialogResult = liDialog.ShowDialog()
            If liResult = Windows.Forms.DialogResult.OK Then
                My.Settings.RootDir = liDialog.SelectedPath
                Backup()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Joins the parts under the user application-data folder, e.g. ("Groups.xml") gives that
    ''' folder\Groups.xml.
    ''' </summary>
    Private Shared Function UserPath(ByVal ParamArray piPath As String()) As String
        Dim liTemp As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        For Each liDir As String In piPath
            liTemp = Path.Combine(liTemp, liDir)
        Next
        Return liTemp
    End Function

    Private Sub PickSelectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickSelectionToolStripMenuItem.Click
        PickSelections()
    End Sub

    Private Sub SaveSelectionsAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSelectionsAsToolStripMenuItem.Click
        SaveSelections()
    End Sub

    ''' <summary>
    ''' Builds the modal group picker shared by SaveSelections and PickSelections. Its only control
    ''' is a grid bound to the Groups table, and double-clicking a row header chooses that group.
    ''' </summary>
    Private Function CreateSelectionDialog(ByVal piDataSet As DataSet1) As Form
        Dim liForm As Form = New Form()
        liForm.Icon = Me.Icon
        liForm.FormBorderStyle = FormBorderStyle.FixedDialog
        liForm.HelpButton = False
        liForm.MinimizeBox = False
        liForm.MaximizeBox = False
        liForm.Text = "Groups"
        Dim liDataGridView As New DataGridView
        liDataGridView.ColumnHeadersVisible = False
        liDataGridView.RowHeadersVisible = True
        liDataGridView.Dock = DockStyle.Fill
        liDataGridView.AllowUserToDeleteRows = False
        liForm.Controls.Add(liDataGridView)
        liDataGridView.DataSource = piDataSet.Groups
        AddHandler liDataGridView.RowHeaderMouseDoubleClick, AddressOf RowHeaderMouseDoubleClickHandler
        Return liForm
    End Function

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog, and the group name travels back through Tag. A
    ''' current row with no bound item leaves the dialog open.
    ''' </summary>
    Private Shared Sub RowHeaderMouseDoubleClickHandler(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim liSender As DataGridView = CType(sender, DataGridView)
        Dim liForm As Form = liSender.FindForm()
        If Not IsNothing(liSender.CurrentRow.DataBoundItem) Then
            liForm.DialogResult = DialogResult.OK
            Dim liRow As DataSet1.GroupsRow = CType(DirectCast(liSender.CurrentRow.DataBoundItem, DataRowView).Row, DataSet1.GroupsRow)
            liForm.Tag = liRow.GroupName()
        End If
    End Sub

    ''' <summary>
    ''' Loads Groups.xml once. AcceptChanges marks the loaded rows as unchanged, so a later
    ''' RejectChanges undoes only edits made in a dialog.
    ''' </summary>
    Private Function ForceDataSet() As DataSet1
        If IsNothing(m_Dataset) Then
            Dim liPath As String = UserPath("Groups.xml")
            m_Dataset = New DataSet1
            If File.Exists(liPath) Then
                m_Dataset.ReadXml(liPath)
            End If
            m_Dataset.AcceptChanges()
        End If
        Return m_Dataset
    End Function

    ''' <summary>
    ''' AcceptChanges commits pending deletions before writing. The schema is written too, so
    ''' ReadXml can restore the typed tables.
    ''' </summary>
    Private Sub SaveDataset()
        Dim liDataSet As DataSet1 = Me.ForceDataSet()
        liDataSet.AcceptChanges()
        liDataSet.WriteXml(UserPath("Groups.xml"), XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' The grid allows new groups to be typed in. After a group is chosen, the row is created if it
    ''' is missing, the checked extensions are added to it and the unchecked ones deleted. Cancel
    ''' rejects all edits, and the file is rewritten either way.
    ''' </summary>
    Private Sub SaveSelections()
        Dim liDataSet As DataSet1 = Me.ForceDataSet()

        Using liForm As Form = CreateSelectionDialog(liDataSet)
            Dim liResult As DialogResult = liForm.ShowDialog()
            If DialogResult.OK = liResult Then
                Dim liGroup As String = CStr(liForm.Tag)
                Dim liRow As DataSet1.GroupsRow = liDataSet.Groups.FindByGroupName(liGroup)
                If IsNothing(liRow) Then
                    liRow = liDataSet.Groups.AddGroupsRow(liGroup)
                End If
                Dim liExt As List(Of String) = SelectedExtensions(True)
                For Each liEach As String In liExt
                    Dim liCheck As DataSet1.GroupFileExtRow = liDataSet.GroupFileExt.FindByGroupNameFileExt(liGroup, liEach)
                    If IsNothing(liCheck) Then
                        liDataSet.GroupFileExt.AddGroupFileExtRow(liRow, liEach)
                    End If
                Next
                liExt = SelectedExtensions(False)
                For Each liEach As String In liExt
                    Dim liCheck As DataSet1.GroupFileExtRow = _
                        liDataSet.GroupFileExt.FindByGroupNameFileExt(liGroup, liEach)
                    If Not IsNothing(liCheck) Then
                        liCheck.Delete()
                    End If
                Next
            Else
                liDataSet.RejectChanges()
            End If
            SaveDataset()
        End Using

    End Sub

    ''' <summary>
    ''' Sets each tree node's check to whether the chosen group lists that extension. An unknown
    ''' group leaves the checks as they are.
    ''' </summary>
    Private Sub PickSelections()
        Dim liDataSet As DataSet1 = Me.ForceDataSet()

        Using liForm As Form = CreateSelectionDialog(liDataSet)
            ' Item 0 is the grid, since CreateSelectionDialog adds no other control. It is made
            ' read-only here so picking cannot edit groups.
            Dim liDataGridView As DataGridView = CType(liForm.Controls.Item(0), DataGridView)
            liDataGridView.ReadOnly = True
            liDataGridView.AllowUserToAddRows = False
            liDataGridView = Nothing
            Dim liResult As DialogResult = liForm.ShowDialog()
            If DialogResult.OK = liResult Then
                Dim liGroup As String = CStr(liForm.Tag)
                Dim liRow As DataSet1.GroupsRow = liDataSet.Groups.FindByGroupName(liGroup)
                If Not IsNothing(liRow) Then
                    For Each liNode As TreeNode In Me.TreeView1.Nodes
                        Dim liCheck As Boolean = Not IsNothing(liDataSet.GroupFileExt.FindByGroupNameFileExt(liGroup, liNode.Text))
                        liNode.Checked = liCheck
                    Next
                End If
            End If
        End Using

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Using ABox As New AboutBox1
            ABox.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Available only for folder input. The chosen folder replaces the current input and rebuilds
    ''' the tree.
    ''' </summary>
    Private Sub ExploreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExploreToolStripMenuItem.Click
        If Not IsNothing(m_RootDir) Then
            Using liBrowser As New FolderBrowserDialog

                liBrowser.SelectedPath = m_RootDir.FullName
                Dim liResult As DialogResult = liBrowser.ShowDialog()
                If liResult = Windows.Forms.DialogResult.OK Then
                    Me.SetInput(New DirectoryInfo(liBrowser.SelectedPath))
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The same selection that Backup copies: a fresh GetFiles listing limited to the checked
    ''' extensions.
    ''' </summary>
    Public Function GetSelectedFiles() As List(Of FileInfo)
        Return FilterByExtension(Me.GetFiles(), Me.SelectedExtensions(True))
    End Function

    ''' <summary>
    ''' Toggles whether GetFiles and the file copy use the Archive attribute at all.
    ''' </summary>
    Private Sub IgnoreArchiveFlagToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IgnoreArchiveFlagToolStripMenuItem.Click
        My.Settings.IgnoreAttributeArchive = Not My.Settings.IgnoreAttributeArchive
    End Sub


End Class
