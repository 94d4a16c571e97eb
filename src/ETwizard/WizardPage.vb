Namespace ETwizard
''' <summary>
''' One page of a Wizard: a panel that carries its help text and whether Back, Next and Finish are on.
''' </summary>
Public Class WizardPage
    Inherits System.Windows.Forms.Panel

    Private m_helpText As String = String.Empty
    Private m_backEnabled As Boolean
    Private m_nextEnabled As Boolean
    Private m_finishEnabled As Boolean

    ''' <summary>
    ''' Shown beside the page while it is the wizard's current page.
    ''' </summary>
    Public Property HelpText() As String
        Get
            Return m_helpText
        End Get
        Set(ByVal value As String)
            m_helpText = value
            RefreshWizard()
        End Set
    End Property

    ''' <summary>
    ''' Turns the wizard's Back button on while this page is current.
    ''' </summary>
    Public Property BackEnabled() As Boolean
        Get
            Return m_backEnabled
        End Get
        Set(ByVal value As Boolean)
            m_backEnabled = value
            RefreshWizard()
        End Set
    End Property

    ''' <summary>
    ''' Turns the wizard's Next button on while this page is current.
    ''' </summary>
    Public Property NextEnabled() As Boolean
        Get
            Return m_nextEnabled
        End Get
        Set(ByVal value As Boolean)
            m_nextEnabled = value
            RefreshWizard()
        End Set
    End Property

    ''' <summary>
    ''' Turns the wizard's Finish button on while this page is current.
    ''' </summary>
    Public Property FinishEnabled() As Boolean
        Get
            Return m_finishEnabled
        End Get
        Set(ByVal value As Boolean)
            m_finishEnabled = value
            RefreshWizard()
        End Set
    End Property

    ' The page sits in its wizard's Controls; a change to the current page shows at once.
    Private Sub RefreshWizard()
        Dim owner As Wizard = TryCast(Parent, Wizard)
        If owner IsNot Nothing AndAlso owner.CurrentPage Is Me Then owner.RefreshPage()
    End Sub
End Class
End Namespace
