Friend Class AutoHotKey

    ''' <summary>
    ''' Only shared members are used, so no instance is ever created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each item of the form's context menu, worker items included, gets as access key the
    ''' first letter or digit of its text that no earlier item took, so "Backup" and "Backup To..."
    ''' become "&amp;Backup" and "Backup &amp;To...". An item with no free character keeps its text.
    ''' </summary>
    Friend Shared Sub AssignHotKeys(ByVal piForm As SelectiveBackupForm)
        Dim liUsed As New List(Of Char)
        For Each liItem As ToolStripItem In piForm.ContextMenuStrip1.Items
            Dim liText As String = liItem.Text
            For liIndex As Integer = 0 To liText.Length - 1
                Dim liKey As Char = Char.ToUpperInvariant(liText(liIndex))
                If Char.IsLetterOrDigit(liKey) AndAlso Not liUsed.Contains(liKey) Then
                    liUsed.Add(liKey)
                    liItem.Text = liText.Insert(liIndex, "&")
                    Exit For
                End If
            Next
        Next
    End Sub

End Class
