Namespace AlviLor
''' <summary>
''' The About box. ETGWAbout fills the licence status labels before it shows the form.
''' </summary>
Public Class AboutForm
End Class
End Namespace
