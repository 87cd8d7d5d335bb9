Imports System.ComponentModel
Imports System.IO
Imports System.Net

''' <summary>
''' Looks for an installer at UpdateUrl plus its name that is newer than the running program,
''' downloads it to the temp folder and runs it.
''' </summary>
Public Class AutoUpdate

    Private m_MsiName As String
    Private m_MsiPath As String

    Public Sub New(ByVal piMsiName As String)
        m_MsiName = piMsiName
        m_MsiPath = Path.Combine(Path.GetTempPath(), piMsiName)
    End Sub

    ''' <summary>
    ''' The handler's Result is True once a newer installer is downloaded. Not modified, an empty
    ''' UpdateUrl or any failure gives False, never an error.
    ''' </summary>
    Public Sub StartIsUpdateAvailable(ByVal piHandler As RunWorkerCompletedEventHandler)
        Dim liWorker As New BackgroundWorker
        AddHandler liWorker.DoWork, AddressOf IsUpdateAvailable
        AddHandler liWorker.RunWorkerCompleted, piHandler
        liWorker.RunWorkerAsync()
    End Sub

    Private Sub IsUpdateAvailable(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        e.Result = False
        If String.IsNullOrEmpty(My.Settings.UpdateUrl) Then
            Return
        End If
        Try
            Dim liRequest As HttpWebRequest = CType(WebRequest.Create(My.Settings.UpdateUrl & m_MsiName), HttpWebRequest)
            ' A 304 Not Modified answer throws a WebException.
            liRequest.IfModifiedSince = File.GetLastWriteTime(Me.GetType.Assembly.Location)
            Using liResponse As WebResponse = liRequest.GetResponse(), _
                    liFile As FileStream = File.Create(m_MsiPath)
                liResponse.GetResponseStream().CopyTo(liFile)
            End Using
            e.Result = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex)
        End Try
    End Sub

    Public Sub StartInstaller()
        Process.Start("msiexec.exe", String.Format("/i ""{0}""", m_MsiPath))
    End Sub

End Class
