Imports System.Runtime.Serialization
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

#Region " Family "

    Public Class cBenefitFamily
        Inherits cBusinessEntity

        Private _localAgencyId As Guid
        Private _clinicId As Guid
        Private _proxy As cProxy
        Private _outputLanguageCd As String

        ''' <summary>
        ''' The agency and clinic Guids are stored only through SetValue, like every other stored
        ''' field of these entities; no setter here compares or converts the value itself.
        ''' </summary>
        Public Property LocalAgencyId() As Guid
            Get
                Return _localAgencyId
            End Get
            Set(ByVal value As Guid)
                SetValue(_localAgencyId, value)
            End Set
        End Property

        Public Property ClinicId() As Guid
            Get
                Return _clinicId
            End Get
            Set(ByVal value As Guid)
                SetValue(_clinicId, value)
            End Set
        End Property

        ''' <summary>
        ''' Nothing when the family has no proxy.
        ''' </summary>
        Public Property Proxy() As cProxy
            Get
                Return _proxy
            End Get
            Set(ByVal value As cProxy)
                SetValue(_proxy, value)
            End Set
        End Property

        Public Property OutputLanguageCd() As String
            Get
                Return _outputLanguageCd
            End Get
            Set(ByVal value As String)
                SetValue(_outputLanguageCd, value)
            End Set
        End Property

        ''' <summary>
        ''' The root of the family tree that Walk follows: family, then participants, then their
        ''' pregnancies, then the breast pumps, then the supplies. Every entity reached this way
        ''' counts toward HasChanges and is cleaned after a save. The list starts empty, never
        ''' Nothing, and BindParticipants binds it directly as the navigator's data source.
        ''' </summary>
        Public Property CurrentParticipants() As New ClientList(Of cParticipant)
        ''' <summary>
        ''' A signature captured for the family is added here as a new cSignatureImage. Walk then
        ''' sees it as new, so the family reports changes until the next save cleans it.
        ''' </summary>
        Public Property cSignatureImageList() As New ClientList(Of cSignatureImage)
    End Class

    ''' <summary>
    ''' Reached only through cBenefitFamily.Proxy; having no list properties, it is never walked on
    ''' its own.
    ''' </summary>
    Public Class cProxy
        Inherits cBusinessEntity

        Private _firstName As String
        Private _lastName As String

        Public Property FirstName() As String
            Get
                Return _firstName
            End Get
            Set(ByVal value As String)
                SetValue(_firstName, value)
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return _lastName
            End Get
            Set(ByVal value As String)
                SetValue(_lastName, value)
            End Set
        End Property
    End Class

    Public Class cParticipantStatus
        Inherits cBusinessEntity

        Private _wicStatusCd As String

        ''' <summary>
        ''' Read by cParticipant.FormattedWICStatus, which trims and upper-cases this code before
        ''' matching it.
        ''' </summary>
        Public Property WICStatusCd() As String
            Get
                Return _wicStatusCd
            End Get
            Set(ByVal value As String)
                SetValue(_wicStatusCd, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The unit the header, the participant navigator and the family alerts work on.
    ''' BindParticipants binds bsParticipant to the family's CurrentParticipants, with FirstName as
    ''' the display member and ID as the value member.
    ''' </summary>
    Public Class cParticipant
        Inherits cBusinessEntity

        Private _firstName, _middleName, _lastName, _lastNameSuffix, _categoryCd, _categoryDc As String
        Private _isInfant, _isChild, _isNotBreastfeeding As Boolean
        Private _dob As Date
        Private _certEndDt, _lastFoodBenefitDt, _edd As Nullable(Of Date)
        Private _mostRecentParticipantStatus As cParticipantStatus

        Public Property FirstName() As String
            Get
                Return _firstName
            End Get
            Set(ByVal value As String)
                SetValue(_firstName, value)
            End Set
        End Property

        Public Property MiddleName() As String
            Get
                Return _middleName
            End Get
            Set(ByVal value As String)
                SetValue(_middleName, value)
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return _lastName
            End Get
            Set(ByVal value As String)
                SetValue(_lastName, value)
            End Set
        End Property

        Public Property LastNameSuffix() As String
            Get
                Return _lastNameSuffix
            End Get
            Set(ByVal value As String)
                SetValue(_lastNameSuffix, value)
            End Set
        End Property

        Public Property IsInfant() As Boolean
            Get
                Return _isInfant
            End Get
            Set(ByVal value As Boolean)
                SetValue(_isInfant, value)
            End Set
        End Property

        Public Property IsChild() As Boolean
            Get
                Return _isChild
            End Get
            Set(ByVal value As Boolean)
                SetValue(_isChild, value)
            End Set
        End Property

        Public Property IsNotBreastfeeding() As Boolean
            Get
                Return _isNotBreastfeeding
            End Get
            Set(ByVal value As Boolean)
                SetValue(_isNotBreastfeeding, value)
            End Set
        End Property

        ''' <summary>
        ''' The participant category code, e.g. "PW"; CategoryDc is its description.
        ''' </summary>
        Public Property CategoryCd() As String
            Get
                ' When CategoryDc is Nothing or empty, the header falls back to showing this code.
                Return _categoryCd
            End Get
            Set(ByVal value As String)
                SetValue(_categoryCd, value)
            End Set
        End Property

        Public Property CategoryDc() As String
            Get
                Return _categoryDc
            End Get
            Set(ByVal value As String)
                SetValue(_categoryDc, value)
            End Set
        End Property

        ''' <summary>
        ''' The header derives the age in whole months from this date: calendar months between DOB
        ''' and today, less one if today's day-of-month is before the birth day. A child born on the
        ''' 15th, viewed 24 calendar months later on the 10th, gives 23, shown as "23 Mos". From 24
        ''' months on the age is shown in years, as months \ 12.
        ''' </summary>
        Public Property DOB() As Date
            Get
                Return _dob
            End Get
            Set(ByVal value As Date)
                SetValue(_dob, value)
            End Set
        End Property

        ''' <summary>
        ''' Not a list, so Walk neither visits nor cleans this status object; only
        ''' FormattedWICStatus reads it.
        ''' </summary>
        Public Property MostRecentParticipantStatus() As cParticipantStatus
            Get
                Return _mostRecentParticipantStatus
            End Get
            Set(ByVal value As cParticipantStatus)
                SetValue(_mostRecentParticipantStatus, value)
            End Set
        End Property

        ''' <summary>
        ''' The readable WIC status of the most recent status code; an unknown code as it is.
        ''' </summary>
        Public ReadOnly Property FormattedWICStatus() As String
            Get
                ' With no status object the code is Nothing. Case Else then returns Nothing, and
                ' the header's status label shows empty.
                Dim code As String = If(_mostRecentParticipantStatus Is Nothing, Nothing, _mostRecentParticipantStatus.WICStatusCd)
                ' The match ignores case and surrounding blanks, so " a " shows as "Active". An
                ' unmatched code is returned as it was stored, untrimmed and in its own case.
                Select Case If(code, String.Empty).Trim.ToUpper
                    Case "A" : Return "Active"
                    Case "W" : Return "Waiting"
                    Case "D" : Return "Deceased"
                    Case "I" : Return "Ineligible/Over age"
                    Case "P" : Return "Pending"
                    Case "T" : Return "Terminated"
                    Case Else : Return code
                End Select
            End Get
        End Property

        ''' <summary>
        ''' This and the other two nullable dates are shown as MM/dd/yyyy, or as an empty string
        ''' when they have no value.
        ''' </summary>
        Public Property CertEndDt() As Nullable(Of Date)
            Get
                Return _certEndDt
            End Get
            Set(ByVal value As Nullable(Of Date))
                SetValue(_certEndDt, value)
            End Set
        End Property

        Public Property LastFoodBenefitDt() As Nullable(Of Date)
            Get
                Return _lastFoodBenefitDt
            End Get
            Set(ByVal value As Nullable(Of Date))
                SetValue(_lastFoodBenefitDt, value)
            End Set
        End Property

        Public Property EDD() As Nullable(Of Date)
            Get
                Return _edd
            End Get
            Set(ByVal value As Nullable(Of Date))
                SetValue(_edd, value)
            End Set
        End Property

        ''' <summary>
        ''' An alert the presenter computes for the header; not a change of the participant.
        ''' </summary>
        Public Property HasOutstandingSerializedItem() As Boolean

        ''' <summary>
        ''' Walk recurses through each pregnancy into its breast pumps and their supplies, so an
        ''' edit to a supply makes the whole family report changes.
        ''' </summary>
        Public Property cPregnancyList() As New ClientList(Of cPregnancy)
        ''' <summary>
        ''' UpdateFamilyAlerts groups these records by SII_ID and keeps, per item, the one with the
        ''' greatest RecordedDt, the later one in list order winning a tie. Records with an empty
        ''' SII_ID are ignored. Example: an item with an ISSD record at day 1 and a return at day 5
        ''' keeps the return, so it raises no alert; without the return the ISSD record remains and
        ''' the breast-pump indicator shows.
        ''' </summary>
        Public Property cSerializedInventoryItemHistoryList() As New ClientList(Of cSerializedInventoryItemHistory)
        ''' <summary>
        ''' The name ends in "DeletedList", so Walk counts any item here as a pending change and
        ''' clears the list after a successful save, without walking into its items.
        ''' </summary>
        Public Property cSerializedInventoryItemHistoryDeletedList() As New ClientList(Of cSerializedInventoryItemHistory)
    End Class

    Public Class cPregnancy
        Inherits cBusinessEntity

        Private _part_ID As Guid
        Private _effectiveDt As Date

        ''' <summary>
        ''' The owning participant's ID; nothing in this class checks it against the participant
        ''' whose list holds the pregnancy.
        ''' </summary>
        Public Property Part_ID() As Guid
            Get
                Return _part_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_part_ID, value)
            End Set
        End Property

        Public Property EffectiveDt() As Date
            Get
                Return _effectiveDt
            End Get
            Set(ByVal value As Date)
                SetValue(_effectiveDt, value)
            End Set
        End Property

        Public ReadOnly Property EffectiveDtString() As String
            Get
                ' Formats with the current culture's short date pattern, so the text differs
                ' between machines. No time zone conversion is applied.
                Return _effectiveDt.ToShortDateString()
            End Get
        End Property

        ''' <summary>
        ''' Pumps removed from the screen go into cBreastPumpDeletedList; Walk treats a non-empty
        ''' deleted list as a change and empties it on clean.
        ''' </summary>
        Public Property cBreastPumpList() As New ClientList(Of cBreastPump)
        Public Property cBreastPumpDeletedList() As New ClientList(Of cBreastPump)
    End Class

