' Stand-in for WMI (System.Management), a Windows host that this machine lacks: only what
' SelectiveBackupForm.SetupCompression calls. It answers Compress with a ReturnValue and
' compresses nothing.

Public Class ManagementBaseObject

    Private ReadOnly m_Properties As New System.Collections.Generic.Dictionary(Of String, PropertyData)

    Public ReadOnly Property Properties() As System.Collections.Generic.Dictionary(Of String, PropertyData)
        Get
            Return m_Properties
        End Get
    End Property

End Class

Public Class ManagementObject
    Inherits ManagementBaseObject
    Implements System.IDisposable

    Private ReadOnly m_Path As String

    Public Sub New(ByVal path As String)
        m_Path = path
    End Sub

    ''' <summary>
    ''' Win32_Directory's Compress answers ReturnValue 0, success; any other method is not served.
    ''' </summary>
    Public Function InvokeMethod(ByVal methodName As String, ByVal inParameters As ManagementBaseObject, ByVal options As Object) As ManagementBaseObject
        If methodName <> "Compress" Then
            Throw New System.NotSupportedException(String.Format("{0} on {1}", methodName, m_Path))
        End If
        Dim liResult As New ManagementBaseObject
        liResult.Properties.Add("ReturnValue", New PropertyData(0UI))
        Return liResult
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub

End Class

Public Class PropertyData

    Private ReadOnly m_Value As Object

    Public Sub New(ByVal value As Object)
        m_Value = value
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return m_Value
        End Get
    End Property

End Class
