' Runs a hosted Windows Forms screen for breastfeeding equipment: a serialized pump issued to a
' participant for a pregnancy, its later disposition, and a grid of non-serialized supplies for
' that pump. Four binding sources form a chain, participant to pregnancy to pump to supply.
' BindData rebuilds that chain and needs the presenter to be set first. The _bBindData and
' _enableValidate flags gate the combo handlers, so they write into the current pump only after
' binding and only while adding or editing. Selection handlers keep each pump's issued and
' disposition history records in the participant's history list in step with the combos, and
' UpdateHistoryBeforeSave reconciles them before a save. Edit handlers re-run ValidateData, and
' its result enables or disables the navigators, which locks navigation while a record is invalid.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.CSViewModule.Enumerations
''' <summary>
''' The SmartPart attribute lets the CompositeUI framework treat this form as a view that it can
''' place in a workspace.
''' </summary>
<Microsoft.Practices.CompositeUI.SmartParts.SmartPartAttribute()> _
Public Class BFEquipmentView
    Inherits BaseClass_ParticipantHeader_Navigator_Form
    Implements IBFEquipmentView

#Region " Private properties"
    ''' <summary>
    ''' Set once through the Presenter property. OnLoad and most handlers use it without a null
    ''' check, so it must be injected before the form loads. The PositionChanged handlers return
    ''' early while it is still Nothing.
    ''' </summary>
    Dim _presenter As BFEquipmentViewPresenter = Nothing
    ''' <summary>
    ''' False while BindData rebuilds the binding chain and before its first run. The serial-reason,
    ''' category, type, serial-number and grid-editing handlers check it, so selection events raised
    ''' by binding do not write into the pump.
    ''' </summary>
    Dim _bBindData As Boolean = False
    ''' <summary>
    ''' Backing field for ValueSaved. Navigation and edit-start handlers clear it, and
    ''' cboSerialNumber_SelectedIndexChanged creates a new issued history only while it is False.
    ''' </summary>
    Private _saved As Boolean = False
    ''' <summary>
    ''' Category of the supply row when a category cell began editing. CellEndEdit compares against
    ''' it to decide whether the row's item type must be cleared. It starts as Guid.Empty, and
    ''' btnRemoveRow_Click sets it to Nothing.
    ''' </summary>
    Private _curCategory As Nullable(Of Guid) = Guid.Empty
    ''' <summary>
    ''' Category selected in the grid's category editor at the moment the editor is shown. It is
    ''' held across the DataSource swap in EditingControlShowing.
    ''' </summary>
    Private _curValue As cNonSerializedInventoryCategoryReadonly

#End Region

#Region "Initialize"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Hands the grid its add and remove buttons, then links bngPrimary to
        ' baseNavigatorUserControl and that to baseNavigatorBreastPump as child navigators.
        Me.grdNonSerializedItems.AddRowButton = Me.btnAddRow
        Me.grdNonSerializedItems.RemoveRowButton = Me.btnRemoveRow

        'bind Navigator object 
        Me.bngPrimary.MychildNavigator = Me.baseNavigatorUserControl
        Me.baseNavigatorUserControl.MychildNavigator = Me.baseNavigatorBreastPump

        ' A form with TopLevel False can be placed inside another container control, so this view
        ' is hosted there instead of showing as its own window.
        Me.TopLevel = False

    End Sub


    ''' <summary>
    ''' ObjectBuilder supplies a newly created presenter through this setter. The setter gives the
    ''' presenter a back-reference to this view, so both sides are wired before OnLoad runs.
    ''' </summary>
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As BFEquipmentViewPresenter
        Set(ByVal value As BFEquipmentViewPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

    ''' <summary>
    ''' The presenter is told the view is ready before the controls are locked and styled. Whatever
    ''' it loads is therefore shown read-only, with add, delete and edit switched off on
    ''' baseNavigatorUserControl.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)
        _presenter.OnViewReady()
        MakeReadOnly(True)
        Me.grdNonSerializedItems.SetGridStyle()
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = False

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns Nothing when the binding source has been released by PrepareToClose or has no
    ''' current row. SetAccess and the edit helpers test for Nothing instead of expecting an
    ''' exception.
    ''' </summary>
    Public ReadOnly Property CurrentPregnancy() As cPregnancy Implements IBFEquipmentView.CurrentPregnancy
        Get
            Dim tP As cPregnancy = Nothing
            If bsPregnancy IsNot Nothing Then
                If CurrentOf(bsPregnancy) IsNot Nothing Then
                    tP = CType(CurrentOf(bsPregnancy), cPregnancy)
                End If
            End If
            Return tP
        End Get
    End Property

    ''' <summary>
    ''' Same pattern for the pump source. Because bsBreastPump follows bsPregnancy, this is a pump
    ''' of the current pregnancy only.
    ''' </summary>
    Public ReadOnly Property CurrentBreastPump() As cBreastPump Implements IBFEquipmentView.CurrentBreastPump
        Get
            Dim tS As cBreastPump = Nothing
            If bsBreastPump IsNot Nothing Then
                If CurrentOf(bsBreastPump) IsNot Nothing Then
                    tS = CType(CurrentOf(bsBreastPump), cBreastPump)
                End If
            End If
            Return tS
        End Get
    End Property

    ''' <summary>
    ''' Exposed through the view interface. Local handlers reset it to False whenever the user moves
    ''' to another record or starts editing.
    ''' </summary>
    Public Property ValueSaved() As Boolean Implements IBFEquipmentView.ValueSaved
        Get
            Return _saved
        End Get
        Set(ByVal value As Boolean)
            _saved = value
        End Set
    End Property

    ''' <summary>
    ''' Supply row the grid is on, or Nothing when the pump has no supply rows. The grid handlers
    ''' read and clear the row's category and item through it.
    ''' </summary>
    Private ReadOnly Property CurrentBfSupply() As cBFSupply
        Get
            Dim tS As cBFSupply = Nothing
            If bsbfSupply IsNot Nothing Then
                If CurrentOf(bsbfSupply) IsNot Nothing Then
                    tS = CType(CurrentOf(bsbfSupply), cBFSupply)
                End If
            End If
            Return tS
        End Get
    End Property
#End Region

