Imports System.IO

Namespace GeoTools
Module InputDialogs

    ''' <summary>
    ''' The run log: a text file in the user's application-data folder, one line per message.
    ''' </summary>
    Public ReadOnly Property LogPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
                                My.Application.Info.AssemblyName, "run.log")
        End Get
    End Property

    ''' <summary>
    ''' Appends a line (time, title, text) to the run log when the Options setting allows it, and
    ''' shows the text in a message box titled sTitle when bLogOnly is False and the title is not
    ''' empty. So the wizards' start/success/failure/end entries are only logged. A log that cannot
    ''' be written is skipped. Returns True.
    ''' </summary>
    Public Function ShowMessage(ByVal sMessage As String, ByVal sTitle As String, ByVal bLogOnly As Boolean) As Boolean
        If My.Settings.WriteRunLog Then
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(LogPath))
                File.AppendAllText(LogPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & sTitle & vbTab & sMessage & vbCrLf)
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        End If
        If Not bLogOnly AndAlso sTitle <> "" Then MessageBox.Show(sMessage, sTitle)
        Return True
    End Function

End Module
End Namespace
