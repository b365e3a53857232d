''' <summary>
''' Tracks the wizard's current page and a stack of the pages visited before it, raising events so a
''' container can display whichever page is current. Moving forward pushes the outgoing page onto
''' the stack. Moving back pops it and shows a fresh instance of the same type, so that page's
''' earlier state is lost. Cancel only raises an event, and the listener decides what happens.
''' </summary>
Public Class WizzardPageManager


#Region "Events"
    Public Event CurrentPageChanged As EventHandler
    Public Event NextPageActivated As EventHandler
    Public Event PreviousPageActivated As EventHandler

    Public Event WizzardCanceld As EventHandler
#End Region

#Region "Attributes and Properties"
    Private _CurrentPage As WizzardPageBase
    Public Property CurrentPage As WizzardPageBase
        Get
            Return _CurrentPage
        End Get
        Set(value As WizzardPageBase)
            ' The outgoing page is told it is hidden before the new one is attached and shown, and
            ' the change event fires even when the new value is Nothing.
            If (_CurrentPage IsNot Nothing) Then
                _CurrentPage.WizzardPageHidden()
            End If
            _CurrentPage = value
            If (_CurrentPage IsNot Nothing) Then
                _CurrentPage.SetWizzardPageManager(Me)
                _CurrentPage.WizzardPageShown()
            End If ' CurrentPageChanged fired from within view container witch listens to this event
            RaiseEvent CurrentPageChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Private _Pages As New Stack(Of WizzardPageBase)
    Private Property Pages As Stack(Of WizzardPageBase)
        Get
            Return _Pages
        End Get
        Set(value As Stack(Of WizzardPageBase))
            _Pages = value
        End Set
    End Property

    Private _InitialPage As WizzardPageBase
    Public Property InitialPage As WizzardPageBase
        Get
            Return _InitialPage
        End Get
        Set(value As WizzardPageBase)
            _InitialPage = value
        End Set
    End Property
#End Region

#Region "Wizzard Cancel"
    Public Sub Cancel()
        RaiseEvent WizzardCanceld(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Navigation Methods"

    Public Sub GoToInitialPage()
        Pages.Clear()
        CurrentPage = InitialPage
    End Sub

    Public Sub GoToNextPage(wizzardPage As WizzardPageBase)
        If CurrentPage IsNot Nothing Then
            Pages.Push(CurrentPage)
        End If
        CurrentPage = wizzardPage
    End Sub

    Public ReadOnly Property HasPreviousPage As Boolean
        Get
            Return Pages.Count() > 0
        End Get
    End Property

    Public Sub GoToPreviousPage()
        ' Pop throws on an empty stack, so HasPreviousPage must be true first, and the page type
        ' needs a parameterless constructor for CreateInstance.
        Dim tempPage As WizzardPageBase = Pages.Pop()
        CurrentPage = Activator.CreateInstance(tempPage.GetType())
    End Sub
#End Region

End Class
