Namespace ETwizard
''' <summary>
''' Wizard control: a header with the title and a description line, the current page with its help
''' text beside it, and the Help, Back, Next, Finish and Cancel buttons.
''' </summary>
Public Class Wizard

    ''' <summary>Raised by the Help button.</summary>
    Public Event HelpClick()
    ''' <summary>Raised by the Cancel button.</summary>
    Public Event CancelClick()
    ''' <summary>Raised by the Next button once the next page is shown; carries that page.</summary>
    Public Event OnMoveNext(ByVal page As WizardPage)
    ''' <summary>Raised by the Finish button.</summary>
    Public Event FinishClick()

    Private m_index As Integer = -1
    Private m_startIndex As Integer

    ''' <summary>
    ''' The pages in their order. The designer also adds each page to Controls.
    ''' </summary>
    Public ReadOnly Property Pages As New List(Of WizardPage)

    ''' <summary>
    ''' The title shown in the header.
    ''' </summary>
    Public Property HelpTitle() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Index of the first page; setting it shows that page.
    ''' </summary>
    Public Property StartItemIndex() As Integer
        Get
            Return m_startIndex
        End Get
        Set(ByVal value As Integer)
            m_startIndex = value
            ShowPage(value)
        End Set
    End Property

    ''' <summary>
    ''' The page shown; Nothing before a page is shown.
    ''' </summary>
    Public ReadOnly Property CurrentPage() As WizardPage
        Get
            If m_index < 0 OrElse m_index >= Pages.Count Then Return Nothing
            Return Pages(m_index)
        End Get
    End Property

    Private Sub ShowPage(ByVal index As Integer)
        If index < 0 OrElse index >= Pages.Count Then Exit Sub
        m_index = index
        For Each page As WizardPage In Pages
            page.Visible = page Is Pages(index)
        Next
        RefreshPage()
    End Sub

    ''' <summary>
    ''' Shows the current page's help text and sets Back, Next and Finish from its flags. Back and Next
    ''' also need a page to move to.
    ''' </summary>
    Friend Sub RefreshPage()
        Dim page As WizardPage = CurrentPage
        If page Is Nothing Then Exit Sub
        lblHelpText.Text = page.HelpText
        btnBack.Enabled = page.BackEnabled AndAlso m_index > 0
        btnNext.Enabled = page.NextEnabled AndAlso m_index < Pages.Count - 1
        btnFinish.Enabled = page.FinishEnabled
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ShowPage(m_index - 1)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ShowPage(m_index + 1)
        RaiseEvent OnMoveNext(CurrentPage)
    End Sub

    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        RaiseEvent FinishClick()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent CancelClick()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        RaiseEvent HelpClick()
    End Sub
End Class
End Namespace
