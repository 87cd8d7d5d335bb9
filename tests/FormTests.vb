Imports System.ComponentModel

''' <summary>
''' The window's own jobs. Each test starts from the default settings, backing up into a new
''' folder.
''' </summary>
Partial Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test backs up into its own new folder.
    ''' </summary>
    Private ReadOnly m_Target As DirectoryInfo = NewFolder()

    Public Sub New()
        ' Mono's Reset keeps what was saved, so each setting is given its default; nothing saved
        ' for SelectedExtensions reads back as its default, as at a first start.
        My.Settings.SelectedExtensions = Nothing
        My.Settings.IncrementalByDay = False
        My.Settings.SplitByDay = False
        My.Settings.OverwriteAll = False
        My.Settings.IgnoreAttributeArchive = True
        My.Settings.RootDir = m_Target.FullName
        ' Save and then Reload make the form read these values back from storage, as it would at a
        ' fresh start.
        My.Settings.Save()
        My.Settings.Reload()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies OpenForms first, because disposing a form removes it from the collection
        ' being looped over.
        For Each liForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            liForm.Dispose()
        Next
    End Sub

    <Fact> _
    Public Sub FolderListsUpperCasedDistinctSortedExtensions()
        Using liForm As SelectiveBackupForm = Open(NewFolder("b.vb", "a.txt", "sub/c.TXT", "sub/d").FullName)
            ' The files give vb, txt, TXT and no extension. Upper-casing yields .VB, .TXT, .TXT
            ' and an empty string. The distinct values sort ordinally as "", ".TXT", ".VB".
            Assert.Equal(New String() {"", ".TXT", ".VB"}, Nodes(liForm))
        End Using
    End Sub

    <Fact> _
    Public Sub BackupCopiesTheTickedTypesKeepingSubfolders()
        ' Both a.txt and sub/c.TXT fall under the ticked .TXT, while b.vb is left out.
        Dim liSource As DirectoryInfo = NewFolder("a.txt", "b.vb", "sub/c.TXT")
        Using liForm As SelectiveBackupForm = Open(liSource.FullName)
            Tick(liForm, ".TXT")
            liForm.BackupToolStripMenuItem.PerformClick()
        End Using
        ' The copies land in a folder named after the source, inside RootDir, with sub kept.
        Assert.Equal(New String() {"a.txt", "sub/c.TXT"}, Listing(Path.Combine(m_Target.FullName, liSource.Name)))
    End Sub

    <Fact> _
    Public Sub GroupByDateGroupByDayAndOverwriteOlderOnlyChangeTheBackup()
        Dim liSource As DirectoryInfo = NewFolder("a.txt", "sub/c.TXT")
        For Each liFile As FileInfo In liSource.GetFiles("*", SearchOption.AllDirectories)
            ' A fixed write time makes the day-of-year folder known in advance: 40.
            liFile.LastWriteTimeUtc = New DateTime(2026, 2, 9, 12, 0, 0, DateTimeKind.Utc)
        Next
        Dim liTarget As String = Path.Combine(m_Target.FullName, liSource.Name)
        Using liForm As SelectiveBackupForm = Open(liSource.FullName)
            Tick(liForm, ".TXT")
            ' Group by Date: a folder for the day of the run
            liForm.IncrementalByDayToolStripMenuItem.PerformClick()
            liForm.BackupToolStripMenuItem.PerformClick()
            ' The Group by Date folder is named after the local date of the run, in yyyyMMdd form.
            Dim liToday As String = Now.ToString("yyyyMMdd")
            Assert.Equal(New String() {liToday & "/a.txt", liToday & "/sub/c.TXT"}, Listing(liTarget))
            ' Group by Day: a folder for the day of the year each file was written, no subfolders
            liForm.IncrementalByDayToolStripMenuItem.PerformClick()
            liForm.SplitByDayToolStripMenuItem.PerformClick()
            ' The earlier output is deleted so that Listing shows only this run.
            Directory.Delete(liTarget, True)
            liForm.BackupToolStripMenuItem.PerformClick()
            Assert.Equal(New String() {"40/a.txt", "40/c.TXT"}, Listing(liTarget))
            ' Overwrite Older Only, ticked by default, keeps a newer copy; unticked, it overwrites
            liForm.SplitByDayToolStripMenuItem.PerformClick()
            Dim liCopy As String = Path.Combine(liTarget, "a.txt")
            ' NewFolder wrote "a.txt" into the source file. This copy holds different text, and
            ' its write time is now, later than the fixed source time, so Overwrite Older Only
            ' keeps it.
            File.WriteAllText(liCopy, "newer")
            liForm.BackupToolStripMenuItem.PerformClick()
            Assert.Equal("newer", File.ReadAllText(liCopy))
            liForm.OverwriteOlderOnlyToolStripMenuItem.PerformClick()
            liForm.BackupToolStripMenuItem.PerformClick()
            ' Once Overwrite Older Only is unticked, the source's text "a.txt" replaces the newer
            ' copy.
            Assert.Equal("a.txt", File.ReadAllText(liCopy))
        End Using
    End Sub

    <Fact> _
    Public Sub SaveSettingsTicksTheRememberedTypesAtTheNextInput()
        Using liForm As SelectiveBackupForm = Open(NewFolder("a.txt", "b.vb").FullName)
            Tick(liForm, ".TXT")
            ' Saving the selection writes it to settings; the Reload below reads it back from
            ' storage.
            liForm.RememberSelecToolStripMenuItem.PerformClick()
        End Using
        My.Settings.Reload()
        Using liForm As SelectiveBackupForm = Open(NewFolder("c.txt", "d.vb").FullName)
            ' The new folder has other files, yet .TXT is ticked from the saved selection and .VB
            ' is not.
            Assert.Equal(New String() {".TXT"}, Ticked(liForm))
        End Using
    End Sub

    <Fact> _
    Public Sub SaveSelectionAsThenPickSelectionCarryAGroupThroughGroupsXml()
        ' Mono's grid loses rows typed into it, so the group is in Groups.xml before the dialog opens.
        Dim liGroup As String = Guid.NewGuid().ToString()
        ' The group row is written with its schema to the path that the form's private shared
        ' UserPath gives for "Groups.xml", found by reflection.
        Using liGroups As New DataSet1
            liGroups.Groups.AddGroupsRow(liGroup)
            liGroups.WriteXml(CStr(GetType(SelectiveBackupForm).GetMethod("UserPath", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke( _
                Nothing, New Object() {New String() {"Groups.xml"}})), XmlWriteMode.WriteSchema)
        End Using
        Dim liFolder As String = NewFolder("a.txt", "b.vb").FullName
        Using liForm As SelectiveBackupForm = Open(liFolder)
            Tick(liForm, ".TXT")
            ' OnDialog must be armed before the click, because the click blocks until the modal
            ' dialog closes. Its timer picks the group from inside that dialog's loop.
            OnDialog(Sub(d) ChooseGroup(d, liGroup))
            liForm.SaveSelectionsAsToolStripMenuItem.PerformClick()
        End Using
        Using liForm As SelectiveBackupForm = Open(liFolder)
            Tick(liForm, ".VB")
            OnDialog(Sub(d) ChooseGroup(d, liGroup))
            ' Picking the group replaces the ticked .VB with the .TXT that the group saved.
            liForm.PickSelectionToolStripMenuItem.PerformClick()
            Assert.Equal(New String() {".TXT"}, Ticked(liForm))
        End Using
    End Sub

    ''' <summary>
    ''' Double-clicks the header of the group's row in the groups dialog.
    ''' </summary>
    Private Shared Sub ChooseGroup(ByVal piDialog As Form, ByVal piGroup As String)
        ' This assumes the grid is the dialog's first control.
        Dim liGrid As DataGridView = CType(piDialog.Controls(0), DataGridView)
        ' Single throws unless exactly one row has the name, and the Guid makes that name unique.
        Dim liRow As Integer = liGrid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) piGroup.Equals(r.Cells(0).Value)).Index
        liGrid.CurrentCell = liGrid.Rows(liRow).Cells(0)
        ' The protected OnRowHeaderMouseDoubleClick is reached by reflection; the column index -1
        ' marks the row header.
        GetType(DataGridView).GetMethod("OnRowHeaderMouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke( _
            liGrid, New Object() {New DataGridViewCellMouseEventArgs(-1, liRow, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})
    End Sub

    <Fact> _
    Public Sub AutoUpdateGivesTrueForANewerInstallerAndFalseWhenNotModified()
        Dim liProgram As String = GetType(AutoUpdate).Assembly.Location
        Dim liWritten As DateTime = File.GetLastWriteTime(liProgram)
        ' UpdateUrl is a read-only property, so the indexer is used to set it.
        My.Settings("UpdateUrl") = "http://127.0.0.1:8000/"
        Try
            ' Back-dating the program makes the If-Modified-Since time old, so the installer is
            ' sent and the check gives True. A write time a day ahead draws Not Modified, which
            ' gives False.
            File.SetLastWriteTime(liProgram, New DateTime(2000, 1, 1))
            Assert.True(IsUpdateAvailable())
            Assert.True(File.Exists(Path.Combine(Path.GetTempPath(), "VelleDex.MSI")))
            File.SetLastWriteTime(liProgram, Now.AddDays(1))
            Assert.False(IsUpdateAvailable())
        Finally
            ' Restoring the write time and emptying UpdateUrl turns the check off again for later
            ' tests.
            File.SetLastWriteTime(liProgram, liWritten)
            My.Settings("UpdateUrl") = String.Empty
        End Try
    End Sub

    Private Shared Function IsUpdateAvailable() As Boolean
        ' The check runs on a worker thread. The event lets this thread wait up to 10 seconds for
        ' the Result, and the test fails on a timeout.
        Dim liDone As New Threading.ManualResetEvent(False)
        Dim liResult As Object = Nothing
        Call New AutoUpdate("VelleDex.MSI").StartIsUpdateAvailable( _
            Sub(sender As Object, e As RunWorkerCompletedEventArgs)
                liResult = e.Result
                liDone.Set()
            End Sub)
        Assert.True(liDone.WaitOne(10000))
        Return CBool(liResult)
    End Function

    <Fact> _
    Public Sub EachMenuItemHasAnAccessKeyOfItsOwn()
        Using liForm As SelectiveBackupForm = Open(NewFolder("a.txt").FullName)
            Dim liItems As List(Of String) = liForm.ContextMenuStrip1.Items.OfType(Of ToolStripMenuItem)().Select(Function(i) i.Text).ToList()
            ' The key is the character after the ampersand, upper-cased as AssignHotKeys does.
            Dim liKeys As List(Of Char) = liItems.Select(Function(t) Char.ToUpperInvariant(t(t.IndexOf("&"c) + 1))).ToList()
            ' Each item's text must hold exactly one ampersand.
            Assert.All(liItems, Sub(t) Assert.Equal(1, t.Count(Function(c) c = "&"c)))
            ' The counts are equal only when no two items share an access key.
            Assert.Equal(liKeys.Count, liKeys.Distinct().Count())
        End Using
    End Sub

End Class