#Region "General view methods"
    ''' <summary>
    ''' Rebuilds the binding chain bsParticipant → bsPregnancy → bsBreastPump → bsbfSupply. Each
    ''' child follows its parent's Current. The sources are first pointed at Nothing (Mono takes no
    ''' type placeholder with a DataMember) so the chain is rebuilt from the top.
    ''' </summary>
    Public Sub BindData() Implements IBFEquipmentView.BindData

        ' Edit starts enabled here, but it is recomputed from the pump count once the chain is
        ' rebuilt.
        baseNavigatorBreastPump.NavigatorEditIsEnabled = True
        MakeReadOnly(True)
        SetRequiredLabel(True)
        ' Clearing the flag first keeps the combo handlers from writing to pumps while the
        ' DataSource changes below raise selection events.
        _bBindData = False
        ' Sources are detached child first, so no child is left following a parent that has
        ' already been cleared.
        bsbfSupply.DataSource = Nothing
        bsBreastPump.DataSource = Nothing
        bsPregnancy.DataSource = Nothing
        bsPregnancy.DataMember = "cPregnancyList"
        bsPregnancy.DataSource = bsParticipant
        bsBreastPump.DataMember = "cBreastPumpList"
        bsBreastPump.DataSource = bsPregnancy
        bsbfSupply.DataMember = "cBFSupplyList"
        bsbfSupply.DataSource = bsBreastPump
        ' Category IDs are filled in on the supplies before the grid receives its data source, so
        ' each row's category cell has a value when it is first displayed.
        BindBfSupplyCategory()
        Me.baseNavigatorUserControl.DisplayMember = "EffectiveDtString"
        Me.baseNavigatorUserControl.ValueMember = "ID"
        baseNavigatorBreastPump.DisplayMember = "ShortDate"
        baseNavigatorBreastPump.ValueMember = "ID"
        Me.grdNonSerializedItems.DataSource = bsbfSupply
        _bBindData = True
        Me.bngPrimary.Enabled = True
        Me.baseNavigatorUserControl.Enabled = True
        baseNavigatorBreastPump.ResetCurrent()
        baseNavigatorBreastPump.EnableNavigation = True
        ' Edit is enabled only when the current pregnancy has at least one pump; for example, 0
        ' pumps leaves it off.
        baseNavigatorBreastPump.NavigatorEditIsEnabled = bsBreastPump.List.Count > 0
        ' Recomputes category, type and item on every pump from the participant's history. The
        ' rental label is re-read afterwards because BindValues sets RentalCompany on the pump
        ' without refreshing that label.
        BindValues(True)
        lblRental.DataBindings(0).ReadValue()

    End Sub

    ''' <summary>
    ''' Stops list-change notifications and releases the three child sources. These are WithEvents
    ''' fields, so assigning Nothing also detaches their Handles-bound handlers, and none of them
    ''' run during teardown. bsParticipant is left in place.
    ''' </summary>
    Private Sub PrepareToClose() Implements IBFEquipmentView.PrepareToClose
        If Me.bsbfSupply IsNot Nothing Then
            Me.bsbfSupply.RaiseListChangedEvents = False
            Me.bsbfSupply = Nothing
        End If
        If bsBreastPump IsNot Nothing Then
            bsBreastPump.RaiseListChangedEvents = False
            bsBreastPump = Nothing
        End If
        If Me.bsPregnancy IsNot Nothing Then
            Me.bsPregnancy.RaiseListChangedEvents = False
            Me.bsPregnancy = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Rebinds, then selects the pregnancy whose ID is newID and, inside it, the pump whose ID is
    ''' bpumpid. If no pregnancy matches, the positions stay where BindData left them. If only the
    ''' pump is missing, the pregnancy is selected and the pump position stays unchanged.
    ''' </summary>
    Public Sub BindData(ByVal newID As Guid, ByVal bpumpid As Guid) Implements IBFEquipmentView.BindData
        BindData()


        Dim counter As Integer

        ' bsPregnancy lists only the current participant's pregnancies, because it is bound to the
        ' cPregnancyList member of bsParticipant.
        For counter = 0 To bsPregnancy.Count - 1
            If CType(bsPregnancy(counter), cPregnancy).ID = newID Then
                bsPregnancy.Position = counter
                Dim bCounter As Integer
                ' The pump search runs only after the pregnancy position is set, because
                ' bsBreastPump follows bsPregnancy's current item and lists only that pregnancy's
                ' pumps.
                For bCounter = 0 To bsBreastPump.Count - 1
                    If CType(bsBreastPump(bCounter), cBreastPump).ID = bpumpid Then
                        bsBreastPump.Position = bCounter
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

    End Sub

    Public Sub BindData(ByVal newID As Guid) Implements IBFEquipmentView.BindData
        'This function is used when Add button clicked from the List view
        'It has only one parameter which is Pregnancy Record ID

        BindData()

        Dim counter As Integer

        ' Linear search by ID. When nothing matches, the pregnancy position left by BindData is
        ' kept.
        For counter = 0 To bsPregnancy.Count - 1
            If CType(bsPregnancy(counter), cPregnancy).ID = newID Then
                bsPregnancy.Position = counter
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills every lookup combo from the presenter. Code combos receive the full list and the
    ''' active subset separately, through MyList and MyActiveList. The grid's item column is bound
    ''' only when onload is True.
    ''' </summary>
    Public Sub BindDropDowns(ByVal onload As Boolean) Implements IBFEquipmentView.BindDropDowns
        BindComboItems()

        cboCategoryColumn.DisplayMember = "Name"
        cboCategoryColumn.ValueMember = "ID"
        cboCategoryColumn.DataSource = _presenter.GetActiveNonSerializedCategory

        cboReason.DisplayMember = "LongDc"
        cboReason.ValueMember = "AssignedCd"
        cboReason.MyList = _presenter.GetAllReason("Breast Pump").cCodeList
        cboReason.MyActiveList = _presenter.GetActiveReason("Breast Pump").cCodeList

        cboProof.DisplayMember = "LongDc"
        cboProof.ValueMember = "AssignedCd"
        cboProof.MyList = _presenter.GetAllReason("Proof of Id").cCodeList
        cboProof.MyActiveList = _presenter.GetActiveReason("Proof of Id").cCodeList


        cboSerInvReason.DisplayMember = "LongDc"
        cboSerInvReason.ValueMember = "AssignedCd"

        ' Disposition reasons come from the Ser Inv Description code type with ISSD removed from
        ' both lists. ISSD is the transaction type this view writes when a pump is issued, so it
        ' is not offered as a disposition. For example, codes {ISSD, RTRN} leave only RTRN.
        Dim tAllReasonList As cCodeType = _presenter.GetAllReason("Ser Inv Description")
        Dim tActiveReasonList As cCodeType = _presenter.GetActiveReason("Ser Inv Description")
        Dim aReasonList As New ClientList(Of cCode)
        Dim tempItem As cCode
        For Each tempItem In tAllReasonList.cCodeList
            If Not tempItem.AssignedCd.Equals("ISSD") Then aReasonList.Add(tempItem)
        Next
        Dim aActivevalueList As New ClientList(Of cCode)
        For Each tempItem In tActiveReasonList.cCodeList
            If Not tempItem.AssignedCd.Equals("ISSD") Then aActivevalueList.Add(tempItem)
        Next
        cboSerInvReason.MyList = aReasonList
        cboSerInvReason.MyActiveList = aActivevalueList

        If onload Then
            Me.CboItem.DisplayMember = "Description"
            Me.CboItem.ValueMember = "ID"
            Me.CboItem.DataSource = _presenter.GetNonSerializedType
        End If

    End Sub

    ''' <summary>
    ''' Reloads the serialized category, type and item lists from the presenter. Navigation,
    ''' participant changes and deletes call it again so the combos match the presenter's current
    ''' lists.
    ''' </summary>
    Private Sub BindComboItems()
        cboCategory.DisplayMember = "Name"
        cboCategory.ValueMember = "ID"
        cboCategory.MyList = _presenter.GetAllSerializedCategory
        cboCategory.MyActiveList = _presenter.GetActiveSerializedCategory

        cboType.DisplayMember = "Description"
        cboType.ValueMember = "ID"
        cboType.MyList = _presenter.GetAllSerInventoryType
        cboType.MyActiveList = _presenter.GetActiveSerInventoryType

        cboSerialNumber.DisplayMember = "ProductSerialNr"
        cboSerialNumber.ValueMember = "ID"
        cboSerialNumber.DataSource = _presenter.GetSerInventoryItem
    End Sub

    ''' <summary>
    ''' For every pump of the current pregnancy, finds the history record it points to, then walks
    ''' item, type and category to set ItemId, TypeId and SerCategoryId, which the three serialized
    ''' combos display. A linked disposition history takes precedence; otherwise the issued history
    ''' is used. The first pass also snapshots the original history values into SIIHistoryValues for
    ''' CheckForChangeInBP to compare against. SavedOriginalHistoryValues keeps later passes from
    ''' overwriting that snapshot.
    ''' </summary>
    Private Sub BindValues(ByVal checkval As Boolean) Implements IBFEquipmentView.BindValues
        For Each brstPump As cBreastPump In bsBreastPump.List
            Dim SIITDispositionID As Guid = Guid.Empty
            Dim tHashtable As New Hashtable
            ' A Nullable(Of Guid) with no value prints as an empty string, so the second test
            ' catches the no-value case that Equals(Guid.Empty) does not.
            If brstPump.SIIHDisposition_ID.Equals(Guid.Empty) OrElse _
                brstPump.SIIHDisposition_ID.ToString.Equals(String.Empty) Then
                If brstPump.SIIHIssued_ID.HasValue Then
                    SIITDispositionID = brstPump.SIIHIssued_ID
                End If
            Else
                If brstPump.SIIHDisposition_ID.HasValue Then
                    SIITDispositionID = brstPump.SIIHDisposition_ID
                End If
            End If

            tHashtable.Add("ID", SIITDispositionID)
            ' When no history record matches the chosen ID, the pump is left unchanged.
            Dim pHistory As cSerializedInventoryItemHistory = CurrentParticipant.cSerializedInventoryItemHistoryList.FindFirstInTheList(tHashtable)

            If pHistory IsNot Nothing Then

                Dim itemHashtable As New Hashtable()
                itemHashtable.Add("ID", pHistory.SII_ID)
                ' The item, its type and its category are expected to be in the presenter's lists,
                ' because each result is dereferenced without a check.
                Dim Item As cSerializedInventoryItemReadOnly = _presenter.GetSerInventoryItem.FindFirstInTheList(itemHashtable)

                Dim typeHashtable As New Hashtable()
                typeHashtable.Add("ID", Item.SIT_ID)
                Dim type As cSerializedInventoryTypeReadOnly = _presenter.GetAllSerInventoryType.FindFirstInTheList(typeHashtable)
                Dim catHashtable As New Hashtable()
                catHashtable.Add("ID", type.SIC_ID)
                Dim cat As cSerializedInventoryCategoryReadOnly = _presenter.GetAllSerializedCategory.FindFirstInTheList(catHashtable)

                brstPump.SerCategoryId = cat.ID
                brstPump.TypeId = type.ID
                brstPump.ItemId = Item.ID

                ' The due date is copied, and snapshotted on the first pass, only when checkval is
                ' True and the history record has a due date.
                If Not pHistory.DueDt Is Nothing AndAlso checkval Then
                    brstPump.SerInvHistoryDueDt = pHistory.DueDt.Value.DateTime

                    If Not brstPump.SavedOriginalHistoryValues Then
                        brstPump.SIIHistoryValues = New Hashtable
                        brstPump.SIIHistoryValues.Add("DueDt", pHistory.DueDt)
                    End If
                End If

                ' DispositionCd is reset on every pass; cboSerInvReason_SelectedIndexChanged sets
                ' it again from the combo once binding is enabled.
                brstPump.DispositionCd = Nothing

                brstPump.RentalCompany = Item.RentalCompany
                ' An ISSD record means the pump is still issued, so only the issue transaction
                ' type is recorded. Any other code is a disposition, and its recorded date and
                ' comment are copied as well. In both cases the original values go into the
                ' snapshot only on the first pass.
                If pHistory.TransactionTypeCd.Equals("ISSD") Then
                    brstPump.SerInvHistoryTransactionTypeCd = pHistory.TransactionTypeCd
                    If Not brstPump.SavedOriginalHistoryValues Then
                        If brstPump.SIIHistoryValues Is Nothing Then brstPump.SIIHistoryValues = New Hashtable
                        brstPump.SIIHistoryValues.Add("TransactionType", pHistory.TransactionTypeCd)

                    End If

                Else

                    brstPump.DispositionTransactionTypeCd = pHistory.TransactionTypeCd

                    brstPump.SerInvHistoryRecordedDt = pHistory.RecordedDt.DateTime
                    brstPump.SerInvHistoryComment = pHistory.Comment

                    If Not brstPump.SavedOriginalHistoryValues Then
                        If brstPump.SIIHistoryValues Is Nothing Then brstPump.SIIHistoryValues = New Hashtable
                        brstPump.SIIHistoryValues.Add("TransactionType", pHistory.TransactionTypeCd)
                        brstPump.SIIHistoryValues.Add("RecordedDt", pHistory.RecordedDt)
                        brstPump.SIIHistoryValues.Add("Comment", pHistory.Comment)
                    End If

                End If
                If Not brstPump.SavedOriginalHistoryValues Then brstPump.SavedOriginalHistoryValues = True
                ' When the history record was modified later than the pump, the pump takes the
                ' history's modified date and user, so its audit fields show the later of the two.
                If pHistory.LocalModifiedDt.CompareTo(brstPump.LocalModifiedDt) > 0 Then
                    brstPump.LocalModifiedDate = pHistory.LocalModifiedDate
                    brstPump.ModifiedUserName = pHistory.ModifiedUserName
                End If
            End If
        Next

        ' Pushes the IDs just written into the three bound combos.
        cboCategory.DataBindings(0).ReadValue()
        cboType.DataBindings(0).ReadValue()
        cboSerialNumber.DataBindings(0).ReadValue()

    End Sub
    ''' <summary>
    ''' For each supply of the current pump, looks up its item type and sets CategoryId from that
    ''' type's category, which gives the grid's category column a value for existing rows. A supply
    ''' whose type is not found keeps its CategoryId. Once a type is found, its category is expected
    ''' to exist.
    ''' </summary>
    Private Sub BindBfSupplyCategory()

        If (CurrentBreastPump IsNot Nothing) Then
            For Each bfsupply As cBFSupply In CurrentBreastPump.cBFSupplyList
                Dim tHash As New Hashtable
                tHash.Add("ID", bfsupply.NSIT_ID)
                Dim type As cNonSerializedInventoryTypeReadonly = _presenter.GetNonSerializedType.FindFirstInTheList(tHash)
                If type IsNot Nothing Then
                    Dim catHashtable As New Hashtable()
                    catHashtable.Add("ID", type.NSIC_ID)
                    Dim cat As cNonSerializedInventoryCategoryReadonly = _presenter.GetAllNonSerializedCategory.FindFirstInTheList(catHashtable)
                    bfsupply.CategoryId = cat.ID
                    Me.cboCategoryColumn.Selected = True

                End If
            Next
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Access is computed before the base class shows the form, from whichever pump is current at
    ''' that moment.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        SetAccess(CurrentBreastPump)
        MyBase.OnShown(e)

    End Sub
