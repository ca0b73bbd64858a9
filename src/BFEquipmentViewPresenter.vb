' Presents a benefit family's breastfeeding equipment (breast pumps, their serialized inventory
' history and BF supplies) to a view that calls back into it for lookups, record creation,
' validation, signature capture and saving. Inventory lookups walk the category, type and item or
' level trees returned by the operation service, and reason lists come from the code service.
' Signatures come from the signature service and are added to the family data, to be stored with
' the next family save. Saving is gated on _strErrormsg, which Validate fills. The
' _updatehistorybeforesave flag lets an area change or close run View.UpdateHistoryBeforeSave
' itself, so PrepareToSave does not run it a second time in that cycle.
#Region " Imports "

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms

Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Imports TALMEBEX.Services
Imports TALMEBEX.Services.Interface
Imports TALMEBEX.Services.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Imports TALMEBEX.CSViewModule

Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services

Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services

Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities.Enumerations
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.Enumerations
Imports TALMEBEX.OperationController.Interface
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities.Enumerations
Imports TALMEBEX.SignatureCaptureController.Interface
Imports TALMEBEX.SignatureCaptureController.Interface.Services
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities

Imports TALMEBEX.Services.SystemAdministration
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Imports TALMEBEX.SystemAdminCSProxyService

Imports System.IO

#End Region

''' <summary>
''' Presenter for the BF equipment view. It reads and changes the benefit family held by the clinic
''' services data module service, and relies on the base presenter for the View, WorkItem, family
''' save and close handling.
''' </summary>
Public Class BFEquipmentViewPresenter
    Inherits ClinicServicePresenter(Of IBFEquipmentView)

#Region " Class Member Declarations "

#Region " Constants "
#End Region

#Region " Events "

    ''' <summary>
    ''' Published to global scope under the topic InfantPopUp, so any subscriber in the application
    ''' receives it with a Guid argument.
    ''' </summary>
    <EventPublication("InfantPopUp", PublicationScope.Global)> _
    Public Event InfantBornPopUp As EventHandler(Of EventArgs(Of Guid))

#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Services arrive through the constructor or the ServiceDependency setters below, and each one
    ''' is Nothing until the container has injected it.
    ''' </summary>
    Private _translator As IEntityTranslatorService
    Private _service As IClinicServicesDataModuleService
    Private _systemAdminService As SystemAdminProxyService.ISystemAdminProxyService
    Private _operationservice As IOperationService
    Private _signatureService As ISignatureCaptureService
    Private _systemAdminClinicService As ISystemAdminClinicService
    Private _loginService As ILoginService
    Private _codeService As ICodeService
    Private _systemParmService As ISystemParameterService
    Private _clinicList As ClientList(Of cClinicList) = New ClientList(Of cClinicList)

    ''' <summary>
    ''' Text of the errors found by the last Validate. It is Nothing until Validate, ClearMessages
    ''' or Save first creates it. Save, PrepareToSave, OnChangingCSUIArea and CloseMyView all treat
    ''' a non-empty builder as pending errors.
    ''' </summary>
    Private _strErrormsg As StringBuilder
    Private _sppID As Guid
    Private _signatureID As Guid
    Private _userText As String
    ''' <summary>
    ''' Collects the issuance history records created by CreateBreastPump.
    ''' </summary>
    Private _serinvhistory As New ClientList(Of cSerializedInventoryItemHistory)
    Dim errors As ClientList(Of cErrorMessage)

    Dim _breastpumpsignatureImage As cBreastPumpSignatureImage

    ''' <summary>
    ''' Set to True by Validate when at least one BF supply item fails validation, and reset to
    ''' False at the start of each Validate.
    ''' </summary>
    Private _bfsupplyValidation As Boolean
    ''' <summary>
    ''' True means PrepareToSave must call View.UpdateHistoryBeforeSave. It is set to False once an
    ''' area change or close has already made that call, and set back to True after a save, a denied
    ''' area change or an aborted close.
    ''' </summary>
    Private _updatehistorybeforesave As Boolean = True

#End Region
#End Region

#Region " Constructor/Finalizer "

    ''' <summary>
    ''' The container injects both arguments. Every data property reads the benefit family through
    ''' the injected data module service.
    ''' </summary>
    Sub New(<ServiceDependency()> ByVal service As IClinicServicesDataModuleService, _
    <ServiceDependency()> ByVal translator As IEntityTranslatorService)
        _service = service
        _translator = translator
    End Sub
#End Region

#Region " Interface Properties "
    ''' <summary>
    ''' This setter and the ones after it only store the injected service, and later members read
    ''' them without checking for Nothing.
    ''' </summary>
    <ServiceDependency()> Public WriteOnly Property SystemParmService() As ISystemParameterService
        Set(ByVal value As ISystemParameterService)
            _systemParmService = value
        End Set
    End Property

    <ServiceDependency()> Public WriteOnly Property OperationService() As IOperationService
        Set(ByVal value As IOperationService)
            _operationservice = value
        End Set
    End Property


    <ServiceDependency()> Public WriteOnly Property CodeService() As ICodeService
        Set(ByVal value As ICodeService)
            _codeService = value
        End Set
    End Property

    <ServiceDependency()> Public WriteOnly Property SystemAdminService() As SystemAdminProxyService.ISystemAdminProxyService
        Set(ByVal value As SystemAdminProxyService.ISystemAdminProxyService)
            _systemAdminService = value
        End Set
    End Property

    <ServiceDependency()> Public WriteOnly Property SignatureCaptureService() As ISignatureCaptureService
        Set(ByVal value As ISignatureCaptureService)
            _signatureService = value
        End Set
    End Property

    <ServiceDependency()> Public WriteOnly Property SystemAdminClinicService() As ISystemAdminClinicService
        Set(ByVal value As ISystemAdminClinicService)
            _systemAdminClinicService = value
        End Set
    End Property

    <ServiceDependency()> Public WriteOnly Property LoginService() As ILoginService
        Set(ByVal value As ILoginService)
            _loginService = value
        End Set

    End Property
#End Region

#Region " Event Listeners/Handlers "

    ''' <summary>
    ''' Runs on the UI thread, so the view can rebind its participant header directly.
    ''' </summary>
    <EventSubscription("ShowOverAgeAndDeceased", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowingOverAgeAndDeceased(ByVal sender As Object, ByVal e As System.EventArgs)
        View.BindParticipantHeaderData()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The base refresh runs first so that the view binds the refreshed family.
    ''' </summary>
    Protected Overrides Sub OnRefreshFamily()
        MyBase.OnRefreshFamily()
        View.BindData()
    End Sub

#End Region

#Region " Interface Methods "

#Region "Properties Returning Entire Data Model Or Major Pieces Of It "

    ''' <summary>
    ''' The live benefit family from the data module service. LocalAgencyId, ClinicId and
    ''' SaveSignature all go through it.
    ''' </summary>
    Public ReadOnly Property Data() As cBenefitFamily
        Get
            Return _service.BenefitFamily
        End Get
    End Property

    ''' <summary>
    ''' The participant currently bound in the view. Validate reads its most recent WIC status.
    ''' </summary>
    Public ReadOnly Property Participant() As cParticipant
        Get
            Return View.CurrentBoundParticipant
        End Get
    End Property

    ''' <summary>
    ''' Differs from GetActiveSerializedCategory only in the second argument passed to
    ''' GetSerializedInventoryCategory. The service is called on every read.
    ''' </summary>
    Public ReadOnly Property GetAllSerializedCategory() As ClientList(Of cSerializedInventoryCategoryReadOnly)
        Get
            'Get all the EXISTING Serialized Categories
            Return _operationservice.GetSerializedInventoryCategory(True, False, True)
        End Get
    End Property

    Public ReadOnly Property GetActiveSerializedCategory() As ClientList(Of cSerializedInventoryCategoryReadOnly)
        Get
            'Get all the EXISTING Serialized Categories
            Return _operationservice.GetSerializedInventoryCategory(True, True, True)
        End Get
    End Property

    Public Property BFSupplyValidation() As Boolean
        Get
            Return _bfsupplyValidation
        End Get
        Set(ByVal value As Boolean)
            _bfsupplyValidation = value
        End Set
    End Property

    ''' <summary>
    ''' Flattens the types of every category returned by GetAllSerializedCategory into one list,
    ''' with no status filter.
    ''' </summary>
    Public ReadOnly Property GetAllSerInventoryType() As ClientList(Of cSerializedInventoryTypeReadOnly)
        Get
            'to get all the inventory types of the called BF Equip
            Dim lo_serializedcategorylist As ClientList(Of cSerializedInventoryCategoryReadOnly)
            Dim lo_serializedtypelist As New ClientList(Of cSerializedInventoryTypeReadOnly)

            lo_serializedcategorylist = GetAllSerializedCategory 'All the Serialized Categories even the InActive 

            For Each lo_sericategory As cSerializedInventoryCategoryReadOnly In lo_serializedcategorylist
                For Each lo_serializedtype As cSerializedInventoryTypeReadOnly In lo_sericategory.cSerializedInventoryTypeReadOnlyList
                    lo_serializedtypelist.Add(lo_serializedtype)
                Next
            Next

            Return lo_serializedtypelist

        End Get
    End Property

    ''' <summary>
    ''' Flattens the types of the active categories and also keeps only types whose Status is "A",
    ''' so an inactive type under an active category is left out.
    ''' </summary>
    Public ReadOnly Property GetActiveSerInventoryType() As ClientList(Of cSerializedInventoryTypeReadOnly)
        Get
            'to get all the inventory types of the called BF Equip
            Dim lo_serializedcategorylist As ClientList(Of cSerializedInventoryCategoryReadOnly)
            Dim lo_serializedtypelist As New ClientList(Of cSerializedInventoryTypeReadOnly)

            lo_serializedcategorylist = GetActiveSerializedCategory
            For Each lo_sericategory As cSerializedInventoryCategoryReadOnly In lo_serializedcategorylist
                For Each lo_serializedtype As cSerializedInventoryTypeReadOnly In lo_sericategory.cSerializedInventoryTypeReadOnlyList
                    If lo_serializedtype.Status = "A" Then
                        lo_serializedtypelist.Add(lo_serializedtype)
                    End If
                Next

            Next

            Return lo_serializedtypelist

        End Get
    End Property

    ''' <summary>
    ''' Flattens the items of every type from GetAllSerInventoryType and sorts them in ascending
    ''' order of ProductSerialNr. Each read calls the operation service again.
    ''' </summary>
    Public ReadOnly Property GetSerInventoryItem() As ClientList(Of cSerializedInventoryItemReadOnly)
        Get

            'to get all the inventory items of a given category
            Dim lo_serializedtypelist As ClientList(Of cSerializedInventoryTypeReadOnly)
            Dim lo_serializeditemlist As New ClientList(Of cSerializedInventoryItemReadOnly)

            lo_serializedtypelist = GetAllSerInventoryType
            For Each lo_serializedtype As cSerializedInventoryTypeReadOnly In lo_serializedtypelist


                For Each lo_serializeditem As cSerializedInventoryItemReadOnly In lo_serializedtype.cSerializedInventoryItemReadOnlyList
                    lo_serializeditemlist.Add(lo_serializeditem)
                Next
            Next
            lo_serializeditemlist.SortList("ProductSerialNr", ListSortDirection.Ascending)

            Return lo_serializeditemlist

        End Get
    End Property

    ''' <summary>
    ''' Calls the service with False as the third argument, keeps only types whose Status is "A",
    ''' and returns those types' items unsorted, unlike GetSerInventoryItem.
    ''' </summary>
    Public ReadOnly Property GetSerInventoryItemForType() As ClientList(Of cSerializedInventoryItemReadOnly)
        Get
            Dim lo_serializedcategorylist As ClientList(Of cSerializedInventoryCategoryReadOnly)
            Dim lo_serializedtypelist As New ClientList(Of cSerializedInventoryTypeReadOnly)
            Dim lo_serializeditemlist As New ClientList(Of cSerializedInventoryItemReadOnly)

            lo_serializedcategorylist = _operationservice.GetSerializedInventoryCategory(True, True, False)
            For Each lo_sericategory As cSerializedInventoryCategoryReadOnly In lo_serializedcategorylist

                For Each lo_serializedtype As cSerializedInventoryTypeReadOnly In lo_sericategory.cSerializedInventoryTypeReadOnlyList
                    If lo_serializedtype.Status = "A" Then
                        lo_serializedtypelist.Add(lo_serializedtype)
                    End If
                Next
            Next
            For Each lo_serializedtype As cSerializedInventoryTypeReadOnly In lo_serializedtypelist
                For Each lo_serializeditem As cSerializedInventoryItemReadOnly In lo_serializedtype.cSerializedInventoryItemReadOnlyList
                    lo_serializeditemlist.Add(lo_serializeditem)
                Next
            Next

            Return lo_serializeditemlist
        End Get
    End Property

    ''' <summary>
    ''' Keeps the non-serialized categories whose BFEquipmentIn is True, then puts a newly
    ''' constructed category object at index 0. With three matching categories, the result has four
    ''' entries.
    ''' </summary>
    Public ReadOnly Property GetAllNonSerializedCategory() As ClientList(Of cNonSerializedInventoryCategoryReadonly)
        Get
            Dim lo_nonSerializedCategoryRO As New cNonSerializedInventoryCategoryReadonly
            Dim lo_NonSerializedCategoryList As List(Of cNonSerializedInventoryCategoryReadonly)
            Dim lh_filterList As New Hashtable
            lh_filterList.Add("BFEquipmentIn", True)
            lo_NonSerializedCategoryList = _operationservice.GetNonSerializedInventoryCategory.FindIntheList(lh_filterList)
            lo_NonSerializedCategoryList.Insert(0, lo_nonSerializedCategoryRO)

            Return lo_NonSerializedCategoryList
        End Get
    End Property

    ''' <summary>
    ''' Filters the list from GetAllNonSerializedCategory by Status "A", then puts a newly
    ''' constructed category object at index 0 of the result.
    ''' </summary>
    Public ReadOnly Property GetActiveNonSerializedCategory() As ClientList(Of cNonSerializedInventoryCategoryReadonly)
        Get
            Dim lo_nonSerializedCategoryRO As New cNonSerializedInventoryCategoryReadonly
            Dim lo_NonSerializedCategoryList As List(Of cNonSerializedInventoryCategoryReadonly)
            Dim lh_filterList As New Hashtable
            lh_filterList.Add("Status", "A")
            lo_NonSerializedCategoryList = GetAllNonSerializedCategory.FindIntheList(lh_filterList)
            lo_NonSerializedCategoryList.Insert(0, lo_nonSerializedCategoryRO)
            Return lo_NonSerializedCategoryList
        End Get
    End Property

    ''' <summary>
    ''' Read from the family on each call, so it follows any change to Data.
    ''' </summary>
    Public ReadOnly Property LocalAgencyId() As Guid
        Get
            Return Data.LocalAgencyId
        End Get
    End Property

    Public ReadOnly Property ClinicId() As Guid
        Get
            Return Data.ClinicId
        End Get
    End Property

    ''' <summary>
    ''' Default property, so presenter(categoryID) reads it. An empty categoryID skips both passes
    ''' and returns an empty list. For example, if a type in the requested category has a level for
    ''' the current clinic, only such types are returned. If no type has one, the types with a local
    ''' agency level that has no clinic are returned instead.
    ''' </summary>
    Default Public ReadOnly Property GetAllNonSerializedType(ByVal categoryID As Guid) As ClientList(Of cNonSerializedInventoryTypeReadonly)
        Get

            Dim b_clinicAdded As Boolean = False 'used for see if there is any item with matching clinicy id
            Dim lh_filterList As New Hashtable
            lh_filterList.Add("NSIC_ID", categoryID)

            Dim lo_nonserializedcategorylist As ClientList(Of cNonSerializedInventoryCategoryReadonly)
            Dim lo_NonSerializedTypelist As New ClientList(Of cNonSerializedInventoryTypeReadonly)

            lo_nonserializedcategorylist = GetAllNonSerializedCategory 'All the Non Serialized Categories even the InActive 

            ' All categories are scanned here, but only the asked category's types count, so the
            ' local agency fallback below still runs when the clinic has levels for other
            ' categories only. A type is added once for each matching level.
            If Not categoryID = Guid.Empty Then
                For Each lo_nonsericategory As cNonSerializedInventoryCategoryReadonly In lo_nonserializedcategorylist
                    For Each lo_nonserializedtype As cNonSerializedInventoryTypeReadonly In lo_nonsericategory.cNonSerializedInventoryTypeReadonlyList
                        For Each lo_nonserializedLevel As cNonSerializedInventoryLevelReadonly In lo_nonserializedtype.cNonSerializedInventoryLevelReadonlyList
                            If (lo_nonserializedLevel.Cln_ID = ClinicId) AndAlso lo_nonserializedtype.NSIC_ID = categoryID Then
                                lo_NonSerializedTypelist.Add(lo_nonserializedtype)
                                b_clinicAdded = True
                            End If
                        Next
                    Next
                Next

            End If

            'if there is no item found add the levels of the local agency that have no clinic
            If Not b_clinicAdded Then
                'we need this bolean here for becouse that might have an item with their id and another will be null

                If (Not categoryID = Guid.Empty) Then

                    ' This fallback pass does not check the category. The NSIC_ID filter on the
                    ' return line removes types from other categories.
                    For Each lo_nonsericategory As cNonSerializedInventoryCategoryReadonly In lo_nonserializedcategorylist
                        For Each lo_nonserializedtype As cNonSerializedInventoryTypeReadonly In lo_nonsericategory.cNonSerializedInventoryTypeReadonlyList
                            For Each lo_nonserializedLevel As cNonSerializedInventoryLevelReadonly In lo_nonserializedtype.cNonSerializedInventoryLevelReadonlyList
                                If (lo_nonserializedLevel.LA_ID = LocalAgencyId) AndAlso (lo_nonserializedLevel.Cln_ID.Equals(Guid.Empty) OrElse lo_nonserializedLevel.Cln_ID.Equals(Nothing)) Then
                                    lo_NonSerializedTypelist.Add(lo_nonserializedtype)
                                End If
                            Next
                        Next
                    Next

                End If
            End If
            ' Filters by the requested category through the Hashtable built at the start.
            Return lo_NonSerializedTypelist.FindIntheList(lh_filterList)
        End Get

    End Property

    ''' <summary>
    ''' Applies a Status "A" filter to the result of the default property for the same category.
    ''' </summary>
    Public ReadOnly Property GetActiveNonSerializedType(ByVal categoryID As Guid) As ClientList(Of cNonSerializedInventoryTypeReadonly)
        Get
            Dim lh_filterList As New Hashtable
            lh_filterList.Add("Status", "A")
            Return GetAllNonSerializedType(categoryID).FindIntheList(lh_filterList)
        End Get
    End Property
    ''' <summary>
    ''' Flattens the types of the BF equipment categories from GetAllNonSerializedCategory, with no
    ''' status, clinic or agency filter.
    ''' </summary>
    Public ReadOnly Property GetNonSerializedType() As ClientList(Of cNonSerializedInventoryTypeReadonly)
        Get
            Dim lo_nonserializedcategorylist As ClientList(Of cNonSerializedInventoryCategoryReadonly)
            Dim lo_NonSerializedTypelist As New ClientList(Of cNonSerializedInventoryTypeReadonly)

            lo_nonserializedcategorylist = GetAllNonSerializedCategory 'All the Non Serialized Categories even the InActive 

            For Each lo_nonsericategory As cNonSerializedInventoryCategoryReadonly In lo_nonserializedcategorylist
                For Each lo_nonserializedtype As cNonSerializedInventoryTypeReadonly In lo_nonsericategory.cNonSerializedInventoryTypeReadonlyList
                    lo_NonSerializedTypelist.Add(lo_nonserializedtype)
                Next
            Next
            Return lo_NonSerializedTypelist
        End Get

    End Property

    ''' <summary>
    ''' The setter replaces the whole list, so records added earlier by CreateBreastPump are no
    ''' longer held here afterwards.
    ''' </summary>
    Public Property SerializedInvHistory() As ClientList(Of cSerializedInventoryItemHistory)
        Get
            Return _serinvhistory
        End Get
        Set(ByVal value As ClientList(Of cSerializedInventoryItemHistory))
            _serinvhistory = value
        End Set
    End Property

    Public Property BreastPumpSignatureImage() As cBreastPumpSignatureImage
        Get
            Return _breastpumpsignatureImage
        End Get
        Set(ByVal value As cBreastPumpSignatureImage)
            _breastpumpsignatureImage = value
        End Set
    End Property

    ''' <summary>
    ''' The family's ID, used by SaveSignature as the owner of a new signature image.
    ''' </summary>
    Public ReadOnly Property BenefitFamilyID() As Guid
        Get
            Return _service.BenefitFamily.ID
        End Get
    End Property

    ''' <summary>
    ''' Asked of the login service on each read. SaveSignature stores it as the signature's
    ''' InsertStfpId.
    ''' </summary>
    Public ReadOnly Property CurrentStfpID() As Guid
        Get
            Return _loginService.GetStfpID()
        End Get
    End Property

    Public ReadOnly Property HeadOfHouseHoldLabel() As String
        Get
            Return _service.HeadOfHouseHoldLabel
        End Get
    End Property

    ''' <summary>
    ''' True when the benefit family has a proxy object.
    ''' </summary>
    Public ReadOnly Property IsProxyDefined() As Boolean
        Get
            Return (Not _service.BenefitFamily.Proxy Is Nothing)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Reads code list 90 and copies only its entries with Status "A" into a new list, leaving the
    ''' service's list unchanged.
    ''' </summary>
    Public ReadOnly Property SignatureReasonList() As ClientList(Of cCode)
        Get
            Dim co_allcodes As ClientList(Of cCode)
            Dim co_filteredCodes As New ClientList(Of cCode)
            co_allcodes = _codeService.GetCodeList(90, False).cCodeList
            Dim lh_list As New Hashtable
            lh_list.Add("Status", "A")
            co_allcodes.FindIntheList(lh_list, co_filteredCodes)
            Return co_filteredCodes
        End Get
    End Property

    ''' <summary>
    ''' Maps one of three fixed labels to a code list. Any other label returns a newly constructed,
    ''' unfilled cCodeType. For example, "Proof of Id" calls GetCodeList(110, False, False).
    ''' </summary>
    Public ReadOnly Property GetAllReason(ByVal codetype As String) As cCodeType
        Get
            Dim coCodeType As New cCodeType
            Select Case codetype
                Case "Breast Pump"
                    coCodeType = _codeService.GetCodeList(37, True, False)
                Case "Proof of Id"
                    coCodeType = _codeService.GetCodeList(110, False, False)
                Case "Ser Inv Description"
                    coCodeType = _codeService.GetCodeList(131, True, False)
            End Select
            Return coCodeType
        End Get
    End Property

    ''' <summary>
    ''' Same label mapping as GetAllReason, except that the third argument to GetCodeList is True.
    ''' </summary>
    Public ReadOnly Property GetActiveReason(ByVal codetype As String) As cCodeType
        Get
            Dim coCodeType As New cCodeType
            Select Case codetype
                Case "Breast Pump"
                    coCodeType = _codeService.GetCodeList(37, True, True)
                Case "Proof of Id"
                    coCodeType = _codeService.GetCodeList(110, False, True)
                Case "Ser Inv Description"
                    coCodeType = _codeService.GetCodeList(131, True, True)
            End Select
            Return coCodeType
        End Get
    End Property

    Public Property SPPID() As Guid
        Get
            Return _sppID
        End Get
        Set(ByVal value As Guid)
            _sppID = value
        End Set
    End Property

    ''' <summary>
    ''' Set by SaveSignature to the ID of the newly created signature image.
    ''' </summary>
    Public Property SignatureId() As Guid
        Get
            Return _signatureID
        End Get
        Set(ByVal value As Guid)
            _signatureID = value
        End Set
    End Property

    Public Property UserText() As String
        Get
            Return _userText
        End Get
        Set(ByVal value As String)
            _userText = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is re-armed before anything else. BindHistory runs before View.BindData so that
    ''' each pump's FilteredHistoryList is filled when the view binds it.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        _updatehistorybeforesave = True

        MyBase.OnViewReady()
        View.BindDropDowns(True)
        Call BindHistory()

        View.BindData()
    End Sub

    ''' <summary>
    ''' For each breast pump of each pregnancy of each current participant, this copies in the
    ''' participant's history records whose ID matches the pump's issued or disposition history ID.
    ''' For example, a pump with SIIHIssued_ID H1 and SIIHDisposition_ID H2 receives H1 and H2.
    ''' Records are appended to the existing list.
    ''' </summary>
    Private Sub BindHistory()
        'look thru current participants
        For Each coParticipant As cParticipant In Data.CurrentParticipants
            For Each copregnancy As cPregnancy In coParticipant.cPregnancyList
                For Each copump As cBreastPump In copregnancy.cBreastPumpList
                    For Each coSDispHist As cSerializedInventoryItemHistory In coParticipant.cSerializedInventoryItemHistoryList
                        If copump.SIIHDisposition_ID.Equals(coSDispHist.ID) OrElse copump.SIIHIssued_ID.Equals(coSDispHist.ID) Then
                            'This is one to show here
                            copump.FilteredHistoryList.Add(coSDispHist)
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates an "ISSD" history record for the participant, registers it in SerializedInvHistory,
    ''' and builds the pump around that record's ID. The record is placed in the pump's
    ''' FilteredHistoryList straight away, before any BindHistory. The pump is not attached to a
    ''' pregnancy here; the caller does that.
    ''' </summary>
    Public Function CreateBreastPump(ByVal pregnancyid As Guid, ByVal participantid As Guid) As cBreastPump
        'create serialized inventory history item
        Dim cosIIHist As New cSerializedInventoryItemHistory(True, participantid, "ISSD")
        SerializedInvHistory.Add(cosIIHist)

        Dim copump As New cBreastPump(True, pregnancyid, cosIIHist.ID)
        copump.FilteredHistoryList.Add(cosIIHist)

        Return copump
    End Function

    ''' <summary>
    ''' Only builds the history record. It is not added to SerializedInvHistory or to any
    ''' participant list, so the caller must attach it.
    ''' </summary>
    Public Function CreateDispositionHistory(ByVal participantid As Guid, ByVal transactiontypecd As String) As cSerializedInventoryItemHistory

        'create serialized inventory history item
        Dim cosIIHist As New cSerializedInventoryItemHistory(True, participantid, transactiontypecd)

        Return cosIIHist


    End Function
    ''' <summary>
    ''' Builds a supply linked to the given pump ID without adding it to any list.
    ''' </summary>
    Public Function CreateBfSupply(ByVal breastpumpid As Guid) As cBFSupply
        Dim cobfsupply As New cBFSupply(True, breastpumpid)
        Return cobfsupply

    End Function

    ''' <summary>
    ''' Returns False without saving while _strErrormsg holds errors. Otherwise it saves the family
    ''' and restores the view's selection. View.ValueSaved is set to True in both cases.
    ''' </summary>
    Protected Overrides Function Save() As Boolean
        'to display all error messages
        Dim lb_ret As Boolean = True
        Me.View.SetFocus()
        Me.View.ValueSaved = True

        ' Save can run before any Validate. An empty builder created here counts as "no errors"
        ' and lets the save go ahead.
        If _strErrormsg Is Nothing Then
            _strErrormsg = New StringBuilder
        End If

        If _strErrormsg.Length <= 0 Then
            'check previous state of saveable items
            Dim copreg As cPregnancy = Me.View.CurrentPregnancy
            Dim copump As cBreastPump = Me.View.CurrentBreastPump

            MyBase.SaveBenefitFamily()
            ' Re-armed so that the next PrepareToSave updates history again.
            _updatehistorybeforesave = True

            'refresh the history lists
            Call BindHistory()

            'rebind the view items with new info
            If copreg Is Nothing Then
                View.BindData()
            Else
                If Not copump Is Nothing Then
                    View.BindData(copreg.ID, copump.ID)
                Else
                    View.BindData(copreg.ID)
                End If

            End If
        Else
            ' Shows every accumulated validation line in a single dialog.
            MessageBox.Show(_strErrormsg.ToString(), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            lb_ret = False
        End If

        Return lb_ret

    End Function


    'When the system is closing free up document lock and unlock save button 
    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()

        MyBase.View.PrepareToClose()
    End Sub

    ''' <summary>
    ''' History is updated only when a builder exists with no errors and the flag is still set. The
    ''' view's preparation then runs before the base.
    ''' </summary>
    Protected Overrides Sub PrepareToSave()
        If Not _strErrormsg Is Nothing Then
            If _strErrormsg.Length <= 0 Then
                If _updatehistorybeforesave Then
                    Me.View.UpdateHistoryBeforeSave()
                End If
            End If
        End If

        View.ViewPrepareToSave()
        MyBase.PrepareToSave()
    End Sub

    ''' <summary>
    ''' Updates history before the base handler, which may trigger a save. Clearing the flag stops
    ''' PrepareToSave from updating history a second time.
    ''' </summary>
    <EventSubscription("ChangingCSUIArea", Thread:=ThreadOption.UserInterface)> _
    Public Overrides Sub OnChangingCSUIArea(ByVal sender As Object, ByVal e As EventArgs(Of String, Boolean))
        If Not _strErrormsg Is Nothing Then
            If Not _strErrormsg.Length > 0 Then
                Me.View.UpdateHistoryBeforeSave()
                _updatehistorybeforesave = False
            End If
        End If

        'pass on request to work item handler
        'this is where the document lock is unlock
        MyBase.OnChangingCSUIArea(sender, e)

        ' e.Second is False when the change was denied. The flag is re-armed so that a later save
        ' updates history again.
        If Not e.Second Then
            'if denies
            _updatehistorybeforesave = True ' So that control will again come to base.save
        End If

    End Sub

#Region "Override"
    ''' <summary>
    ''' Handles both the Close and CloseYourView topics. The CheckAndSave result is written back
    ''' into e.Data so the publisher learns whether the close went ahead.
    ''' </summary>
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub CloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))

        If Not _strErrormsg Is Nothing Then
            If Not _strErrormsg.Length > 0 Then
                Me.View.UpdateHistoryBeforeSave()
                _updatehistorybeforesave = False
            End If
        End If

        e.Data = CheckAndSave(True)
        If e.Data Then
            OnCloseView()
        Else
            'if the close is aborted or failed, 
            'reset the flag to save and update the history
            _updatehistorybeforesave = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds _strErrormsg and returns True only when no error was collected. Validation results
    ''' carry numeric error IDs in Message, which are turned into formatted messages. For example, a
    ''' pump with no serialized category and a Nothing supply list gets error 10050 formatted with
    ''' "BF Equipment", and the method returns False.
    ''' </summary>
    Public Function Validate(ByVal bpump As cBreastPump, ByVal bfsupplylist As ClientList(Of cBFSupply)) As Boolean

        _strErrormsg = New StringBuilder

        Dim lo_errmsgsvc As ErrorMessageController.Interface.Services.IErrorMessageService = WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)()
        Dim lo_errors As New ClientList(Of cErrorMessage)

        _bfsupplyValidation = False


        ' Raised only when both the serialized category and the supply list are missing. An empty,
        ' non-Nothing supply list does not trigger it.
        If bpump.SerCategoryId.Equals(Guid.Empty) AndAlso bfsupplylist Is Nothing Then

            Dim lo_error As cErrorMessage = lo_errmsgsvc.GetErrorMessage(10050)
            lo_error.PublicErrorDc = String.Format(lo_error.PublicErrorDc, "BF Equipment")
            lo_errors.Add(lo_error)
            _strErrormsg.AppendLine(lo_error.PublicErrorDc)
        End If

        'validate breast pump first
        Dim lo_breastVResults As ValidationResults = Validation.Validate(Of cBreastPump)(bpump)

        ' Convert.ToInt32 throws if a result's Message is not a number, so the validators must put
        ' error IDs there.
        For Each lo_breastVResult As WICValidationResult In lo_breastVResults

            Dim lo_error As cErrorMessage = lo_errmsgsvc.GetErrorMessage(Convert.ToInt32(lo_breastVResult.Message))

            lo_error.PublicErrorDc = String.Format(lo_error.PublicErrorDc, lo_breastVResult.Parameters)

            lo_errors.Add(lo_error)
            _strErrormsg.AppendLine(lo_error.PublicErrorDc)
        Next

        ' A Nothing list skips supply validation entirely.
        If Not bfsupplylist Is Nothing Then
            'validate BFsupply if it is available to be verified
            For Each bfsupplyitem As cBFSupply In bfsupplylist
                Dim lo_bfsupplyVResults As ValidationResults = Validation.Validate(Of cBFSupply)(bfsupplyitem)

                For Each lo_bfsupplyVResult As WICValidationResult In lo_bfsupplyVResults

                    Dim lo_error As cErrorMessage = lo_errmsgsvc.GetErrorMessage(Convert.ToInt32(lo_bfsupplyVResult.Message))

                    lo_error.PublicErrorDc = String.Format(lo_error.PublicErrorDc, lo_bfsupplyVResult.Parameters)

                    lo_errors.Add(lo_error)
                    _strErrormsg.AppendLine(lo_error.PublicErrorDc)
                    ' Marks that the failure came from a supply item, so the view can tell supply
                    ' errors from pump errors.
                    _bfsupplyValidation = True

                Next
            Next
        End If

        'You cannot add a BF Supply to a deceased or overage or Pending WIC Status Participant:
        Select Case Participant.MostRecentParticipantStatus.WICStatusCd.Trim.ToUpper
            ' Any of these five status codes adds error 10437. It goes into the displayed list and
            ' makes the method return False, but it is not appended to _strErrormsg, which is the
            ' only thing Save checks.
            Case "W", "D", "I", "P", "T"
                Dim lo_error As cErrorMessage = lo_errmsgsvc.GetErrorMessage(10437)
                lo_error.PublicErrorDc = String.Format(lo_error.PublicErrorDc, "Participant's", Participant.FormattedWICStatus)
                lo_errors.Add(lo_error)
            Case Else

        End Select

        ' Shows every collected error in the view, and does so even when the list is empty.
        DisplayErrorMessages(lo_errors)

        Return lo_errors.Count() = 0

    End Function

