Imports System.Configuration

Namespace My

    ''' <summary>
    ''' The program's settings. UpdateUrl is application-scoped and comes from App.exe.config;
    ''' the others are the user's own.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Empty means the user's application data folder.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("")> _
        Public Property RootDir() As String
            Get
                Return CStr(Me("RootDir"))
            End Get
            Set(ByVal value As String)
                Me("RootDir") = value
            End Set
        End Property

        <UserScopedSetting(), _
         DefaultSettingValue("<?xml version=""1.0"" encoding=""utf-16""?><ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")> _
        Public Property SelectedExtensions() As Specialized.StringCollection
            Get
                Return CType(Me("SelectedExtensions"), Specialized.StringCollection)
            End Get
            Set(ByVal value As Specialized.StringCollection)
                Me("SelectedExtensions") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")> _
        Public Property IncrementalByDay() As Boolean
            Get
                Return CBool(Me("IncrementalByDay"))
            End Get
            Set(ByVal value As Boolean)
                Me("IncrementalByDay") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")> _
        Public Property SplitByDay() As Boolean
            Get
                Return CBool(Me("SplitByDay"))
            End Get
            Set(ByVal value As Boolean)
                Me("SplitByDay") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")> _
        Public Property OverwriteAll() As Boolean
            Get
                Return CBool(Me("OverwriteAll"))
            End Get
            Set(ByVal value As Boolean)
                Me("OverwriteAll") = value
            End Set
        End Property

        ''' <summary>
        ''' True by default: files here carry no Archive attribute, so False would list nothing.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property IgnoreAttributeArchive() As Boolean
            Get
                Return CBool(Me("IgnoreAttributeArchive"))
            End Get
            Set(ByVal value As Boolean)
                Me("IgnoreAttributeArchive") = value
            End Set
        End Property

        ''' <summary>
        ''' True until the settings of an earlier build have been carried forward by Upgrade.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property UpgradeRequired() As Boolean
            Get
                Return CBool(Me("UpgradeRequired"))
            End Get
            Set(ByVal value As Boolean)
                Me("UpgradeRequired") = value
            End Set
        End Property

        ''' <summary>
        ''' Where AutoUpdate looks for a newer installer; empty means no check.
        ''' </summary>
        <ApplicationScopedSetting(), DefaultSettingValue("")> _
        Public ReadOnly Property UpdateUrl() As String
            Get
                Return CStr(Me("UpdateUrl"))
            End Get
        End Property

        ''' <summary>
        ''' Mono saves a StringCollection changed in place as an empty value; assigning it to
        ''' itself makes Save write its items.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            Me.SelectedExtensions = Me.SelectedExtensions
        End Sub

    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property

    End Module

End Namespace
