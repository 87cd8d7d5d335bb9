Imports System.IO
Imports System.Net
Imports System.Net.Mail

''' <summary>
''' The context menu's "Email To...": zips the selected files and mails the zip to the user.
''' </summary>
Public Class EmailBackupWorker
    Implements IBackupWorker

    Public Function MenuName() As String Implements IBackupWorker.MenuName
        Return "Email To..."
    End Function

    ''' <summary>
    ''' The form is in the Tag of the menu item that sent the click.
    ''' </summary>
    Public Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs) Implements IBackupWorker.ClickHandler
        Dim liForm As SelectiveBackupForm = CType(CType(sender, ToolStripItem).Tag, SelectiveBackupForm)
        BackupFiles(liForm, liForm.GetSelectedFiles())
    End Sub

    ''' <summary>
    ''' Asks for the SMTP account. On OK the files are zipped into the temp folder under the root's
    ''' name, keeping their folders below the root folder (or the root file's folder), and sent
    ''' from and to the user with the root's name as subject. A failure shows its message.
    ''' </summary>
    Public Sub BackupFiles(ByVal piForm As SelectiveBackupForm, ByVal piFiles As List(Of FileInfo)) Implements IBackupWorker.BackupFiles
        Using liDialog As Form = New Form(), liSetup As New SmtpEmailSetup
            liDialog.Icon = piForm.Icon
            liDialog.FormBorderStyle = FormBorderStyle.FixedDialog
            liDialog.MinimizeBox = False
            liDialog.MaximizeBox = False
            liDialog.Text = MenuName()
            liDialog.ClientSize = New Size(liSetup.Width, liSetup.Height + 30)
            liSetup.Dock = DockStyle.Top
            liDialog.Controls.Add(liSetup)
            liDialog.AcceptButton = AddButton(liDialog, "OK", DialogResult.OK, 80)
            liDialog.CancelButton = AddButton(liDialog, "Cancel", DialogResult.Cancel, 160)
            If DialogResult.OK = liDialog.ShowDialog() Then
                Try
                    Dim liRoot As FileSystemInfo = piForm.RootSource()
                    Dim liFolder As DirectoryInfo = If(piForm.IsFolderRoot(), CType(liRoot, DirectoryInfo), CType(liRoot, FileInfo).Directory)
                    Dim liZipFile As String = Path.Combine(Path.GetTempPath(), liRoot.Name & ".zip")
                    Zip.ZipFolder(liFolder, piFiles, liZipFile)
                    Using liClient As New SmtpClient(liSetup.SmtpHostTextBox.Text, CInt(liSetup.SmtpPortTextBox.Text)), _
                            liMessage As New MailMessage(liSetup.UserNameTextBox.Text, liSetup.UserNameTextBox.Text, liRoot.Name, String.Empty)
                        If 0 < liSetup.UserNameTextBox.TextLength Then
                            liClient.Credentials = New NetworkCredential(liSetup.UserNameTextBox.Text, liSetup.UserPasswordTextBox.Text)
                        End If
                        liMessage.Attachments.Add(New Attachment(liZipFile))
                        liClient.Send(liMessage)
                    End Using
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, MenuName())
                End Try
            End If
        End Using
    End Sub

    Private Shared Function AddButton(ByVal piDialog As Form, ByVal piText As String, ByVal piResult As DialogResult, ByVal piLeft As Integer) As Button
        Dim liButton As New Button
        liButton.Text = piText
        liButton.DialogResult = piResult
        liButton.Location = New Point(piLeft, piDialog.ClientSize.Height - 28)
        piDialog.Controls.Add(liButton)
        Return liButton
    End Function

End Class