#End Region
    ''' <summary>
    ''' Fails with a single result carrying error ID "9001" when the entity has no signature pad
    ''' prompt text. The results are shown before IsValid is returned.
    ''' </summary>
    Public Function ValidateSignature(ByVal signaturepadEntity As SignaturePadDatasetEntity) As Boolean
        Dim e_results As ValidationResults = New ValidationResults

        'check for present of signature Pad Text
        If signaturepadEntity.SignaturePadPromptList.Length <= 0 Then
            'add invalid results to the list
            Dim lo_requiredPromptNames As List(Of String) = New List(Of String)
            lo_requiredPromptNames.Add("Signature Pad Text")
            e_results.AddResult(New WICValidationResult(lo_requiredPromptNames, "9001", Me, "Signature Pad Text", Nothing, Nothing))
        End If

        DisplayErrorMessages(e_results)
        Return e_results.IsValid
    End Function

    ''' <summary>
    ''' Passes straight through to the system admin clinic service.
    ''' </summary>
    Public Function GetSignaturePadEntity(ByVal typeCode As String, ByVal languageCode As String) As SignaturePadDatasetEntity
        Return _systemAdminClinicService.GetSignaturePadTextByCode(typeCode, languageCode)
    End Function

    ''' <summary>
    ''' Passes straight through to the signature capture service.
    ''' </summary>
    Public Function GetSignatureFromPad(ByVal request As SignatureRequest) As SignatureResponse
        Return _signatureService.GetSignature(request)
    End Function

    ''' <summary>
    ''' Builds a new signature image for the family from the pad response and links it to the pump
    ''' through SI_ID. It records the image's ID in SignatureId and adds the image to the family's
    ''' list. Nothing is stored here.
    ''' </summary>
    Public Sub SaveSignature(ByVal currentBreastPump As cBreastPump, ByVal response As SignatureResponse)
        'perform the save

        'Note: benefitfamily.setclean which the onsave method in the clinic services data module will take care of saving the new signatureimage.

        'if no previous signature image - create a new one
        Dim coSignature As cSignatureImage = New cSignatureImage(BenefitFamilyID)
        'The response provides a byte array containing the signature image.  
        'The byte array should be bound to the SI_Image field in your application data object.  The code 
        'below assigns the image to CSVM SignatureImage poco to be passed to the SaveSignature call.

        If Not response.ImageCapture Is Nothing Then
            coSignature.CapturedImage = response.ImageCapture

            'If you want to display the signature to the user in an Image control, you 
            'can add an imagestream object so you don't need to perform a database query.
        End If

        ' The capture time keeps the local offset, while InsertDt is in UTC.
        coSignature.CaptureDt = DateTimeOffset.Now
        coSignature.InsertDt = DateTime.UtcNow  ' Not saved, so data model assign backend insert date 
        coSignature.InsertStfpId = CurrentStfpID ' This is saved, so the current STFP ID
        coSignature.NoSignatureReasonCd = response.ReasonCode
        coSignature.PersonType = response.PersonType
        coSignature.SPP_ID = response.SPP_ID
        coSignature.UserText = response.SignaturePadText
        ' SignatureId and the pump's SI_ID both point to the new image. Replacing either one alone
        ' would leave the link inconsistent.
        SignatureId = coSignature.ID
        currentBreastPump.SI_ID = coSignature.ID
        Data.cSignatureImageList.Add(coSignature)

    End Sub

    ''' <summary>
    ''' Writes the image into a memory stream in the given format and returns the stream's bytes.
    ''' The Using block disposes the stream after the copy.
    ''' </summary>
    Private Shared Function ConvertImageToByteArray(ByVal imageToConvert As Image, ByVal formatOfImage As Imaging.ImageFormat) As Byte()
        Dim arr_returnBytes() As Byte
        Using l_ms As New MemoryStream()
            imageToConvert.Save(l_ms, formatOfImage)
            arr_returnBytes = l_ms.ToArray()
        End Using
        Return arr_returnBytes
    End Function


    ''' <summary>
    ''' Returns an empty string for Nothing or empty input. Otherwise it searches code list 90 for
    ''' the first entry whose LongDc matches and returns its AssignedCd. If nothing matches, the
    ''' result comes from the newly constructed cCode.
    ''' </summary>
    Private Function AssignedCode(ByVal longDescription As String) As String
        AssignedCode = String.Empty
        If Not String.IsNullOrEmpty(longDescription) Then
            Dim co_allcodes As ClientList(Of cCode)
            Dim co_customcode As New cCode
            co_allcodes = _codeService.GetCodeList(90, False).cCodeList
            Dim lh_list As New Hashtable
            lh_list.Add("LongDc", longDescription)
            co_allcodes.FindFirstInTheList(lh_list, co_customcode)
            Return co_customcode.AssignedCd
        End If
    End Function


    ''' <summary>
    ''' Resets the error text to empty and shows an empty error list. After this, Save and
    ''' PrepareToSave treat the presenter as having no pending errors.
    ''' </summary>
    Public Sub ClearMessages()
        _strErrormsg = New StringBuilder
        Dim errormessages As New ClientList(Of cErrorMessage)
        DisplayErrorMessages(errormessages)

    End Sub

    ''' <summary>
    ''' Formats message 9040 with "BF Equipment record" and returns True only when the user answers
    ''' Yes. The True argument makes the service lookup throw if the error message service is not
    ''' registered.
    ''' </summary>
    Public Function GetDeleteConfirmation() As Boolean
        Dim errormessageservice As ErrorMessageController.Interface.Services.IErrorMessageService = MyBase.WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim l_errorMsg As cErrorMessage = errormessageservice.GetErrorMessage(9040)
        l_errorMsg.PublicErrorDc = String.Format(l_errorMsg.PublicErrorDc, "BF Equipment record")
        Return System.Windows.Forms.MessageBox.Show(l_errorMsg.PublicErrorDc, _
                                "Delete Confirmation", _
                                  MessageBoxButtons.YesNo, _
                                  MessageBoxIcon.Question).Equals(DialogResult.Yes)
    End Function
    ''' <summary>
    ''' Same as GetDeleteConfirmation, but the message is formatted with "Non-Serialized Items".
    ''' </summary>
    Public Function GetNonSerializedDeleteConfirmation() As Boolean
        Dim errormessageservice As ErrorMessageController.Interface.Services.IErrorMessageService = MyBase.WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim l_errorMsg As cErrorMessage = errormessageservice.GetErrorMessage(9040)
        l_errorMsg.PublicErrorDc = String.Format(l_errorMsg.PublicErrorDc, "Non-Serialized Items")
        Return System.Windows.Forms.MessageBox.Show(l_errorMsg.PublicErrorDc, _
                                "Delete Confirmation", _
                                  MessageBoxButtons.YesNo, _
                                  MessageBoxIcon.Question).Equals(DialogResult.Yes)
    End Function

#Region " Methods  "

#End Region
#End Region

End Class