#Region "Set Security privilege"
    ''' <summary>
    ''' Gets this screen's unit privileges and combines them with the record state into the pump
    ''' navigator's add, edit and delete switches. An existing pump passes its insert time,
    ''' converted to local time; with no pump, the overload without a date is used.
    ''' </summary>
    Private Sub SetAccess(ByVal currentItem As cBreastPump)
        Dim accessPriv As IUnitAccess
        If currentItem IsNot Nothing Then
            accessPriv = _presenter.GetAccess("ED BF Equipment", currentItem.InsertDt.ToLocalTime)
        Else
            accessPriv = _presenter.GetAccess("ED BF Equipment")
        End If
        If accessPriv IsNot Nothing Then
            ' Add needs CanAdd, a participant who is not an infant, a child or not breastfeeding,
            ' and a current pregnancy. Edit needs CanEdit, a participant who is not an infant or
            ' child, a pregnancy with at least one pump, and a current pump. Delete needs the Add
            ' conditions plus a current pump and pumps in the list. Example: CanEdit True for a
            ' participant who is not breastfeeding and has one pump turns Edit on and leaves Add
            ' and Delete off.
            _canAdd = accessPriv.CanAdd _
                        AndAlso CurrentParticipant IsNot Nothing _
                        AndAlso Not (CurrentParticipant.IsInfant Or CurrentParticipant.IsChild Or CurrentParticipant.IsNotBreastfeeding) _
                        AndAlso CurrentPregnancy IsNot Nothing

            _canEdit = accessPriv.CanEdit _
                        AndAlso CurrentParticipant IsNot Nothing _
                        AndAlso Not (CurrentParticipant.IsInfant Or CurrentParticipant.IsChild) _
                        AndAlso CurrentPregnancy IsNot Nothing _
                        AndAlso CurrentPregnancy.cBreastPumpList.Count > 0 _
                        AndAlso CurrentBreastPump IsNot Nothing

            _canDelete = accessPriv.CanDelete _
                                AndAlso CurrentParticipant IsNot Nothing _
                                AndAlso Not (CurrentParticipant.IsInfant Or CurrentParticipant.IsChild Or CurrentParticipant.IsNotBreastfeeding) _
                                AndAlso CurrentPregnancy IsNot Nothing _
                                AndAlso CurrentBreastPump IsNot Nothing _
                                AndAlso CurrentPregnancy.cBreastPumpList.Count > 0
        Else
            ' With no privilege object, all three actions are off.
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If

        baseNavigatorBreastPump.SetSecurity(_canAdd, _canEdit, _canDelete)
    End Sub
#End Region

    ''' <summary>
    ''' Access is based on the new participant's first pregnancy and that pregnancy's first pump,
    ''' not on the pump currently bound.
    ''' </summary>
    Protected Overrides Sub ParticipantHeaderCurrentChanged()
        If CurrentParticipant IsNot Nothing AndAlso CurrentParticipant.cPregnancyList.Count > 0 Then
            If CurrentParticipant.cPregnancyList(0).cBreastPumpList.Count > 0 Then
                SetAccess(CurrentParticipant.cPregnancyList(0).cBreastPumpList(0))
            Else
                SetAccess(Nothing)
            End If
        Else
            SetAccess(Nothing)
        End If

        ' Every participant change returns the view to read-only.
        MakeReadOnly(True)
    End Sub
#Region "Navigator event methods"
    ''' <summary>
    ''' Locks pregnancy and pump navigation for infants, children and participants who are not
    ''' breastfeeding, and unlocks it for everyone else.
    ''' </summary>
    Private Sub EnableDisableControls()
        If CurrentParticipant.IsInfant Or CurrentParticipant.IsChild Or CurrentParticipant.IsNotBreastfeeding Then

            baseNavigatorUserControl.Enabled = False
            baseNavigatorBreastPump.EnableNavigation = False

        Else
            baseNavigatorUserControl.Enabled = True
            baseNavigatorBreastPump.EnableNavigation = True
        End If
    End Sub
    ''' <summary>
    ''' For eligible participants, Edit and Delete follow whether bsBreastPump has rows, and pump
    ''' navigation is turned off when no pregnancy is current. For ineligible participants, Add and
    ''' Delete are disabled and Edit is left as it was.
    ''' </summary>
    Private Sub EnabledEditandDelete()

        If Not (CurrentParticipant.IsInfant Or CurrentParticipant.IsChild Or CurrentParticipant.IsNotBreastfeeding) Then

            If bsBreastPump.List.Count = 0 Then
                baseNavigatorBreastPump.NavigatorEditIsEnabled = False
                baseNavigatorBreastPump.NavigatorDeleteIsEnabled = False
            Else
                baseNavigatorBreastPump.NavigatorEditIsEnabled = True
                baseNavigatorBreastPump.NavigatorDeleteIsEnabled = True

            End If

            If CurrentPregnancy Is Nothing Then
                baseNavigatorBreastPump.EnableNavigation = False
            Else
                Me.bngPrimary.Enabled = True
                Me.baseNavigatorUserControl.Enabled = True
                If CurrentPregnancy.cBreastPumpList.Count > 0 Then
                    baseNavigatorBreastPump.EnableNavigation = True
                    baseNavigatorBreastPump.NavigatorEditIsEnabled = True
                    baseNavigatorBreastPump.NavigatorDeleteIsEnabled = True

                End If
            End If
        Else
            baseNavigatorBreastPump.NavigatorAddIsEnabled = False
            baseNavigatorBreastPump.NavigatorDeleteIsEnabled = False

        End If
    End Sub
#End Region

#Region "Add New is clicked from Navigation"

    Protected Overrides Sub OnAddNewItemClick()

        MyBase.OnAddNewItemClick()

    End Sub

    ''' <summary>
    ''' Unlocks every input and turns off Edit on baseNavigatorUserControl while a pump is being
    ''' edited.
    ''' </summary>
    Protected Overrides Sub OnEditItemClick()
        MyBase.OnEditItemClick()
        MakeReadOnly(False)
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
    End Sub

    Private Sub bsPregnancy_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsPregnancy.PositionChanged
        If _presenter Is Nothing Then Return ' Mono raises list events inside InitializeComponent

        ' Moving to another pregnancy clears the saved flag and recomputes access from the pump
        ' now current under it, or with no pump when it has none.
        ValueSaved = False
        If CurrentBreastPump IsNot Nothing Then
            SetAccess(CurrentBreastPump)

        Else
            SetAccess(Nothing)
        End If
    End Sub
    Private Sub bsParticipant_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsParticipant.PositionChanged
        If _presenter Is Nothing Then Return ' Mono raises list events inside InitializeComponent
        ' A different participant has different histories, so the serialized lists are reloaded
        ' and every pump's IDs are recomputed.
        ValueSaved = False
        BindComboItems()
        BindValues(True)
    End Sub
#End Region

