Imports System.IO

Namespace GeoTools
Module HelpLauncher

    ''' <summary>
    ''' Opens the help page sTopic from the help folder beside the add-in's assembly in the default
    ''' browser (GeoHelpers.GetBrowser): a topic without extension gets ".html", an empty topic opens
    ''' index.html. Without a browser the page is handed to the system. The window handle is not
    ''' needed for that. A failure is shown.
    ''' </summary>
    Public Sub OpenHTMLHelp(ByVal hWnd As Integer, ByVal sTopic As String)
        If sTopic = "" Then sTopic = "index.html"
        If Path.GetExtension(sTopic) = "" Then sTopic &= ".html"
        Dim sPage As String = Path.Combine(My.Application.Info.DirectoryPath, "help", sTopic)
        Try
            Dim sBrowser As String = GeoHelpers.GetBrowser()
            If sBrowser = "" Then
                Process.Start(sPage)
            Else
                Process.Start(sBrowser, """" & sPage & """")
            End If
        Catch ex As Exception
            InputDialogs.ShowMessage(ex.Message, "Help", False)
        End Try
    End Sub

End Module
End Namespace