#End Region

#Region " Breast pump and supplies "

    ''' <summary>
    ''' A breast pump (serialized item) loaned in a pregnancy. The history fields mirror the
    ''' participant's issued and disposition history records of the item.
    ''' </summary>
    <HasSelfValidation()> _
    Public Class cBreastPump
        Inherits cBusinessEntity

        ''' <summary>
        ''' _serCategoryId decides whether the issuance fields are validated at all. _si_ID ties the
        ''' loan to a captured signature and is required only while the pump is new.
        ''' </summary>
        Private _prg_ID, _serCategoryId, _typeId, _itemId, _si_ID As Guid
        Private _rentalCompany, _issueReasonCd, _proofofIdentityCd, _contact1, _contact2, _contact3 As String
        Private _dispositionCd, _dispositionTransactionTypeCd, _serInvHistoryTransactionTypeCd, _serInvHistoryComment As String
        Private _serInvHistoryDueDt, _serInvHistoryRecordedDt As Nullable(Of Date)
        ''' <summary>
        ''' The IDs of the two history records the pump's history fields stand for: the issue record
        ''' and the disposition record. A pump not yet returned has no disposition record.
        ''' </summary>
        Private _siihIssued_ID, _siihDisposition_ID As Nullable(Of Guid)
        Private _insertDt As Date
        ''' <summary>
        ''' _localModifiedDt and the two strings after it are plain stored values; nothing in this
        ''' class fills them.
        ''' </summary>
        Private _localModifiedDt As DateTimeOffset
        Private _localModifiedDate, _modifiedUserName As String

        ''' <summary>
        ''' Parameterless: leaves every field at its default and passes nothing to the base class,
        ''' unlike the constructor below.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Assigns the pregnancy, the issue history and the insert time straight to the fields, not
        ''' through SetValue. Setting them does not itself go through the change path the property
        ''' setters use.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal pregnancyId As Guid, ByVal issuedHistoryId As Guid)
            MyBase.New(isNew)
            _prg_ID = pregnancyId
            _siihIssued_ID = issuedHistoryId
            ' Stored in UTC; ShortDate converts it back to local time for display.
            _insertDt = DateTime.UtcNow
        End Sub

#Region " Properties "

        Public Property PRG_ID() As Guid
            Get
                Return _prg_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_prg_ID, value)
            End Set
        End Property

        Public Property SerCategoryId() As Guid
            Get
                Return _serCategoryId
            End Get
            Set(ByVal value As Guid)
                SetValue(_serCategoryId, value)
            End Set
        End Property

        Public Property TypeId() As Guid
            Get
                Return _typeId
            End Get
            Set(ByVal value As Guid)
                SetValue(_typeId, value)
            End Set
        End Property

        Public Property ItemId() As Guid
            Get
                Return _itemId
            End Get
            Set(ByVal value As Guid)
                SetValue(_itemId, value)
            End Set
        End Property

        Public Property RentalCompany() As String
            Get
                Return _rentalCompany
            End Get
            Set(ByVal value As String)
                SetValue(_rentalCompany, value)
            End Set
        End Property

        ''' <summary>
        ''' The return date.
        ''' </summary>
        Public Property SerInvHistoryDueDt() As Nullable(Of Date)
            Get
                Return _serInvHistoryDueDt
            End Get
            Set(ByVal value As Nullable(Of Date))
                SetValue(_serInvHistoryDueDt, value)
            End Set
        End Property

        Public Property IssueReasonCd() As String
            Get
                Return _issueReasonCd
            End Get
            Set(ByVal value As String)
                SetValue(_issueReasonCd, value)
            End Set
        End Property

        Public Property ProofofIdentityCd() As String
            Get
                Return _proofofIdentityCd
            End Get
            Set(ByVal value As String)
                SetValue(_proofofIdentityCd, value)
            End Set
        End Property

        Public Property Contact1() As String
            Get
                Return _contact1
            End Get
            Set(ByVal value As String)
                SetValue(_contact1, value)
            End Set
        End Property

        Public Property Contact2() As String
            Get
                Return _contact2
            End Get
            Set(ByVal value As String)
                SetValue(_contact2, value)
            End Set
        End Property

        Public Property Contact3() As String
            Get
                Return _contact3
            End Get
            Set(ByVal value As String)
                SetValue(_contact3, value)
            End Set
        End Property

        Public Property DispositionCd() As String
            Get
                Return _dispositionCd
            End Get
            Set(ByVal value As String)
                SetValue(_dispositionCd, value)
            End Set
        End Property

        Public Property DispositionTransactionTypeCd() As String
            Get
                Return _dispositionTransactionTypeCd
            End Get
            Set(ByVal value As String)
                SetValue(_dispositionTransactionTypeCd, value)
            End Set
        End Property

        Public Property SerInvHistoryTransactionTypeCd() As String
            Get
                Return _serInvHistoryTransactionTypeCd
            End Get
            Set(ByVal value As String)
                SetValue(_serInvHistoryTransactionTypeCd, value)
            End Set
        End Property

        Public Property SerInvHistoryComment() As String
            Get
                Return _serInvHistoryComment
            End Get
            Set(ByVal value As String)
                SetValue(_serInvHistoryComment, value)
            End Set
        End Property

        ''' <summary>
        ''' The disposition date.
        ''' </summary>
        Public Property SerInvHistoryRecordedDt() As Nullable(Of Date)
            Get
                Return _serInvHistoryRecordedDt
            End Get
            Set(ByVal value As Nullable(Of Date))
                SetValue(_serInvHistoryRecordedDt, value)
            End Set
        End Property

        Public Property SIIHIssued_ID() As Nullable(Of Guid)
            Get
                Return _siihIssued_ID
            End Get
            Set(ByVal value As Nullable(Of Guid))
                SetValue(_siihIssued_ID, value)
            End Set
        End Property

        Public Property SIIHDisposition_ID() As Nullable(Of Guid)
            Get
                Return _siihDisposition_ID
            End Get
            Set(ByVal value As Nullable(Of Guid))
                SetValue(_siihDisposition_ID, value)
            End Set
        End Property

        ''' <summary>
        ''' The signature image (cSignatureImage.ID) of the loan.
        ''' </summary>
        Public Property SI_ID() As Guid
            Get
                Return _si_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_si_ID, value)
            End Set
        End Property

        ''' <summary>
        ''' In UTC.
        ''' </summary>
        Public Property InsertDt() As Date
            Get
                Return _insertDt
            End Get
            Set(ByVal value As Date)
                SetValue(_insertDt, value)
            End Set
        End Property

        Public ReadOnly Property ShortDate() As String
            Get
                ' ToLocalTime treats a Date of Unspecified kind as UTC. A value loaded without a
                ' kind is therefore shifted as though it were UTC, which matches what the
                ' constructor stores.
                Return _insertDt.ToLocalTime().ToShortDateString()
            End Get
        End Property

        Public Property LocalModifiedDt() As DateTimeOffset
            Get
                Return _localModifiedDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_localModifiedDt, value)
            End Set
        End Property

        Public Property LocalModifiedDate() As String
            Get
                Return _localModifiedDate
            End Get
            Set(ByVal value As String)
                SetValue(_localModifiedDate, value)
            End Set
        End Property

        Public Property ModifiedUserName() As String
            Get
                Return _modifiedUserName
            End Get
            Set(ByVal value As String)
                SetValue(_modifiedUserName, value)
            End Set
        End Property

        ''' <summary>
        ''' View-side: the histories of this pump, its original history values, and whether they
        ''' were taken. Not data, so neither tracked nor stored.
        ''' </summary>
        <IgnoreDataMember()> Public Property FilteredHistoryList() As New ClientList(Of cSerializedInventoryItemHistory)
        ''' <summary>
        ''' IgnoreDataMember keeps these two out of data-contract serialization. Walk also passes
        ''' over them, since a Hashtable and a Boolean are not IList.
        ''' </summary>
        <IgnoreDataMember()> Public Property SIIHistoryValues() As Hashtable
        <IgnoreDataMember()> Public Property SavedOriginalHistoryValues() As Boolean

        ''' <summary>
        ''' Supplies given with this pump. Walk visits each one, and removed supplies in
        ''' cBFSupplyDeletedList count as a pending change until a save clears them.
        ''' </summary>
        Public Property cBFSupplyList() As New ClientList(Of cBFSupply)
        Public Property cBFSupplyDeletedList() As New ClientList(Of cBFSupply)

#End Region

        ''' <summary>
        ''' Once a serialized category is chosen the issuance fields are required; a disposition
        ''' reason needs its date; a new loan needs its signature.
        ''' </summary>
        <SelfValidation()> _
        Public Sub Validate(ByVal results As ValidationResults)
            ' The six issuance checks run only once a serialized category is picked, so a blank
            ' pump row with no category passes them all.
            If Not _serCategoryId.Equals(Guid.Empty) Then
                Require(results, Me, Not _typeId.Equals(Guid.Empty), "TypeId", "Type")
                Require(results, Me, Not _itemId.Equals(Guid.Empty), "ItemId", "Serial Number")
                Require(results, Me, _serInvHistoryDueDt.HasValue, "SerInvHistoryDueDt", "Contact / Return Date")
                Require(results, Me, Not String.IsNullOrEmpty(_issueReasonCd), "IssueReasonCd", "Reason")
                Require(results, Me, Not String.IsNullOrEmpty(_proofofIdentityCd), "ProofofIdentityCd", "Proof of Identity")
                ' Contact 1 is the only field checked with IsNullOrWhiteSpace. A contact of only
                ' spaces fails, while a reason code of only spaces would pass the IsNullOrEmpty
                ' checks above.
                Require(results, Me, Not String.IsNullOrWhiteSpace(_contact1), "Contact1", "Contact 1")
            End If
            ' Choosing a disposition type, such as a return, requires its recorded date. A
            ' disposition date entered with no type is not checked.
            If Not String.IsNullOrEmpty(_dispositionTransactionTypeCd) Then
                Require(results, Me, _serInvHistoryRecordedDt.HasValue, "SerInvHistoryRecordedDt", "Date")
            End If
            ' Only a pump that is still new needs a signature. Once saved it is clean, so an
            ' existing loan without SI_ID raises no error.
            If isNew Then Require(results, Me, Not _si_ID.Equals(Guid.Empty), "SI_ID", "Signature")
        End Sub
    End Class

    ''' <summary>
    ''' A breastfeeding supply (non-serialized item) given with a pump.
    ''' </summary>
    <HasSelfValidation()> _
    Public Class cBFSupply
        Inherits cBusinessEntity

        Private _bp_ID As Guid
        Private _categoryId, _nsit_ID As Nullable(Of Guid)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Marks the supply as new or not through the base constructor and links it to its pump by
        ''' assigning the field directly.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal breastPumpId As Guid)
            MyBase.New(isNew)
            _bp_ID = breastPumpId
        End Sub

        Public Property BP_ID() As Guid
            Get
                Return _bp_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_bp_ID, value)
            End Set
        End Property

        Public Property CategoryId() As Nullable(Of Guid)
            Get
                Return _categoryId
            End Get
            Set(ByVal value As Nullable(Of Guid))
                SetValue(_categoryId, value)
            End Set
        End Property

        ''' <summary>
        ''' The non-serialized inventory type (the item).
        ''' </summary>
        Public Property NSIT_ID() As Nullable(Of Guid)
            Get
                Return _nsit_ID
            End Get
            Set(ByVal value As Nullable(Of Guid))
                SetValue(_nsit_ID, value)
            End Set
        End Property

        <SelfValidation()> _
        Public Sub Validate(ByVal results As ValidationResults)
            ' Nothing and Guid.Empty both count as not chosen, so a combo box reset to an empty
            ' Guid still fails with "Category".
            Require(results, Me, _categoryId.HasValue AndAlso Not _categoryId.Value.Equals(Guid.Empty), "CategoryId", "Category")
            Require(results, Me, _nsit_ID.HasValue AndAlso Not _nsit_ID.Value.Equals(Guid.Empty), "NSIT_ID", "Item")
        End Sub
    End Class

    ''' <summary>
    ''' Shared by both self-validating classes so that every missing-field error has the same form
    ''' and message ID.
    ''' </summary>
    Friend Module EntityRules
        ''' <summary>
        ''' Adds "{0} is required." (message 9001) with the field's label when the field is not set.
        ''' </summary>
        Friend Sub Require(ByVal results As ValidationResults, ByVal target As Object, ByVal isSet As Boolean, ByVal key As String, ByVal label As String)
            ' Adds a result only when the check fails, so results holds one entry per missing
            ' field. The key names the property, tying the entry to that field. The label is the
            ' result's one parameter. The presenter's DisplayErrorMessages turns "9001" into the
            ' integer 9001, fetches that message, and fills its placeholder from the parameters,
            ' so a missing type shows as "Type is required."
            If Not isSet Then results.AddResult(New WICValidationResult(New List(Of String) From {label}, "9001", target, key, Nothing, Nothing))
        End Sub
    End Module

#End Region

#Region " History and signatures "

    ''' <summary>
    ''' A transaction (issued ISSD, returned, lost, ...) of a serialized item for a participant.
    ''' </summary>
    Public Class cSerializedInventoryItemHistory
        Inherits cBusinessEntity

        ''' <summary>
        ''' _part_ID is the participant and _sii_ID the serialized item. UpdateFamilyAlerts groups
        ''' by _sii_ID and ignores records where it is Guid.Empty.
        ''' </summary>
        Private _part_ID, _sii_ID As Guid
        Private _transactionTypeCd, _comment, _localModifiedDate, _modifiedUserName As String
        Private _dueDt As Nullable(Of DateTimeOffset)
        ''' <summary>
        ''' _recordedDt orders a item's records when the latest one is chosen. As DateTimeOffset
        ''' values they compare by instant, so records made in different time zones still order
        ''' correctly.
        ''' </summary>
        Private _recordedDt, _localModifiedDt As DateTimeOffset
        Private _itemAdded As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A new record is stamped with the current time. An ISSD record made now therefore becomes
        ''' its item's latest record for the next UpdateFamilyAlerts, unless an existing record
        ''' carries a later time.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal participantId As Guid, ByVal transactionTypeCd As String)
            MyBase.New(isNew)
            _part_ID = participantId
            _transactionTypeCd = transactionTypeCd
            ' Assigned directly, not through SetValue; the record is new in any case when isNew is
            ' True.
            _recordedDt = DateTimeOffset.Now
        End Sub

        Public Property Part_ID() As Guid
            Get
                Return _part_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_part_ID, value)
            End Set
        End Property

        Public Property SII_ID() As Guid
            Get
                Return _sii_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_sii_ID, value)
            End Set
        End Property

        ''' <summary>
        ''' "ISSD" is the only value UpdateFamilyAlerts tests. The comparison is ordinal and
        ''' case-sensitive, so "issd" would not raise the alert.
        ''' </summary>
        Public Property TransactionTypeCd() As String
            Get
                Return _transactionTypeCd
            End Get
            Set(ByVal value As String)
                SetValue(_transactionTypeCd, value)
            End Set
        End Property

        Public Property DueDt() As Nullable(Of DateTimeOffset)
            Get
                Return _dueDt
            End Get
            Set(ByVal value As Nullable(Of DateTimeOffset))
                SetValue(_dueDt, value)
            End Set
        End Property

        Public Property RecordedDt() As DateTimeOffset
            Get
                Return _recordedDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_recordedDt, value)
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return _comment
            End Get
            Set(ByVal value As String)
                SetValue(_comment, value)
            End Set
        End Property

        ''' <summary>
        ''' A stored flag only; no code in these classes reads or sets it.
        ''' </summary>
        Public Property ItemAdded() As Boolean
            Get
                Return _itemAdded
            End Get
            Set(ByVal value As Boolean)
                SetValue(_itemAdded, value)
            End Set
        End Property

        Public Property LocalModifiedDt() As DateTimeOffset
            Get
                Return _localModifiedDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_localModifiedDt, value)
            End Set
        End Property

        Public Property LocalModifiedDate() As String
            Get
                Return _localModifiedDate
            End Get
            Set(ByVal value As String)
                SetValue(_localModifiedDate, value)
            End Set
        End Property

        Public Property ModifiedUserName() As String
            Get
                Return _modifiedUserName
            End Get
            Set(ByVal value As String)
                SetValue(_modifiedUserName, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A signature captured for the family.
    ''' </summary>
    Public Class cSignatureImage
        Inherits cBusinessEntity

        ''' <summary>
        ''' _bf_ID ties the image to its family, and _spp_ID to the pad prompt shown. _insertStfpId
        ''' is stored as given; nothing here fills it.
        ''' </summary>
        Private _bf_ID, _insertStfpId, _spp_ID As Guid
        ''' <summary>
        ''' Held as given: the setter passes the array reference to SetValue, and nothing in this
        ''' class copies or checks the bytes.
        ''' </summary>
        Private _capturedImage As Byte()
        Private _captureDt As DateTimeOffset
        Private _insertDt As Date
        Private _noSignatureReasonCd, _personType, _userText As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A new image of the family.
        ''' </summary>
        Public Sub New(ByVal benefitFamilyId As Guid)
            ' Always new. An image made this way makes the family report changes once it is in
            ' cSignatureImageList.
            MyBase.New(True)
            _bf_ID = benefitFamilyId
        End Sub

        Public Property BF_ID() As Guid
            Get
                Return _bf_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_bf_ID, value)
            End Set
        End Property

        Public Property CapturedImage() As Byte()
            Get
                Return _capturedImage
            End Get
            Set(ByVal value As Byte())
                SetValue(_capturedImage, value)
            End Set
        End Property

        Public Property CaptureDt() As DateTimeOffset
            Get
                Return _captureDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_captureDt, value)
            End Set
        End Property

        Public Property InsertDt() As Date
            Get
                Return _insertDt
            End Get
            Set(ByVal value As Date)
                SetValue(_insertDt, value)
            End Set
        End Property

        Public Property InsertStfpId() As Guid
            Get
                Return _insertStfpId
            End Get
            Set(ByVal value As Guid)
                SetValue(_insertStfpId, value)
            End Set
        End Property

        Public Property NoSignatureReasonCd() As String
            Get
                Return _noSignatureReasonCd
            End Get
            Set(ByVal value As String)
                SetValue(_noSignatureReasonCd, value)
            End Set
        End Property

        Public Property PersonType() As String
            Get
                Return _personType
            End Get
            Set(ByVal value As String)
                SetValue(_personType, value)
            End Set
        End Property

        Public Property UserText() As String
            Get
                Return _userText
            End Get
            Set(ByVal value As String)
                SetValue(_userText, value)
            End Set
        End Property

        ''' <summary>
        ''' The signature pad text (prompt) shown.
        ''' </summary>
        Public Property SPP_ID() As Guid
            Get
                Return _spp_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_spp_ID, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has no list properties and is not held in any list shown, so Walk never reaches it from the
    ''' family.
    ''' </summary>
    Public Class cBreastPumpSignatureImage
        Inherits cBusinessEntity

        Private _bp_ID, _si_ID As Guid

        Public Property BP_ID() As Guid
            Get
                Return _bp_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_bp_ID, value)
            End Set
        End Property

        Public Property SI_ID() As Guid
            Get
                Return _si_ID
            End Get
            Set(ByVal value As Guid)
                SetValue(_si_ID, value)
            End Set
        End Property
    End Class

#End Region

End Namespace

Namespace TALMEBEX.ClinicServicesDataModule.Interface.Services

    ''' <summary>
    ''' Holds the family open on the clinic-services screens.
    ''' </summary>
    Public Interface IClinicServicesDataModuleService
        ''' <summary>
        ''' The object last loaded. A reload replaces it, so anything still bound to the old
        ''' participants must rebind, as OnRefreshFamily does through BindParticipants.
        ''' </summary>
        ReadOnly Property BenefitFamily() As BusinessEntities.cBenefitFamily
        ReadOnly Property HeadOfHouseHoldLabel() As String
        ''' <summary>
        ''' Replaces the held family with the proxy's copy. Unsaved changes in the previous object
        ''' are dropped, not merged.
        ''' </summary>
        Sub LoadBenefitFamily(ByVal familyId As Guid)
        ''' <summary>
        ''' Sends the whole family to the proxy and, only after that returns, cleans every walked
        ''' entity and empties every deleted list. If the proxy call throws, the family keeps its
        ''' changes and can be saved again.
        ''' </summary>
        Sub SaveBenefitFamily()
        ''' <summary>
        ''' True when any walked entity is new or changed, or any deleted list has items.
        ''' CheckAndSave(True) uses it to skip the save and let the caller go on.
        ''' </summary>
        ReadOnly Property HasChanges() As Boolean
    End Interface

End Namespace
