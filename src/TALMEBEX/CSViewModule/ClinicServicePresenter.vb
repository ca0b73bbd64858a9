Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CSViewModule.Enumerations
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services

Namespace TALMEBEX.CSViewModule

    ''' <summary>
    ''' Base of the clinic-services presenters: the family held by the data-module service, saving,
    ''' closing, the messages shown on screen, family alerts and the staff member's access.
    ''' </summary>
    Public MustInherit Class ClinicServicePresenter(Of TView)

#Region " Member Variables "
        Private _view As TView
        Private _workItem As WorkItem
#End Region

#Region " Events "
        ''' <summary>
        ''' The shell's message area listens by the topic; an empty list clears it.
        ''' </summary>
        <EventPublication("ShowErrorMessages", PublicationScope.Global)> _
        Public Event ShowErrorMessages As EventHandler(Of EventArgs(Of ClientList(Of cErrorMessage)))
#End Region

#Region " Properties "
        ''' <summary>
        ''' The screen is given once its family is loaded and before it fills its header, so the
        ''' family alerts are computed here.
        ''' </summary>
        Public Property View() As TView
            Get
                Return _view
            End Get
            Set(ByVal value As TView)
                _view = value
                UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)
            End Set
        End Property

        <ServiceDependency()> Public Property WorkItem() As WorkItem
            Get
                Return _workItem
            End Get
            Set(ByVal value As WorkItem)
                _workItem = value
            End Set
        End Property

        Private ReadOnly Property DataModuleService() As IClinicServicesDataModuleService
            Get
                Return _workItem.Services.Get(Of IClinicServicesDataModuleService)(True)
            End Get
        End Property
#End Region

#Region " Methods "
        Public Overridable Sub OnViewReady()
        End Sub

        <EventSubscription("RefreshFamily", Thread:=ThreadOption.UserInterface)> _
        Public Sub OnFamilyRefreshed(ByVal sender As Object, ByVal e As System.EventArgs)
            OnRefreshFamily()
        End Sub

        <EventSubscription("Save", Thread:=ThreadOption.UserInterface)> _
        Public Sub OnSave(ByVal sender As Object, ByVal e As System.EventArgs)
            CheckAndSave(False)
        End Sub

        ''' <summary>
        ''' Reloads the family from the data-module service, computes its alerts and rebinds the
        ''' participants to it.
        ''' </summary>
        Protected Overridable Sub OnRefreshFamily()
            DataModuleService.LoadBenefitFamily(DataModuleService.BenefitFamily.ID)
            UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)
            Dim form As BaseClass_ParticipantHeader_Navigator_Form = TryCast(_view, BaseClass_ParticipantHeader_Navigator_Form)
            If form IsNot Nothing Then form.BindParticipants()
        End Sub

        Protected Overridable Function Save() As Boolean
            SaveBenefitFamily()
            Return True
        End Function

        ''' <summary>
        ''' The save is prepared only when it is made, so a refused save leaves the screen as it was.
        ''' </summary>
        Protected Sub SaveBenefitFamily()
            PrepareToSave()
            DataModuleService.SaveBenefitFamily()
        End Sub

        Protected Overridable Sub PrepareToSave()
        End Sub

        Protected Overridable Sub PrepareToClose()
        End Sub

        ''' <summary>
        ''' The area may change once the family is saved, or when it has nothing to save.
        ''' </summary>
        Public Overridable Sub OnChangingCSUIArea(ByVal sender As Object, ByVal e As EventArgs(Of String, Boolean))
            e.Second = CheckAndSave(True)
        End Sub

        ''' <summary>
        ''' Saves: always, or with onlyWhenChanged only when the family has changes. Returns whether
        ''' the caller may go on.
        ''' </summary>
        Public Function CheckAndSave(ByVal onlyWhenChanged As Boolean) As Boolean
            If onlyWhenChanged AndAlso Not DataModuleService.HasChanges Then Return True
            Return Save()
        End Function

        Public Sub OnCloseView()
            PrepareToClose()
            Dim form As Form = TryCast(_view, Form)
            If form IsNot Nothing Then form.Close()
        End Sub

        Public Sub DisplayErrorMessages(ByVal errors As ClientList(Of cErrorMessage))
            RaiseEvent ShowErrorMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errors))
        End Sub

        ''' <summary>
        ''' A result's Message is an error-message ID; its parameters fill the message's placeholders.
        ''' </summary>
        Public Sub DisplayErrorMessages(ByVal results As ValidationResults)
            Dim service As IErrorMessageService = _workItem.Services.Get(Of IErrorMessageService)(True)
            Dim errors As New ClientList(Of cErrorMessage)
            For Each result As ValidationResult In results
                Dim errorMessage As cErrorMessage = service.GetErrorMessage(Convert.ToInt32(result.Message))
                Dim wicResult As WICValidationResult = TryCast(result, WICValidationResult)
                If wicResult IsNot Nothing Then errorMessage.PublicErrorDc = String.Format(errorMessage.PublicErrorDc, wicResult.Parameters)
                errors.Add(errorMessage)
            Next
            DisplayErrorMessages(errors)
        End Sub

        ''' <summary>
        ''' CurrentForSerial: a participant holds a serialized item when the latest history of any
        ''' item in her list is an issue (ISSD).
        ''' </summary>
        Public Sub UpdateFamilyAlerts(ByVal data As FamilyAlertUpdateData)
            If data <> FamilyAlertUpdateData.CurrentForSerial Then Return
            For Each participant As cParticipant In DataModuleService.BenefitFamily.CurrentParticipants
                Dim latest As New Dictionary(Of Guid, cSerializedInventoryItemHistory)
                For Each history As cSerializedInventoryItemHistory In participant.cSerializedInventoryItemHistoryList
                    Dim found As cSerializedInventoryItemHistory = Nothing
                    If Not history.SII_ID.Equals(Guid.Empty) AndAlso _
                        (Not latest.TryGetValue(history.SII_ID, found) OrElse history.RecordedDt >= found.RecordedDt) Then
                        latest(history.SII_ID) = history
                    End If
                Next
                participant.HasOutstandingSerializedItem = latest.Values.Any(Function(h) "ISSD".Equals(h.TransactionTypeCd))
            Next
        End Sub

        Public Function GetAccess(ByVal unit As String) As IUnitAccess
            Return GetAccess(unit, DateTime.Now)
        End Function

        Public Function GetAccess(ByVal unit As String, ByVal asOf As Date) As IUnitAccess
            Return _workItem.Services.Get(Of ILoginService)(True).GetUnitAccess(unit, asOf)
        End Function
#End Region

    End Class

End Namespace
