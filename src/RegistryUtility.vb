Imports Microsoft.Win32

Friend Class RegistryUtility

    ''' <summary>
    ''' Only shared members are used, so no instance is ever created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Writes HKEY_CURRENT_USER\Software\Classes\&lt;extension&gt;\shell\&lt;assembly name&gt;\command,
    ''' which opens a file of that extension with the assembly: "&lt;location&gt;" "%1".
    ''' </summary>
    Friend Shared Sub AssociateUserCommandToFileExtension(ByVal piAssembly As Reflection.Assembly, ByVal piExtension As String)
        Dim liKeyPath As String = String.Format("Software\Classes\{0}\shell\{1}\command", piExtension, piAssembly.GetName().Name)
        Using liKey As RegistryKey = Registry.CurrentUser.CreateSubKey(liKeyPath)
            liKey.SetValue(String.Empty, String.Format("""{0}"" ""%1""", piAssembly.Location))
        End Using
    End Sub

End Class
