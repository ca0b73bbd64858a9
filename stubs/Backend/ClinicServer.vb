' Stand-in for the clinic server behind the services: code tables, inventory, error messages, signature pad texts, staff
' sign-in and rights, and the family records, all over the plain data file clinic-data.json (loaded at start; a saved
' family is written back to it).
Imports System.IO
Imports System.Reflection
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.Services.Interface
Imports TALMEBEX.Services.SystemAdministration
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.SystemAdminCSProxyService.SystemAdminProxyService

''' <summary>
''' The server: holds the data file's contents and answers every service the screen asks for. Answers are fresh copies
''' (except the non-serialized catalog and the unit rights), so callers may change, sort or insert into what they get.
''' </summary>
Public Class ClinicServer
    Implements IClinicServicesProxyService, IOperationService, ICodeService, IErrorMessageService, ILoginService,
        ISystemAdminClinicService, ISystemParameterService, ISystemAdminProxyService, IEntityTranslatorService

#Region " Data file "
    Private ReadOnly _dataFile As String
    Private Shared ReadOnly _settings As New JsonSerializerSettings With {.ContractResolver = New DataFileContractResolver, .Formatting = Formatting.Indented}

    ''' <summary>
    ''' Loads the clinic-data.json beside this assembly.
    ''' </summary>
    Public Sub New()
        Me.New(Path.Combine(Path.GetDirectoryName(GetType(ClinicServer).Assembly.Location), "clinic-data.json"))
    End Sub

    Public Sub New(ByVal dataFile As String)
        _dataFile = dataFile
        Data = JsonConvert.DeserializeObject(Of ClinicData)(File.ReadAllText(dataFile), _settings)
    End Sub

    Public ReadOnly Property Data As ClinicData

    ''' <summary>
    ''' Writes the whole model back to the data file.
    ''' </summary>
    Public Sub Save()
        File.WriteAllText(_dataFile, JsonConvert.SerializeObject(Data, _settings))
    End Sub

    Private Shared Function Copy(Of T)(ByVal value As T) As T
        Return JsonConvert.DeserializeObject(Of T)(JsonConvert.SerializeObject(value, _settings), _settings)
    End Function

    ''' <summary>
    ''' Calls the action on every business entity reachable through entity and list properties.
    ''' </summary>
    Private Shared Sub Walk(ByVal value As Object, ByVal action As Action(Of cBusinessEntity))
        If TypeOf value Is IList Then
            For Each item As Object In CType(value, IList)
                Walk(item, action)
            Next
        ElseIf TypeOf value Is cBusinessEntity Then
            action(CType(value, cBusinessEntity))
            For Each p As PropertyInfo In value.GetType.GetProperties()
                If p.GetIndexParameters.Length = 0 AndAlso (GetType(cBusinessEntity).IsAssignableFrom(p.PropertyType) OrElse
                    (GetType(IList).IsAssignableFrom(p.PropertyType) AndAlso Not p.PropertyType.IsArray)) Then Walk(p.GetValue(value), action)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps what the client only computes or tracks (change flags, filtered and deleted lists, read-only values) out of
    ''' the file and out of copies: a saved family's deleted lists are thereby deleted.
    ''' </summary>
    Private Class DataFileContractResolver
        Inherits DefaultContractResolver
        Private Shared ReadOnly _clientOnly As String() = {"isNew", "isChanged", "FilteredHistoryList", "SIIHistoryValues",
            "SavedOriginalHistoryValues", "HasOutstandingSerializedItem"}

        Protected Overrides Function CreateProperty(ByVal member As MemberInfo, ByVal memberSerialization As MemberSerialization) As JsonProperty
            Dim p As JsonProperty = MyBase.CreateProperty(member, memberSerialization)
            If _clientOnly.Contains(p.PropertyName) OrElse p.PropertyName.EndsWith("DeletedList") OrElse
                (Not p.Writable AndAlso Not GetType(IList).IsAssignableFrom(p.PropertyType)) Then p.Ignored = True
            Return p
        End Function
    End Class
#End Region

#Region " IClinicServicesProxyService "
    Public Function GetBenefitFamily(ByVal familyId As Guid) As cBenefitFamily Implements IClinicServicesProxyService.GetBenefitFamily
        Return Copy(Data.Families.FirstOrDefault(Function(f) f.ID = familyId))
    End Function

    ''' <summary>
    ''' Stamps the new and changed records with the modified date and user (as the server's audit columns would), stores
    ''' a copy of the family in place of the saved one and writes the data file.
    ''' </summary>
    Public Sub SaveBenefitFamily(ByVal family As cBenefitFamily) Implements IClinicServicesProxyService.SaveBenefitFamily
        Dim now As DateTimeOffset = DateTimeOffset.Now
        Dim audit As New Dictionary(Of String, Object) From {{"LocalModifiedDt", now}, {"LocalModifiedDate", now.ToString("g")}, {"ModifiedUserName", Data.StaffName}}
        Walk(family, Sub(entity)
                         If Not (entity.isNew OrElse entity.isChanged) Then Return
                         For Each pair As KeyValuePair(Of String, Object) In audit
                             Dim p As PropertyInfo = entity.GetType.GetProperty(pair.Key)
                             If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(entity, pair.Value)
                         Next
                     End Sub)
        Dim stored As cBenefitFamily = Copy(family)
        Dim index As Integer = Data.Families.FindIndex(Function(f) f.ID = family.ID)
        If index < 0 Then Data.Families.Add(stored) Else Data.Families(index) = stored
        Save()
    End Sub

    Public Function GetBenefitFamilyIds() As List(Of Guid) Implements IClinicServicesProxyService.GetBenefitFamilyIds
        Return Data.Families.Select(Function(f) f.ID).ToList()
    End Function
#End Region

#Region " IOperationService "
    ''' <summary>
    ''' Each item's history is its catalog history plus the families' saved histories of that item, so an issued item
    ''' shows ISSD as its latest history and a returned one RTRN.
    ''' </summary>
    Public Function GetSerializedInventoryCategory(ByVal addBlank As Boolean, ByVal activeOnly As Boolean, ByVal currentClinicOnly As Boolean) As ClientList(Of cSerializedInventoryCategoryReadOnly) Implements IOperationService.GetSerializedInventoryCategory
        Dim categories As ClientList(Of cSerializedInventoryCategoryReadOnly) = Copy(Data.SerializedCategories)
        Dim familyHistories = Data.Families.SelectMany(Function(f) f.CurrentParticipants).SelectMany(Function(p) p.cSerializedInventoryItemHistoryList).ToList()
        If activeOnly Then categories.RemoveAll(Function(c) c.Status <> "A")
        For Each category As cSerializedInventoryCategoryReadOnly In categories
            For Each type As cSerializedInventoryTypeReadOnly In category.cSerializedInventoryTypeReadOnlyList
                If currentClinicOnly Then type.cSerializedInventoryItemReadOnlyList.RemoveAll(Function(i) i.Cln_ID <> Data.ClinicId)
                For Each item As cSerializedInventoryItemReadOnly In type.cSerializedInventoryItemReadOnlyList
                    item.cSerializedInventoryItemHistoryReadOnlyList.AddRange(familyHistories.Where(Function(h) h.SII_ID = item.ID).Select(
                        Function(h) New cSerializedInventoryItemHistoryReadOnly With {.ID = h.ID, .SII_ID = h.SII_ID, .TransactionTypeCd = h.TransactionTypeCd, .RecordedDt = h.RecordedDt}))
                Next
            Next
            If addBlank Then category.cSerializedInventoryTypeReadOnlyList.Insert(0, New cSerializedInventoryTypeReadOnly)
        Next
        If addBlank Then categories.Insert(0, New cSerializedInventoryCategoryReadOnly)
        Return categories
    End Function

    ''' <summary>The same entries on every call, as a client's code-table cache gives them (the grid's category editor finds its entry again by reference).</summary>
    Public Function GetNonSerializedInventoryCategory() As ClientList(Of cNonSerializedInventoryCategoryReadonly) Implements IOperationService.GetNonSerializedInventoryCategory
        Return Data.NonSerializedCategories
    End Function
