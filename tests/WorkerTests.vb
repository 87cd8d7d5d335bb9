Imports Microsoft.Win32

''' <summary>
''' What the window registers at load: its workers and the plug-in filters beside it.
''' </summary>
Partial Public Class FormTests

    <Fact> _
    Public Sub EmailToStandsJustAboveTheSeparatorThatFollowsBackupTo()
        Using liForm As SelectiveBackupForm = Open(NewFolder("a.txt").FullName)
            Dim liItems As ToolStripItemCollection = liForm.ContextMenuStrip1.Items
            ' Items are checked by position relative to the separator, so Email To... must sit at
            ' liAt - 1 and Backup To at liAt - 2; any item placed between them fails the Same
            ' check.
            Dim liAt As Integer = liItems.IndexOf(liForm.ToolStripBackupWorkersSeparator)
            Assert.Same(MenuItem(liForm, "Email To..."), liItems(liAt - 1))
            Assert.Same(liForm.BackupToToolStripMenuItem, liItems(liAt - 2))
        End Using
    End Sub

    ''' <summary>
    ''' Needs the SMTP server of the README, keeping mail in mail/.
    ''' </summary>
    <Fact> _
    Public Sub EmailToMailsTheUserAZipOfTheTickedFiles()
        Dim liSource As DirectoryInfo = NewFolder("a.txt", "b.vb", "sub/c.TXT")
        Dim liFailed As Boolean = False
        Using liForm As SelectiveBackupForm = Open(liSource.FullName)
            ' Ticking the .TXT node takes in both a.txt and sub/c.TXT, as the zip check below
            ' expects, and leaves b.vb out.
            Tick(liForm, ".TXT")
            ' Declared outside the handler so that the message-box watcher set up inside the setup
            ' dialog can be disposed after the menu click returns.
            Dim liFailure As Timer = Nothing
            OnDialog( _
                Sub(d)
                    Dim liSetup As SmtpEmailSetup = d.Controls.OfType(Of SmtpEmailSetup)().Single()
                    liSetup.UserNameTextBox.Text = "me@example.com"
                    liSetup.SmtpHostTextBox.Text = "127.0.0.1"
                    liSetup.SmtpPortTextBox.Text = "2525"
                    ' a message box tells of a failure
                    liFailure = OnDialog( _
                        Sub(m)
                            liFailed = True
                            m.Close()
                        End Sub)
                    ' Accepting the setup sends the mail to the local server; any message box
                    ' shown after this counts as a failure.
                    CType(d.AcceptButton, Button).PerformClick()
                End Sub)
            MenuItem(liForm, "Email To...").PerformClick()
            liFailure.Dispose()
        End Using
        Assert.False(liFailed)
        ' Exactly one file in mail/new must carry a subject naming the source folder, since Single
        ' throws on none or several.
        Dim liMail As String = Directory.GetFiles(Path.Combine(Repo, "mail", "new")).Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains("Subject: " & liSource.Name))
        Assert.Contains("To: me@example.com", liMail)
        ' Captures the base64 body that follows the header line for <folder>.zip and a blank line,
        ' taking either CRLF or LF line ends.
        Dim liZip As String = Text.RegularExpressions.Regex.Match(liMail, "filename=" & liSource.Name & "\.zip\r?\n\r?\n([A-Za-z0-9+/=\r\n]+)").Groups(1).Value
        Using liArchive As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(New MemoryStream(Convert.FromBase64String(liZip)))
            ' Ordinal order puts a.txt before sub/c.TXT.
            Assert.Equal(New String() {"a.txt", "sub/c.TXT"}, liArchive.EntryFileNames.OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' ListFilter.DLL, built from Plugin/, lies beside the program.
    ''' </summary>
    <Fact> _
    Public Sub APlugInFilterBesideTheProgramServesItsExtension()
        ' The .LST class key is removed first, with no error if it is absent, so the check at the
        ' end shows that the form wrote the key.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\.LST", False)
        Dim liList As String = Path.Combine(NewFolder("a.txt", "b.vb", "sub/c.TXT").FullName, "files.lst")
        File.WriteAllLines(liList, New String() {"b.vb", "sub/c.TXT"})
        Using liForm As New SelectiveBackupForm
            liForm.Show()
            Assert.Equal(DragDropEffects.Copy, Drop(liForm, liList))
            Assert.Equal(New String() {".TXT", ".VB"}, Nodes(liForm))
        End Using
        Using liKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Classes\.LST\shell\App\command")
            ' The expected command is the program's path and %1, each in quotes, read from the
            ' key's unnamed default value.
            Assert.Equal(String.Format("""{0}"" ""%1""", GetType(SelectiveBackupForm).Assembly.Location), liKey.GetValue(""))
        End Using
    End Sub

End Class