#Region "Enable Disable Controls"
    Public Sub SetFocus() Implements IBFEquipmentView.SetFocus
        Me.txtFocus.Focus()
    End Sub

    ''' <summary>
    ''' Applies one read-only state to every input and sets TabStop to match, so keyboard navigation
    ''' skips locked controls. Required markers are cleared only when locking; when unlocking, the
    ''' caller decides which markers to show. The date label's marker is always cleared here, and
    ''' only SetReasonRequired sets it again.
    ''' </summary>
    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean)
        cboCategory.ReadOnly = value
        cboType.ReadOnly = value
        DtReturnDate.ReadOnly = value
        cboSerialNumber.ReadOnly = value
        cboReason.ReadOnly = value
        grdNonSerializedItems.ReadOnly = value
        cboProof.ReadOnly = value
        txtContact1.ReadOnly = value
        txtContact2.ReadOnly = value
        txtContact3.ReadOnly = value
        txtContact1.TabStop = Not value
        txtContact2.TabStop = Not value
        txtContact3.TabStop = Not value
        cboSerInvReason.ReadOnly = value
        cboSerInvReason.TabStop = Not value
        dtDate.ReadOnly = value
        txtComment.ReadOnly = value
        txtComment.TabStop = Not value
        btnSignature.Enabled = Not value

        If value = True Then
            SetRequiredLabel(value)
        End If
        Me.extBase.SetRequired(lblDate, False)

    End Sub
    ''' <summary>
    ''' The parameter is the read-only state, so the markers are its inverse: SetRequiredLabel(True)
    ''' clears all six markers and SetRequiredLabel(False) shows them.
    ''' </summary>
    Private Sub SetRequiredLabel(ByVal value As Boolean)

        extBase.SetRequired(lblType, Not value)
        extBase.SetRequired(lblContact, Not value)
        extBase.SetRequired(lblSerialNumber, Not value)
        extBase.SetRequired(lblReason, Not value)
        extBase.SetRequired(lblProofofIdentity, Not value)
        extBase.SetRequired(lblContact1, Not value)
    End Sub
    Private Sub SetReasonRequired()

        ' Index 0 counts as no reason chosen, and any later index makes the date required. For
        ' example, index 2 marks lblDate required and index 0 clears it.
        If cboSerInvReason.SelectedIndex > 0 Then
            Me.extBase.SetRequired(lblDate, True)
        Else
            Me.extBase.SetRequired(lblDate, False)
        End If
    End Sub

    'Defect# 6069 Fix - To refresh the participant header information when the 
    '                   participant UnitEntryDt is modified in demographics

    Public Sub BindParticipantHeaderData() Implements IBFEquipmentView.BindParticipantHeaderData
        BindParticipantData()
    End Sub