#End Region

#Region " ICodeService "
    Public Function GetCodeList(ByVal codeType As Integer, ByVal addBlank As Boolean) As cCodeType Implements ICodeService.GetCodeList
        Return GetCodeList(codeType, addBlank, False)
    End Function

    Public Function GetCodeList(ByVal codeType As Integer, ByVal addBlank As Boolean, ByVal activeOnly As Boolean) As cCodeType Implements ICodeService.GetCodeList
        Dim codes As cCodeType = If(Copy(Data.CodeTypes.FirstOrDefault(Function(c) c.CodeTypeId = codeType)), New cCodeType With {.CodeTypeId = codeType})
        If activeOnly Then codes.cCodeList.RemoveAll(Function(c) c.Status <> "A")
        If addBlank Then codes.cCodeList.Insert(0, New cCode)
        Return codes
    End Function
#End Region

#Region " IErrorMessageService "
    Public Function GetErrorMessage(ByVal errorMessageId As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
        Return If(Copy(Data.ErrorMessages.FirstOrDefault(Function(m) m.ErrorMessageId = errorMessageId)),
            New cErrorMessage With {.ErrorMessageId = errorMessageId, .PublicErrorDc = "Unknown error message " & errorMessageId & "."})
    End Function
#End Region

#Region " ILoginService "
    Public Function GetStfpID() As Guid Implements ILoginService.GetStfpID
        Return Data.StaffId
    End Function

    Public Function GetUnitAccess(ByVal unitName As String, ByVal asOf As Date) As IUnitAccess Implements ILoginService.GetUnitAccess
        Return Data.Rights.FirstOrDefault(Function(r) r.UnitName.EqualsMe(unitName))
    End Function
#End Region

#Region " ISystemAdminClinicService "
    ''' <summary>
    ''' A type and language with no text give an entity without prompts.
    ''' </summary>
    Public Function GetSignaturePadTextByCode(ByVal typeCode As String, ByVal languageCode As String) As SignaturePadDatasetEntity Implements ISystemAdminClinicService.GetSignaturePadTextByCode
        Return If(Copy(Data.SignaturePadTexts.FirstOrDefault(Function(s) s.TypeCd.EqualsMe(typeCode) AndAlso s.LanguageCd.EqualsMe(languageCode))),
            New SignaturePadDatasetEntity With {.TypeCd = typeCode, .LanguageCd = languageCode, .SignaturePadPromptList = New String() {}})
    End Function
#End Region

End Class
