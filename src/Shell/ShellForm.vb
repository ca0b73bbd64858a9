Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

''' <summary>
''' The shell window: the screen in its workspace, Save and Close (fired as topics to the
''' presenters) and the message area where the presenters' messages show.
''' </summary>
Public Class ShellForm
    Inherits Form

    Private _workItem As WorkItem
    Friend WithEvents btnSave As New Button With {.Text = "&Save", .Dock = DockStyle.Right}
    Friend WithEvents btnClose As New Button With {.Text = "&Close", .Dock = DockStyle.Right}
    Friend ReadOnly pnlWorkspace As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
    Friend ReadOnly lstMessages As New ListBox With {.Dock = DockStyle.Bottom, .Height = 64, .ForeColor = Color.DarkRed}

    Public Sub New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
        pnlButtons.Controls.Add(btnSave)
        pnlButtons.Controls.Add(btnClose)
        Controls.Add(pnlWorkspace)
        Controls.Add(lstMessages)
        Controls.Add(pnlButtons)
        Text = "Clinic Services"
        ClientSize = New Size(820, 760)
    End Sub

    <ServiceDependency()> Public WriteOnly Property WorkItem() As WorkItem
        Set(ByVal value As WorkItem)
            _workItem = value
        End Set
    End Property

    ''' <summary>
    ''' Places the screen in the workspace, grown to hold all that the screen lays out (Mono scales
    ''' it past its designed size); the shell closes with it.
    ''' </summary>
    Public Sub ShowView(ByVal view As Form)
        Text = "Clinic Services - " & view.Text
        view.Dock = DockStyle.Fill
        pnlWorkspace.Controls.Add(view)
        AddHandler view.FormClosed, Sub(sender, e) Close()
        view.Show()
        Dim extent As Size = view.Controls.Cast(Of Control)().Aggregate(view.ClientSize, Function(s, c) New Size(Math.Max(s.Width, c.Right), Math.Max(s.Height, c.Bottom)))
        ClientSize += extent - view.ClientSize
    End Sub

    <EventSubscription("ShowErrorMessages", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowErrorMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        lstMessages.Items.Clear()
        For Each errorMessage As cErrorMessage In e.Data
            lstMessages.Items.Add(errorMessage.PublicErrorDc)
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        _workItem.EventTopics("Save").Fire(Me, EventArgs.Empty, _workItem, PublicationScope.Global)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        _workItem.EventTopics("Close").Fire(Me, New EventArgs(Of Boolean)(False), _workItem, PublicationScope.Global)
    End Sub

End Class
