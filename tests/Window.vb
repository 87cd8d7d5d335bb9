Imports System.Reflection

''' <summary>
''' Opens the program's window on a folder or file, as a drop on it does, and drives it.
''' </summary>
Friend Module Window

    Friend ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>
    ''' A new folder under the temp folder holding the given files, each holding its own name.
    ''' </summary>
    Friend Function NewFolder(ByVal ParamArray piFiles As String()) As DirectoryInfo
        Dim liFolder As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "t" & Guid.NewGuid().ToString("N").Substring(0, 8)))
        For Each liFile As String In piFiles
            Dim liPath As String = Path.Combine(liFolder.FullName, liFile)
            Directory.CreateDirectory(Path.GetDirectoryName(liPath))
            File.WriteAllText(liPath, liFile)
        Next
        Return liFolder
    End Function

    ''' <summary>
    ''' The files under the folder, relative to it, sorted.
    ''' </summary>
    Friend Function Listing(ByVal piFolder As String) As String()
        Return Directory.GetFiles(piFolder, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(piFolder.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    Friend Function Open(ByVal piPath As String) As SelectiveBackupForm
        Dim liForm As New SelectiveBackupForm
        liForm.Show()
        Drop(liForm, piPath)
        Return liForm
    End Function

    ''' <summary>
    ''' Drags the path onto the form and drops it there; returns the effect that the drag got.
    ''' </summary>
    Friend Function Drop(ByVal piForm As Form, ByVal piPath As String) As DragDropEffects
        Dim liArgs As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {piPath}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        For Each liName As String In New String() {"OnDragEnter", "OnDragDrop"}
            GetType(Control).GetMethod(liName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(piForm, New Object() {liArgs})
        Next
        Return liArgs.Effect
    End Function

    Friend Function Nodes(ByVal piForm As SelectiveBackupForm) As String()
        Return piForm.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Friend Function Ticked(ByVal piForm As SelectiveBackupForm) As String()
        Return piForm.TreeView1.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Checked).Select(Function(n) n.Text).ToArray()
    End Function

    Friend Sub Tick(ByVal piForm As SelectiveBackupForm, ByVal ParamArray piExtensions As String())
        For Each liNode As TreeNode In piForm.TreeView1.Nodes
            liNode.Checked = piExtensions.Contains(liNode.Text)
        Next
    End Sub

    Friend Function MenuItem(ByVal piForm As SelectiveBackupForm, ByVal piText As String) As ToolStripItem
        Return piForm.ContextMenuStrip1.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text.Replace("&", "") = piText)
    End Function

    ''' <summary>
    ''' Runs the action on the next modal dialog, from within that dialog's loop. Dispose the
    ''' timer returned to stop waiting.
    ''' </summary>
    Friend Function OnDialog(ByVal piAction As Action(Of Form)) As Timer
        Dim liTimer As New Timer
        liTimer.Interval = 50
        AddHandler liTimer.Tick, _
            Sub()
                Dim liDialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                If liDialog IsNot Nothing Then
                    liTimer.Dispose()
                    piAction(liDialog)
                End If
            End Sub
        liTimer.Start()
        Return liTimer
    End Function

End Module