#End Region


    Public ReadOnly Property Participants() As ClientList(Of cParticipant) Implements IBFEquipmentView.Participants

        Get
            ' Returns whatever participant list bsParticipant is bound to.
            Return bsParticipant.DataSource
        End Get
    End Property

    Protected Overrides Sub OnMoveNextItemClick()
        MyBase.OnMoveNextItemClick()
        ' The serialized lists are reloaded after the base class has moved.
        BindComboItems()
    End Sub

    Protected Overrides Sub OnMovePreviousItemClick()
        MyBase.OnMovePreviousItemClick()
        BindComboItems()
    End Sub

    Private Sub baseNavigatorBreastPump_DoValidation(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorBreastPump.DoValidation
        ' Moving focus onto txtFocus takes it away from the editor the user was in, so Windows
        ' Forms validates and commits that control before the navigator acts.
        Me.txtFocus.Focus()
    End Sub

    ''' <summary>
    ''' Order matters here. MakeReadOnly(False) unlocks everything, then MakeIssuanceGrpReadonly
    ''' relocks type and serial number and limits category, return date and reason to match the
    ''' chosen category. Required markers are shown only when a category is selected, and the date
    ''' marker follows the current reason.
    ''' </summary>
    Private Sub baseNavigatorBreastPump_EditItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorBreastPump.EditItemClick
        OnEditItemClick()
        _enableValidate = True
        ValueSaved = False
        baseNavigatorBreastPump.NavigatorEditIsEnabled = False
        MakeReadOnly(False)
        MakeIssuanceGrpReadonly()
        ' SelectedValue is expected to be non-null here. Guid.Empty is the blank category entry,
        ' and with it the disposition reason, date and comment stay locked.
        If cboCategory.SelectedValue.Equals(Guid.Empty) Then
            cboSerInvReason.ReadOnly = True
            dtDate.ReadOnly = True
            txtComment.ReadOnly = True
            txtComment.TabStop = Not txtComment.ReadOnly
        End If
        If cboCategory.SelectedIndex <> 0 Then SetRequiredLabel(False)
        SetReasonRequired()
    End Sub

#Region "EditItem and ListChanged"
    ''' <summary>
    ''' While editing, type and serial number are always locked. With a category chosen (index other
    ''' than 0), the category is locked and return date and reason are opened; with none, only the
    ''' category is open. A pump that already has a disposition also keeps the disposition reason,
    ''' date and comment locked.
    ''' </summary>
    Private Sub MakeIssuanceGrpReadonly()
        cboType.ReadOnly = True
        cboSerialNumber.ReadOnly = True
        If cboCategory.SelectedIndex <> 0 Then
            cboCategory.ReadOnly = True
            DtReturnDate.ReadOnly = False
            cboReason.ReadOnly = False
        Else
            cboCategory.ReadOnly = False
            DtReturnDate.ReadOnly = True
            cboReason.ReadOnly = True
        End If
        If CurrentBreastPump IsNot Nothing AndAlso CurrentBreastPump.DispositionTransactionTypeCd IsNot Nothing Then
            cboSerInvReason.ReadOnly = True
            dtDate.ReadOnly = True
            txtComment.ReadOnly = True
            txtComment.TabStop = Not txtComment.ReadOnly
        End If
    End Sub
    Private Sub bsBreastPump_BindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.BindingCompleteEventArgs) Handles bsBreastPump.BindingComplete

    End Sub
    ''' <summary>
    ''' A new pump being added is validated on every currency change, and navigation is locked while
    ''' it is invalid. An existing pump reloads its history values only outside add or edit, because
    ''' BindValues overwrites SerCategoryId, TypeId, ItemId and DispositionCd and would discard
    ''' unsaved choices. Its supply categories are refreshed in both cases.
    ''' </summary>
    Private Sub bsBreastPump_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsBreastPump.CurrentChanged
        If CurrentBreastPump IsNot Nothing Then

            If _enableValidate AndAlso CurrentBreastPump.isNew Then

                Dim bEnable As Boolean = ValidateData()
                Me.baseNavigatorUserControl.Enabled = bEnable
                Me.bngPrimary.Enabled = bEnable
                baseNavigatorBreastPump.EnableNavigation = bEnable
                UpdateParticipantHeader()

            End If
            If Not CurrentBreastPump.isNew Then
                If Not _enableValidate Then
                    BindValues(True)

                End If
                BindBfSupplyCategory()
            End If
        End If
    End Sub
    ''' <summary>
    ''' While adding or editing, each item change copies the pump's edited due date onto its issued
    ''' history record in the participant's list. It then re-validates, and the result drives every
    ''' navigator.
    ''' </summary>
    Private Sub bsBreastPump_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsBreastPump.ListChanged
        If _presenter IsNot Nothing And bsBreastPump.List.Count > 0 Then
            If _enableValidate AndAlso e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged Then
                Dim tHashtable As New Hashtable
                tHashtable.Add("Id", CurrentBreastPump.SIIHIssued_ID)
                Dim pHistory As cSerializedInventoryItemHistory = _
                    CurrentParticipant.cSerializedInventoryItemHistoryList.FindFirstInTheList(tHashtable)

                If pHistory IsNot Nothing AndAlso CurrentBreastPump.SerInvHistoryDueDt IsNot Nothing Then
                    pHistory.DueDt = CurrentBreastPump.SerInvHistoryDueDt
                End If

                Dim bEnable As Boolean = ValidateData()
                Me.baseNavigatorUserControl.Enabled = bEnable
                baseNavigatorBreastPump.NavigatorEditIsEnabled = bEnable
                Me.bngPrimary.Enabled = bEnable
                baseNavigatorBreastPump.EnableNavigation = bEnable
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the presenter's Validate on the current pump and its supplies, passing Nothing when the
    ''' pump has no supplies. With no current pump, or a participant who is an infant, a child or
    ''' not breastfeeding, it reaches End Function and returns the Boolean default, False, which
    ''' keeps navigation locked.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If CurrentBreastPump IsNot Nothing Then
            Dim bEnable As Boolean = False
            If Not (CurrentParticipant.IsInfant Or CurrentParticipant.IsChild Or CurrentParticipant.IsNotBreastfeeding) Then

                If CurrentBreastPump.cBFSupplyList.Count > 0 Then
                    bEnable = _presenter.Validate(CurrentBreastPump, CurrentBreastPump.cBFSupplyList)
                Else
                    bEnable = _presenter.Validate(CurrentBreastPump, Nothing)
                End If
                Return bEnable
            End If
        End If

    End Function
#End Region

#Region "Delete Item Clicked"
    ''' <summary>
    ''' After confirmation, the pump, its supplies and its history records go onto deleted lists for
    ''' the save to process, and the pump leaves the live lists. An unsaved signature image is
    ''' dropped first, while the pump is still current.
    ''' </summary>
    Private Sub baseNavigatorBreastPump_DeleteItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorBreastPump.DeleteItemClick
        Dim confirmed As Boolean = _presenter.GetDeleteConfirmation()
        If confirmed Then
            DeleteSignatureImage()
            baseNavigatorBreastPump.CurrentlyAdding = False
            baseNavigatorBreastPump.CurrentlyEditing = False
            _enableValidate = False
            Dim tBreastPump As cBreastPump = CType(bsBreastPump.List(bsBreastPump.Position), cBreastPump)

            ' Supplies are copied to the deleted list here and removed from cBFSupplyList in a
            ' later loop, because removing items from the list being enumerated would break the
            ' For Each.
            For Each bfsupply As cBFSupply In tBreastPump.cBFSupplyList
                tBreastPump.cBFSupplyDeletedList.Add(bfsupply)
            Next

            ' Only histories whose Part_ID matches the pregnancy's participant are considered. The
            ' issued record is queued for deletion. The disposition record is checked against the
            ' deleted list first, so it is queued only once.
            For Each x As cSerializedInventoryItemHistory In CurrentParticipant.cSerializedInventoryItemHistoryList
                If x.Part_ID.Equals(Me.CurrentPregnancy.Part_ID) Then
                    If tBreastPump.SIIHIssued_ID = x.ID Then
                        CurrentParticipant.cSerializedInventoryItemHistoryDeletedList.Add(x)
                    End If

                    ' SL-20733
                    If Not tBreastPump.SIIHDisposition_ID.ToString.Equals(String.Empty) AndAlso _
                        Not tBreastPump.SIIHDisposition_ID.Equals(Guid.Empty) Then
                        Dim pDispositionHistory As cSerializedInventoryItemHistory = Nothing
                        Dim dhHashtable As New Hashtable
                        dhHashtable.Add("Id", tBreastPump.SIIHDisposition_ID)
                        pDispositionHistory = CurrentParticipant.cSerializedInventoryItemHistoryDeletedList.FindFirstInTheList(dhHashtable)

                        If pDispositionHistory Is Nothing AndAlso tBreastPump.SIIHDisposition_ID = x.ID Then CurrentParticipant.cSerializedInventoryItemHistoryDeletedList.Add(x)
                    End If

                End If

            Next

            ' Removal from the live history list happens in its own loop for the same reason as
            ' the supplies: the list being enumerated is not modified.
            For Each x As cSerializedInventoryItemHistory In CurrentParticipant.cSerializedInventoryItemHistoryDeletedList
                CurrentParticipant.cSerializedInventoryItemHistoryList.Remove(x)
            Next

            For Each bfsupply As cBFSupply In tBreastPump.cBFSupplyDeletedList

                tBreastPump.cBFSupplyList.Remove(bfsupply)
            Next

            CurrentPregnancy.cBreastPumpDeletedList.Add(tBreastPump)
            ' Through the source first: Mono's BindingSource reports no removal of an item already gone.
            bsBreastPump.Remove(tBreastPump)
            CurrentPregnancy.cBreastPumpList.Remove(tBreastPump)
            ' Refreshing both currency managers makes the pump and supply views reflect the
            ' removal. When pumps remain, the first one becomes current.
            bsBreastPump.CurrencyManager.Refresh()
            bsbfSupply.CurrencyManager.Refresh()
            If bsBreastPump.List.Count > 0 Then

                cboSerialNumber.DataBindings(0).ReadValue()
                bsBreastPump.MoveFirst()
            End If
            bsBreastPump.ResetBindings(False)
            MakeReadOnly(True)
            _presenter.ClearMessages()

            ' Returns to browse state: any pending grid row error is dropped and all navigators
            ' are enabled.
            grdNonSerializedItems.RowValid = True
            Me.baseNavigatorUserControl.Enabled = True
            Me.bngPrimary.Enabled = True
            baseNavigatorBreastPump.EnableNavigation = True
            SetRequiredLabel(True)

            ' The header, the serialized lists and the pump IDs are recomputed because the deleted
            ' pump's histories are gone.
            UpdateParticipantHeader()
            BindComboItems()
            BindValues(True)

        End If


    End Sub

    ''' <summary>
    ''' Creates the new pump through the presenter for the current pregnancy and participant, adds
    ''' it, and makes it current, so a pregnancy must be current. Setting _enableValidate first
    ''' turns on validation in the currency and list handlers that this add triggers. Everything
    ''' below the category stays locked until a category is picked, and
    ''' cboCategory_SelectionChangeCommitted then opens those fields.
    ''' </summary>
    Private Sub bsBreastPump_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsBreastPump.AddingNew


        _enableValidate = True

        ValueSaved = False
        MakeReadOnly(False)
        cboType.ReadOnly = True
        cboSerialNumber.ReadOnly = True
        e.NewObject = _presenter.CreateBreastPump(Me.CurrentPregnancy.ID, CurrentParticipant.ID)
        bsBreastPump.Add(e.NewObject)

        bsBreastPump.MoveLast()

        DtReturnDate.ReadOnly = True
        cboReason.ReadOnly = True

        cboSerInvReason.ReadOnly = True

      
        dtDate.ReadOnly = True
        txtComment.ReadOnly = True
        txtComment.TabStop = Not txtComment.ReadOnly
        cboCategory.Focus()
        ' Remove is usable only when the pump already has supply rows; for example, 0 rows leaves
        ' it off.
        btnRemoveRow.Enabled = bsbfSupply.Count > 0

    End Sub


    ''' <summary>
    ''' Only a signature captured in this session (isNew) is removed from the presenter's data. One
    ''' that has already been saved is left in place.
    ''' </summary>
    Private Sub DeleteSignatureImage()

        If CurrentBreastPump IsNot Nothing Then
            Dim tHashtable As New Hashtable()
            tHashtable.Add("ID", CurrentBreastPump.SI_ID)
            Dim sImage As cSignatureImage = _presenter.Data.cSignatureImageList.FindFirstInTheList(tHashtable)
            If sImage IsNot Nothing Then
                If sImage.isNew Then
                    _presenter.Data.cSignatureImageList.Remove(sImage)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reports whether a pump needs its history reconciled. New or changed pumps always do.
    ''' Otherwise the disposition type is compared with the TransactionType snapshot taken by
    ''' BindValues: snapshot RTRN with current RTRN gives False, and snapshot RTRN with current
    ''' Nothing gives True. An unchanged pump with no snapshot gives False.
    ''' </summary>
    Private Function CheckForChangeInBP(ByVal item As cBreastPump) As Boolean
        Dim changeInData As Boolean = False
        If item.isNew OrElse item.isChanged Then
            changeInData = True
        Else
            If item.SIIHistoryValues IsNot Nothing Then
                Dim aDisposition As String = Nothing
                If item.SIIHistoryValues("TransactionType") IsNot Nothing Then
                    aDisposition = CStr(item.SIIHistoryValues("TransactionType"))
                End If
                ' When the snapshot holds no code, a change is any disposition that now exists.
                If aDisposition Is Nothing Then
                    If Not item.DispositionTransactionTypeCd Is Nothing Then
                        changeInData = True
                    End If
                Else
                    If item.DispositionTransactionTypeCd Is Nothing Then
                        changeInData = True
                    Else
                        If Not item.DispositionTransactionTypeCd.EqualsMe(aDisposition) Then changeInData = True
                    End If
                End If
            End If
        End If
        Return changeInData
    End Function

#End Region
    ''' <summary>
    ''' Called before a save to turn each changed pump's issue and disposition fields into history
    ''' records on its participant. It covers every pump of every pregnancy of every loaded
    ''' participant. For each pump that CheckForChangeInBP flags, it finds the disposition and
    ''' issued histories, then creates a disposition record, updates one, or updates the issued
    ''' record.
    ''' </summary>
    Public Sub UpdateHistoryBeforeSave() Implements IBFEquipmentView.UpdateHistoryBeforeSave
        If _presenter.Data IsNot Nothing Then
            For Each tParticipant As cParticipant In _presenter.Data.CurrentParticipants
                For Each tPreg As cPregnancy In tParticipant.cPregnancyList
                    For Each bPump As cBreastPump In tPreg.cBreastPumpList
                        If CheckForChangeInBP(bPump) Then
                            'Figure out change type
                            Dim pCategoryID As Guid = Guid.Empty
                            ' No category means the pump no longer holds a serialized item. The
                            ' issued ID is kept in pCategoryID for the removal at the end, and
                            ' both links are cleared; SIIHIssued_ID must have a value here.
                            ' Example: issued {H1} makes pCategoryID H1, sets both IDs to
                            ' Guid.Empty, and the final step removes H1 from the participant's
                            ' list.
                            If bPump.SerCategoryId.Equals(Guid.Empty) Then
                                ' Saving the issued history ID in a temp variable to be used later while deleting the temp history object
                                ' which was created when the category is changed from Serialized to Non Serialized
                                pCategoryID = bPump.SIIHIssued_ID.Value
                                bPump.SIIHIssued_ID = Guid.Empty
                                bPump.SIIHDisposition_ID = Guid.Empty
                            End If
                            Dim tReason As String = Nothing
                            tReason = bPump.DispositionTransactionTypeCd

                            'Get Issued history object first
                            Dim tHistoryDisp As cSerializedInventoryItemHistory = Nothing
                            Dim tHistoryIssued As cSerializedInventoryItemHistory = Nothing
                            Dim tHistoryIssuedSaved As cSerializedInventoryItemHistory = Nothing

                            Dim tghashtable As New Hashtable
                            ' With no disposition link, the disposition search runs with an empty
                            ' criteria table.
                            If bPump.SIIHDisposition_ID.HasValue AndAlso Not bPump.SIIHDisposition_ID.Equals(Guid.Empty) Then
                                tghashtable.Add("ID", bPump.SIIHDisposition_ID)
                            End If

                            bPump.FilteredHistoryList.FindFirstInTheList(tghashtable, tHistoryDisp)
                            If bPump.SIIHIssued_ID.HasValue AndAlso Not bPump.SIIHIssued_ID.Equals(Guid.Empty) Then
                                Dim ghashtable As New Hashtable
                                ghashtable.Add("ID", bPump.SIIHIssued_ID)
                                bPump.FilteredHistoryList.FindFirstInTheList(ghashtable, tHistoryIssued)
                            End If

                            ' Getting the Saved object here on order to grab Saved valued in case user changes the category from Non Serialized to Serialized 
                            ' and while Saving it gets logged as 2 items changed in the WhatHappend log.

                            If tParticipant.cSerializedInventoryItemHistoryList.Count > 0 Then
                                ' Looks for the participant's stored record matching this item,
                                ' participant and disposition ID. When one exists, no second
                                ' disposition record is created for the same item.
                                Dim pHashtable As New Hashtable
                                pHashtable.Add("SII_ID", bPump.ItemId)
                                pHashtable.Add("Part_Id", tParticipant.ID)
                                pHashtable.Add("ID", bPump.SIIHDisposition_ID)
                                tParticipant.cSerializedInventoryItemHistoryList.FindFirstInTheList(pHashtable, tHistoryIssuedSaved)
                            End If

                            ' There are three outcomes. If there is no disposition record yet, a
                            ' reason is set and no stored match exists, a new record is created
                            ' and linked. An existing disposition with a non-empty reason is
                            ' updated in place when the stored record already has that type, or
                            ' replaced by a new record when the type changed. Anything else copies
                            ' the edited fields onto the issued record.
                            If tHistoryDisp Is Nothing AndAlso tReason IsNot Nothing AndAlso tHistoryIssuedSaved Is Nothing Then
                                'create new disposition history object
                                Dim hd As cSerializedInventoryItemHistory = _
                                    _presenter.CreateDispositionHistory(tParticipant.ID, bPump.DispositionTransactionTypeCd)
                                If bPump.SerInvHistoryRecordedDt IsNot Nothing Then hd.RecordedDt = bPump.SerInvHistoryRecordedDt
                                hd.Comment = bPump.SerInvHistoryComment
                                hd.DueDt = bPump.SerInvHistoryDueDt
                                hd.SII_ID = bPump.ItemId
                                bPump.SIIHDisposition_ID = hd.ID
                                tParticipant.cSerializedInventoryItemHistoryList.Add(hd)
                                _presenter.UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)

                            Else
                                'remove this disposition info
                                If tHistoryDisp IsNot Nothing AndAlso Not tReason Is Nothing AndAlso tReason <> String.Empty Then
                                    ' tHistoryIssuedSaved is dereferenced here, so a disposition
                                    ' record found in the filtered list is expected to have a
                                    ' stored counterpart.
                                    If tHistoryIssuedSaved.TransactionTypeCd.Equals(tReason) Then
                                        tHistoryDisp.TransactionTypeCd = bPump.DispositionTransactionTypeCd
                                        tHistoryDisp.Comment = bPump.SerInvHistoryComment
                                        tHistoryDisp.DueDt = bPump.SerInvHistoryDueDt
                                        tHistoryDisp.RecordedDt = bPump.SerInvHistoryRecordedDt
                                    Else
                                        Dim hd As cSerializedInventoryItemHistory = _
                                            _presenter.CreateDispositionHistory(tParticipant.ID, bPump.DispositionTransactionTypeCd)
                                        hd.RecordedDt = bPump.SerInvHistoryRecordedDt
                                        hd.Comment = bPump.SerInvHistoryComment
                                        hd.DueDt = bPump.SerInvHistoryDueDt
                                        hd.SII_ID = bPump.ItemId
                                        bPump.SIIHDisposition_ID = hd.ID
                                        tParticipant.cSerializedInventoryItemHistoryList.Add(hd)
                                        _presenter.UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)
                                    End If
                                Else
                                    If tHistoryIssued IsNot Nothing Then
                                        If bPump.SerInvHistoryTransactionTypeCd IsNot Nothing Then
                                            tHistoryIssued.TransactionTypeCd = bPump.SerInvHistoryTransactionTypeCd
                                        End If
                                        tHistoryIssued.Comment = bPump.SerInvHistoryComment
                                        tHistoryIssued.DueDt = bPump.SerInvHistoryDueDt
                                        If bPump.SerInvHistoryRecordedDt IsNot Nothing Then
                                            tHistoryIssued.RecordedDt = bPump.SerInvHistoryRecordedDt
                                        End If
                                    End If
                                End If
                            End If

                            ' Completes the no-category case by removing the record kept in
                            ' pCategoryID from the participant's list.
                            If bPump.SerCategoryId.Equals(Guid.Empty) Then
                                If bPump.FilteredHistoryList.Count > 0 Then
                                    Dim hisItem As cSerializedInventoryItemHistory = Nothing
                                    Dim histHash As New Hashtable
                                    histHash.Add("ID", pCategoryID)
                                    bPump.FilteredHistoryList.FindFirstInTheList(histHash, hisItem)
                                    tParticipant.cSerializedInventoryItemHistoryList.Remove(hisItem)
                                End If
                            End If

                        End If

                    Next
                Next
            Next
        End If
    End Sub
#Region "Signature Related methods"
    ''' <summary>
    ''' Captures a signature from the pad in the data's output language, falling back to ENGL when
    ''' none is set. Only a response with no error message is saved against the current pump. The
    ''' button is then disabled so the pump gets a single capture, and the navigators follow a fresh
    ''' validation.
    ''' </summary>
    Private Sub btnSignature_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSignature.Click
        Dim sigresp As SignatureResponse
        Dim langCd As String
        If String.IsNullOrEmpty(_presenter.Data.OutputLanguageCd) Then
            langCd = "ENGL"
        Else
            langCd = _presenter.Data.OutputLanguageCd
        End If
        sigresp = _presenter.GetSignatureFromPad(GetSignatureRequest("BFEQ", langCd))
        If sigresp IsNot Nothing AndAlso String.IsNullOrWhiteSpace(sigresp.ErrorMessage) Then
            _presenter.SaveSignature(CurrentBreastPump, sigresp)
            btnSignature.Enabled = False
            Dim bEnable As Boolean = ValidateData()


            Me.baseNavigatorUserControl.Enabled = bEnable
            Me.baseNavigatorUserControl.EnableNavigation = bEnable
            baseNavigatorBreastPump.EnableNavigation = bEnable
            Me.bngPrimary.Enabled = bEnable

        End If

    End Sub
    ''' <summary>
    ''' Builds the pad request. The person-type choices are a blank first entry, the
    ''' head-of-household label, Proxy only when the data has a proxy, and Other, so there are 4
    ''' entries with a proxy and 3 without. The participant's full name is passed as the request's
    ''' variable text.
    ''' </summary>
    Private Function GetSignatureRequest(ByVal signatureType As String, ByVal langcd As String) As SignatureRequest

        Dim sigReq As New SignatureRequest
        sigReq.SignaturePadText = String.Empty
        sigReq.IsEmbeddedControl = False
        Dim hohLabel As String = _presenter.HeadOfHouseHoldLabel

        If sigReq.PersonType Is Nothing Then
            sigReq.PersonType = New ClientList(Of String)
        Else
            sigReq.PersonType.Clear()

        End If
        sigReq.PersonType.Add(String.Empty)

        sigReq.PersonType.Add(hohLabel)

        If _presenter.Data.Proxy IsNot Nothing Then

            sigReq.PersonType.Add("Proxy")
        End If

        sigReq.PersonType.Add("Other")

        sigReq.LanguageCd = langcd
        sigReq.SignatureType = signatureType
        sigReq.Variable = ParticipantsName
        sigReq.Signees = Nothing

        Return sigReq


    End Function
    ''' <summary>
    ''' Joins the four name parts with single spaces without skipping empty ones; for example, Ann,
    ''' an empty middle name, Lee and no suffix give "Ann  Lee ".
    ''' </summary>
    Public ReadOnly Property ParticipantsName() As String
        Get
            Return CurrentParticipant.FirstName & " " & CurrentParticipant.MiddleName & " " & CurrentParticipant.LastName & " " & CurrentParticipant.LastNameSuffix
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Focus moves off the grid first so the row being edited is committed. While a row is in edit,
    ''' the row is validated and RowValid becomes the inverse of the presenter's BFSupplyValidation
    ''' flag; with no row in edit, a new row is allowed. A row is added only when the current one is
    ''' valid, and then the first cell of the new current row enters edit mode.
    ''' </summary>
    Private Sub btnAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRow.Click
        SetFocus()
        If CurrentBfSupply IsNot Nothing AndAlso grdNonSerializedItems.RowEditing > -1 AndAlso grdNonSerializedItems.RowCount > 0 Then
            Dim bEnable As Boolean = ValidateData()
            Me.baseNavigatorUserControl.Enabled = bEnable
            Me.bngPrimary.Enabled = bEnable
            grdNonSerializedItems.RowValid = Not _presenter.BFSupplyValidation
            baseNavigatorBreastPump.EnableNavigation = bEnable
        Else
            grdNonSerializedItems.RowValid = True
        End If

        If grdNonSerializedItems.RowValid Then
            bsbfSupply.AddNew()
            grdNonSerializedItems.CurrentCell = grdNonSerializedItems(0, grdNonSerializedItems.CurrentRow.Index)
            grdNonSerializedItems.BeginEdit(False)
            grdNonSerializedItems.BeginEdit(True)
            btnRemoveRow.Enabled = True
        End If
    End Sub

    Private Sub bsbfSupply_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsbfSupply.AddingNew

        ' Each new supply row is created by the presenter for the current pump's ID, so a pump
        ' must be current when a row is added.
        e.NewObject = _presenter.CreateBfSupply(CurrentBreastPump.ID)
    End Sub

    Private Sub cboSerInvReason_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSerInvReason.SelectedIndexChanged
        ' Copies the chosen reason into DispositionCd only after binding and only when it differs,
        ' so repeated or binding-time selection events leave the pump unchanged.
        If _bBindData AndAlso CurrentBreastPump IsNot Nothing Then
            If CurrentBreastPump.DispositionCd Is Nothing Then
                CurrentBreastPump.DispositionCd = cboSerInvReason.SelectedValue
            Else
                If Not CurrentBreastPump.DispositionCd.Equals(cboSerInvReason.SelectedValue) Then
                    CurrentBreastPump.DispositionCd = cboSerInvReason.SelectedValue
                End If
            End If
        End If
    End Sub

    Private Sub cboSerInvReason_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSerInvReason.SelectionChangeCommitted
        ' Only a user-committed choice updates the date's required marker.
        SetReasonRequired()
    End Sub

    Private Sub cboCategory_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCategory.SelectionChangeCommitted
        ' Runs only for user commits while adding or editing. A real category (index above 0) on
        ' an editable combo opens the type, return date, reason and disposition fields and shows
        ' the required markers, except serial number. The blank category locks them and, at index
        ' 0, clears the pump's issue and disposition values, then re-reads each binding so the
        ' controls show the cleared values.
        If _bBindData AndAlso _enableValidate Then

            If cboCategory.SelectedIndex > 0 AndAlso Not cboCategory.ReadOnly Then
                cboType.ReadOnly = False
                DtReturnDate.ReadOnly = False
                cboReason.ReadOnly = False
                cboSerInvReason.ReadOnly = False
                dtDate.ReadOnly = False
                txtComment.ReadOnly = False
                txtComment.TabStop = Not txtComment.ReadOnly

                SetRequiredLabel(False)
                Me.extBase.SetRequired(lblSerialNumber, False)
            Else
                cboType.ReadOnly = True
                cboSerialNumber.ReadOnly = True
                DtReturnDate.ReadOnly = True
                cboReason.ReadOnly = True
                cboSerInvReason.ReadOnly = True
                dtDate.ReadOnly = True
                txtComment.ReadOnly = True
                txtComment.TabStop = Not txtComment.ReadOnly

                If CurrentBreastPump IsNot Nothing AndAlso cboCategory.SelectedIndex = 0 Then
                    CurrentBreastPump.SerInvHistoryDueDt = Nothing
                    CurrentBreastPump.IssueReasonCd = String.Empty
                    CurrentBreastPump.DispositionTransactionTypeCd = Nothing
                    CurrentBreastPump.SerInvHistoryRecordedDt = Nothing
                    CurrentBreastPump.SerInvHistoryComment = Nothing
                End If
                DtReturnDate.DataBindings(0).ReadValue()
                cboReason.DataBindings(0).ReadValue()
                cboSerInvReason.DataBindings(0).ReadValue()
                dtDate.DataBindings(0).ReadValue()
                txtComment.DataBindings(0).ReadValue()
                SetRequiredLabel(True)
            End If
            ' TypeId and ItemId are reset in both cases because they belonged to the previous
            ' category.
            If CurrentBreastPump IsNot Nothing Then
                CurrentBreastPump.TypeId = Guid.Empty
                CurrentBreastPump.ItemId = Guid.Empty
            End If
            ' Types come from the active category at the combo's selected index, so that list and
            ' the combo's entries must share the same order. The active types are those whose
            ' Status is A. The serial list is emptied and locked until a type is chosen.
            If cboCategory.SelectedIndex > 0 Then
                Dim hash As New Hashtable()
                hash.Add("Status", "A")
                Dim i As Integer = cboCategory.SelectedIndex
                Dim typeList As New ClientList(Of cSerializedInventoryTypeReadOnly)
                Dim activeList As New ClientList(Of cSerializedInventoryTypeReadOnly)
                typeList = _presenter.GetActiveSerializedCategory(i).cSerializedInventoryTypeReadOnlyList
                activeList = _presenter.GetActiveSerializedCategory(i).cSerializedInventoryTypeReadOnlyList.FindIntheList(hash)
                cboType.MyList = typeList
                cboType.MyActiveList = activeList
                cboType.DisplayMember = "Description"
                cboType.ValueMember = "ID"
                cboSerialNumber.DataSource = Nothing
                cboSerialNumber.ReadOnly = True
            End If
        End If
    End Sub

    Private Sub cboType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectionChangeCommitted
        TypeChanged()
    End Sub

    ''' <summary>
    ''' Serial number opens only for a real type. The serial list holds every item of that type at
    ''' this clinic, with a blank item first. The active list keeps items whose most recent history,
    ''' after sorting by RecordedDt descending, is NEW, RADD or RTRN; it is sorted by serial number
    ''' with the blank first. For example, three items whose latest codes are NEW, ISSD and RTRN
    ''' give an active list of the blank plus two.
    ''' </summary>
    Private Sub TypeChanged()
        If _bBindData AndAlso _enableValidate Then
            If cboType.SelectedIndex > 0 AndAlso Not cboType.ReadOnly Then
                cboSerialNumber.ReadOnly = False
                Me.extBase.SetRequired(lblSerialNumber, True)
            End If
            Dim InvItem As New cSerializedInventoryItemReadOnly
            Dim allList As New ClientList(Of cSerializedInventoryItemReadOnly)
            Dim activeList As New ClientList(Of cSerializedInventoryItemReadOnly)
            Dim tHashtable As New Hashtable()
            tHashtable.Add("SIT_ID", cboType.SelectedValue)
            tHashtable.Add("Cln_ID", _presenter.ClinicId)

            allList.AddRange(_presenter.GetSerInventoryItemForType.FindIntheList(tHashtable))
            allList.Insert(0, InvItem)
            For Each item As cSerializedInventoryItemReadOnly In allList
                item.cSerializedInventoryItemHistoryReadOnlyList.SortList("RecordedDt", System.ComponentModel.ListSortDirection.Descending)
                If item.cSerializedInventoryItemHistoryReadOnlyList.Count > 0 AndAlso Not item.cSerializedInventoryItemHistoryReadOnlyList(0).TransactionTypeCd Is Nothing Then
                    Dim trantype = item.cSerializedInventoryItemHistoryReadOnlyList(0).TransactionTypeCd.Trim
                    If trantype.Equals("NEW") Or trantype.Equals("RADD") Or trantype.Equals("RTRN") Then
                        activeList.Add(item)
                    End If
                End If
            Next
            activeList.SortList("ProductSerialNr", System.ComponentModel.ListSortDirection.Ascending)
            activeList.Insert(0, InvItem)
            cboSerialNumber.DisplayMember = "ProductSerialNr"
            cboSerialNumber.ValueMember = "ID"
            cboSerialNumber.MyList = allList
            cboSerialNumber.MyActiveList = activeList
            ' A count of 1 means only the blank entry is available, so ItemId is cleared. The
            ' blank type does the same and also locks the serial number.
            If cboType.SelectedIndex = 0 Then

                cboSerialNumber.ReadOnly = True
                Me.extBase.SetRequired(lblSerialNumber, False)
                CurrentBreastPump.ItemId = Guid.Empty

            ElseIf cboType.SelectedIndex > 0 AndAlso activeList.Count = 1 Then
                CurrentBreastPump.ItemId = Guid.Empty
            End If
        End If
    End Sub

    Private Sub cboSerialNumber_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSerialNumber.SelectedIndexChanged
        'The history object is updated based on the changes made here
        If _bBindData AndAlso _enableValidate Then
            'find the Selected value of cbo
            Dim SrlItemhash As New Hashtable()
            SrlItemhash.Add("ID", cboSerialNumber.SelectedValue)
            Dim tcompany As String = String.Empty
            If _presenter.GetSerInventoryItem.FindFirstInTheList(SrlItemhash) IsNot Nothing Then
                tcompany = _presenter.GetSerInventoryItem.FindFirstInTheList(SrlItemhash).RentalCompany
                CurrentBreastPump.RentalCompany = tcompany
                cboSerialNumber.SelectedValue = CurrentBreastPump.ItemId
            End If

            If cboSerialNumber.SelectedValue IsNot Nothing AndAlso CurrentBreastPump IsNot Nothing Then

                ' Two repairs run per filtered history record, each only for a real selection
                ' rather than the empty Guid. A record the pump already cites as issued, but for
                ' another item, is re-pointed to the chosen item and added to the participant's
                ' list if absent. When the pump cites no issued record yet, a record not already
                ' in the participant's list is added, re-pointed and becomes the issued record.
                ' Both paths refresh family alerts.
                For Each History As cSerializedInventoryItemHistory In CurrentBreastPump.FilteredHistoryList

                    If Not History.SII_ID.Equals(cboSerialNumber.SelectedValue) AndAlso CurrentBreastPump.SIIHIssued_ID.Equals(History.ID) Then
                        If Not cboSerialNumber.SelectedValue.ToString.Equals(Guid.Empty.ToString) Then

                            Dim pHash As New Hashtable
                            pHash.Add("ID", History.ID)

                            Dim pHistory As cSerializedInventoryItemHistory = Nothing
                            pHistory = CurrentParticipant.cSerializedInventoryItemHistoryList.FindFirstInTheList(pHash)

                            If pHistory Is Nothing Then CurrentParticipant.cSerializedInventoryItemHistoryList.Add(History)

                            History.SII_ID = cboSerialNumber.SelectedValue

                            History.ItemAdded = True
                            _presenter.UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)
                        End If
                    End If

                    If Not History.SII_ID.Equals(cboSerialNumber.SelectedValue) AndAlso CurrentBreastPump.SIIHIssued_ID.Equals(Guid.Empty) AndAlso CurrentBreastPump.FilteredHistoryList.Count > 0 Then

                        If Not cboSerialNumber.SelectedValue.ToString.Equals(Guid.Empty.ToString) Then

                            Dim pHash As New Hashtable
                            pHash.Add("ID", History.ID)

                            Dim pHistory As cSerializedInventoryItemHistory = Nothing
                            pHistory = CurrentParticipant.cSerializedInventoryItemHistoryList.FindFirstInTheList(pHash)


                            If pHistory Is Nothing Then

                                CurrentParticipant.cSerializedInventoryItemHistoryList.Add(History)
                                History.SII_ID = cboSerialNumber.SelectedValue
                                History.ItemAdded = True
                                CurrentBreastPump.SIIHIssued_ID = History.ID

                            End If

                            _presenter.UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)

                        End If
                    End If
                Next

                ' add another history object only when Selected value is other than empty and filtered list contains no value 
                ' and previous serial number is selected when the category is changed from Serialized to NonSerialized
                If CurrentBreastPump.FilteredHistoryList.Count = 0 AndAlso Not ValueSaved Then

                    ' this empty issued history will be creted only when the cboSerialNumber has some actual value selected and
                    ' there is no prior history before. in other cases when a history already exists this block will not execute
                    ' as CurrentBreastPump.FilteredHistoryList.Count will be more than 0.
                    ' After this code creating a filtered List from Temp history List which failes if History object is created earlier in Adding new Row.
                    If Not cboSerialNumber.SelectedValue.ToString.Equals(Guid.Empty.ToString) Then
                        ' The new ISSD record is linked as the pump's issued record and goes into
                        ' the participant's list, the presenter's SerializedInvHistory and the
                        ' pump's filtered list.
                        Dim history As New cSerializedInventoryItemHistory(True, CurrentParticipant.ID, "ISSD")
                        CurrentParticipant.cSerializedInventoryItemHistoryList.Add(history)

                        history.SII_ID = cboSerialNumber.SelectedValue

                        history.ItemAdded = True

                        CurrentBreastPump.SIIHIssued_ID = history.ID

                        _presenter.SerializedInvHistory.Add(history)


                        ' this code is used to add the latest history object to filtered history list
                        CurrentBreastPump.FilteredHistoryList.Add(history)


                        _presenter.UpdateFamilyAlerts(FamilyAlertUpdateData.CurrentForSerial)

                    End If
                End If

            Else
                ' No selection or no current pump clears the rental company. The label is re-read
                ' in every case below.
                CurrentBreastPump.RentalCompany = String.Empty
            End If

            lblRental.DataBindings(0).ReadValue()
        End If
    End Sub

