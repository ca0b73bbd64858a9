' Declares the members a view must implement: three BindData overloads, focus and dropdown
' binding, save and close preparation, and read access to the current cBreastPump, cPregnancy and
' participants.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Public Interface IBFEquipmentView
    Sub BindData()
    Sub SetFocus()
    Sub BindDropDowns(ByVal onload As Boolean)
    ''' <summary>
    ''' This overload takes bpumpid as well as newID.
    ''' </summary>
    Sub BindData(ByVal newID As System.Guid, ByVal bpumpid As System.Guid)
    Sub BindData(ByVal newID As System.Guid)

    ReadOnly Property CurrentBreastPump() As cBreastPump
    ReadOnly Property CurrentPregnancy() As cPregnancy
    ReadOnly Property Participants() As ClientList(Of cParticipant)
    ''' <summary>
    ''' ValueSaved is the only settable property in this interface.
    ''' </summary>
    Property ValueSaved() As Boolean
    Sub BindParticipantHeaderData()
    Sub UpdateHistoryBeforeSave()
    Sub BindValues(ByVal checkval As Boolean)
    Sub PrepareToClose()
    Sub ViewPrepareToSave()
    ReadOnly Property CurrentBoundParticipant() As cParticipant


End Interface
