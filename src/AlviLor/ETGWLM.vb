Namespace AlviLor
''' <summary>
''' The licence manager: the registration form under its own title. No key is accepted here: every
''' key entered is refused.
''' </summary>
Public Class ETGWLM
    Inherits RegisterForm

    Public Sub New()
        Name = "ETGWLM"
        Text = "Licence manager"
        lblKey.Text = "No licence is installed. Licence key:"
        btnRegister.Text = "Apply"
    End Sub
End Class
End Namespace