#Region "Navigator methods on nextitemclick and prevequipClick"
    ''' <summary>
    ''' Moving to another pump ends the edit state: the saved flag is cleared, inputs are locked and
    ''' the serialized lists are reloaded.
    ''' </summary>
    Private Sub baseNavigatorBreastPump_MoveNextItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorBreastPump.MoveNextItemClick
        OnMoveNextItemClick()


        ValueSaved = False
        MakeReadOnly(True)

        BindComboItems()
    End Sub

    Private Sub baseNavigatorBreastPump_MovePreviousItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles baseNavigatorBreastPump.MovePreviousItemClick
        OnMovePreviousItemClick()

        ValueSaved = False
        MakeReadOnly(True)

        BindComboItems()
    End Sub

    ''' <summary>
    ''' Runs whenever a grid cell editor opens. Validation runs first, so RowValid reflects the
    ''' current row before the editor is set up.
    ''' </summary>
    Private Sub grdNonSerializedItems_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdNonSerializedItems.EditingControlShowing

        If _bBindData Then
            Dim bEnable As Boolean = ValidateData()
            grdNonSerializedItems.RowValid = Not _presenter.BFSupplyValidation
        End If

        If TypeOf grdNonSerializedItems.EditingControl Is ComboBox AndAlso _
            grdNonSerializedItems.CurrentCell.ColumnIndex = cboCategoryColumn.Index Then

            Dim categoryEditor As ComboBox = CType(grdNonSerializedItems.EditingControl, ComboBox)
            ' The selection is captured before DataSource is replaced, because replacing it resets
            ' the selection. A category whose Status is "D" is not kept, and the blank first
            ' entry is selected instead.
            _curValue = CType(categoryEditor.SelectedItem, cNonSerializedInventoryCategoryReadonly)
            categoryEditor.DataSource = _presenter.GetActiveNonSerializedCategory
            ' A deleted category is not reselected, nor is none (a new, empty row).
            If _curValue IsNot Nothing AndAlso _curValue.Status <> "D" Then
                categoryEditor.SelectedItem = _curValue
            Else
                categoryEditor.SelectedIndex = 0
            End If
        End If

        If TypeOf grdNonSerializedItems.EditingControl Is ComboBox AndAlso _
            grdNonSerializedItems.CurrentCell.ColumnIndex = CboItem.Index Then

            Dim itemEditor As ComboBox
            Dim rowIndex As Integer
            Dim rowCategory As Guid

            ' The item column's editor lists only the active types of this row's category. When
            ' the presenter returns no list, the editor keeps its current source.
            rowIndex = grdNonSerializedItems.CurrentRow.Index
            rowCategory = CType(grdNonSerializedItems.Rows(rowIndex).Cells(cboCategoryColumn.Name).Value, Guid)

            Dim categoryTypes As ClientList(Of cNonSerializedInventoryTypeReadonly) = _presenter.GetActiveNonSerializedType(rowCategory)

            itemEditor = CType(grdNonSerializedItems.EditingControl, ComboBox)
            itemEditor.DisplayMember = "Description"
            itemEditor.ValueMember = "ID"
            If Not categoryTypes Is Nothing Then
                itemEditor.DataSource = categoryTypes
            End If

        End If

    End Sub

    Private Sub grdNonSerializedItems_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdNonSerializedItems.CellBeginEdit

        ' Remembers the row's category before a category edit so that CellEndEdit can tell whether
        ' it changed.
        If e.ColumnIndex = cboCategoryColumn.Index Then
            _curCategory = CurrentBfSupply.CategoryId
        End If

    End Sub

    Private Sub grdNonSerializedItems_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdNonSerializedItems.CellEndEdit

        ' Worked example: the row's category goes from {A} to {B}, so categoryChanged is True and
        ' NSIT_ID is cleared. An item from the old category is not kept. If either category is
        ' Nothing, the Nullable comparison yields Nothing and nothing is cleared.
        If e.ColumnIndex = cboCategoryColumn.Index Then

            Dim categoryChanged As Nullable(Of Boolean) = Nothing

            If (_curCategory Is Nothing OrElse CurrentBfSupply Is Nothing) Then

                categoryChanged = False

            Else
                categoryChanged = _curCategory = CurrentBfSupply.CategoryId
                categoryChanged = If(categoryChanged Is Nothing, categoryChanged, Not categoryChanged)

            End If

            If categoryChanged Then
                CurrentBfSupply.NSIT_ID = Nothing
            End If

            ' Only new or changed rows re-validate, and navigation stays locked while they are
            ' invalid.
            If CurrentBfSupply IsNot Nothing AndAlso (CurrentBfSupply.isNew OrElse CurrentBfSupply.isChanged) Then

                Dim bEnable As Boolean = ValidateData()

                Me.baseNavigatorUserControl.Enabled = bEnable
                Me.bngPrimary.Enabled = bEnable
                baseNavigatorBreastPump.EnableNavigation = bEnable

            End If

        End If

    End Sub
    Private Sub bsbfSupply_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsbfSupply.CurrentChanged

        ' Moving to a new or edited supply row re-validates while adding or editing.
        If _enableValidate AndAlso CurrentBfSupply IsNot Nothing Then

            If CurrentBfSupply.isNew Or CurrentBfSupply.isChanged Then

                Dim bEnable As Boolean = ValidateData()
                Me.baseNavigatorUserControl.Enabled = bEnable
                Me.bngPrimary.Enabled = bEnable
                baseNavigatorBreastPump.EnableNavigation = bEnable

            End If

        End If

    End Sub

    Private Sub bsbfSupply_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsbfSupply.ListChanged
        ' Each item change re-validates while adding or editing. RowValid is set only when rows
        ' exist, as the inverse of BFSupplyValidation.
        If _enableValidate AndAlso e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged Then

            Dim bEnable As Boolean = ValidateData()

            Me.baseNavigatorUserControl.Enabled = bEnable
            baseNavigatorBreastPump.NavigatorEditIsEnabled = bEnable
            Me.bngPrimary.Enabled = bEnable
            baseNavigatorBreastPump.EnableNavigation = bEnable

            If grdNonSerializedItems.RowCount > 0 Then
                grdNonSerializedItems.RowValid = Not _presenter.BFSupplyValidation
            End If

        End If
    End Sub

