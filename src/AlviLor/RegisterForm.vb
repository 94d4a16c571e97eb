Namespace AlviLor
''' <summary>
''' Registration entry. No key is accepted here: every key entered is refused.
''' </summary>
Public Class RegisterForm

    Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        lblResult.Text = "The key is not accepted."
    End Sub
End Class
End Namespace
