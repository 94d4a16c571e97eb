Namespace AlviLor
''' <summary>
''' Licence request: asks for a new key or takes one. No key is accepted here: every key entered is
''' refused, and no request can be sent.
''' </summary>
Public Class WGTRequestFR

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If rbEntrykey.Checked Then
            lblResult.Text = "The key is not accepted."
        Else
            lblResult.Text = "No licence can be requested here."
        End If
    End Sub
End Class
End Namespace