#End Region

    Private Sub bsBreastPump_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsBreastPump.PositionChanged
        If _presenter Is Nothing Then Return ' Mono raises list events inside InitializeComponent


        ' Each pump gets its own access, since SetAccess uses that pump's insert time, and its IDs
        ' are recomputed.
        SetAccess(CurrentBreastPump)
        BindValues(True)

    End Sub

    Private Sub btnRemoveRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRow.Click
        ' After confirmation, the supply at the current grid row is queued on the pump's deleted
        ' list before it leaves the binding source, so the save can still remove it. _curCategory
        ' is cleared so no later end-edit compares against the removed row.
        Dim confirmed As Boolean = _presenter.GetNonSerializedDeleteConfirmation()
        If confirmed Then
            _curCategory = Nothing
            Dim currRow As Integer = grdNonSerializedItems.CurrentCell.RowIndex
            Dim tSupply As cBFSupply = CType(bsbfSupply(currRow), cBFSupply)
            CurrentBreastPump.cBFSupplyDeletedList.Add(tSupply)
            bsbfSupply.Remove(grdNonSerializedItems.CurrentRow.DataBoundItem)
            grdNonSerializedItems.RowValid = True

            Dim bEnable As Boolean = ValidateData()
            Me.baseNavigatorUserControl.Enabled = bEnable
            Me.bngPrimary.Enabled = bEnable
            baseNavigatorBreastPump.EnableNavigation = bEnable
            btnAddRow.Enabled = True
            ' Remove stays enabled only while rows remain; removing the last of 1 disables it.
            btnRemoveRow.Enabled = bsbfSupply.Count > 0
        End If

    End Sub


    Private Sub txtContact1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtContact1.Validating

        ' Whitespace-only input is stored as an empty string, so "   " becomes "".
        If txtContact1.Text.Trim = "" Then

            txtContact1.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' Stretches the pump navigator to the form's width when that width is at least the navigator's
    ''' minimum. For example, a form 800 wide with a minimum of 600 sets 800, while 500 leaves the
    ''' current width.
    ''' </summary>
    Private Sub BFEquipmentView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim formSize As System.Drawing.Size = Me.Size                   'Capture Currentform width
        Dim bNavWidth As Integer = formSize.Width
        Dim baseNavtempSize As System.Drawing.Size = Me.baseNavigatorBreastPump.Size        'Creating Navigator Size object
        baseNavtempSize.Width = bNavWidth
        If baseNavtempSize.Width >= Me.baseNavigatorBreastPump.MinimumSize.Width Then
            Me.baseNavigatorBreastPump.Size = baseNavtempSize
        End If


    End Sub

    Public Sub ViewPrepareToSave() Implements IBFEquipmentView.ViewPrepareToSave
        ' Detaches the supply grid from bsbfSupply before saving, so the grid no longer displays
        ' or edits the supply list during the save.
        Me.grdNonSerializedItems.DataSource = Nothing
    End Sub

    Public ReadOnly Property CurrentBoundParticipant As cParticipant Implements IBFEquipmentView.CurrentBoundParticipant
        Get
            ' Returns the participant at bsParticipant's current position, while Participants
            ' returns the whole list.
            Return CType(CurrentOf(bsParticipant), cParticipant)
        End Get
    End Property


End Class
