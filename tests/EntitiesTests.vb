Imports System.ComponentModel
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports Xunit

''' <summary>
''' Covers ClientList lookups and sorting, the self-validation rules of pumps and supplies, change
''' notification and a formatted status.
''' </summary>
Public Class EntitiesTests

    <Fact()> _
    Public Sub ClientListFindsByEveryKeyAndSorts()
        ' a and b share a part ID and a and c share the ISSD type, so only a meets the two-key
        ' filter below.
        Dim part As Guid = Guid.NewGuid()
        Dim a As New cSerializedInventoryItemHistory(True, part, "ISSD")
        Dim b As New cSerializedInventoryItemHistory(True, part, "RTRN")
        Dim c As New cSerializedInventoryItemHistory(True, Guid.NewGuid(), "ISSD")
        Dim list As New ClientList(Of cSerializedInventoryItemHistory) From {a, b, c}

        ' Keys in any case, every key must match; an empty filter matches nothing.
        Assert.Equal({a}, list.FindIntheList(New Hashtable From {{"Part_Id", part}, {"transactiontypecd", "ISSD"}}))
        Assert.Empty(list.FindIntheList(New Hashtable))
        ' A freshly made Guid matches no record, so the single lookup gives Nothing.
        Assert.Null(list.FindFirstInTheList(New Hashtable From {{"Id", Guid.NewGuid()}}))
        Dim filled As New ClientList(Of cSerializedInventoryItemHistory)
        ' This overload fills the given list with the ISSD records a and c, in list order.
        list.FindIntheList(New Hashtable From {{"TransactionTypeCd", "ISSD"}}, filled)
        Assert.Equal({a, c}, filled)

        ' A Nullable matches by its value, as a filter value and as a property.
        Dim pump As New cBreastPump(True, Guid.Empty, b.ID)
        ' The pump is made with b.ID as its third argument, and a lookup by its nullable
        ' SIIHIssued_ID is expected to find b.
        Assert.Same(b, list.FindFirstInTheList(New Hashtable From {{"Id", pump.SIIHIssued_ID}}))
        Dim supply As New cBFSupply(True, pump.ID) With {.CategoryId = part}
        ' Of the two supplies, only one has CategoryId set, and a plain Guid filter value finds
        ' it.
        Assert.Same(supply, New ClientList(Of cBFSupply) From {New cBFSupply(True, pump.ID), supply}.FindFirstInTheList(New Hashtable From {{"CategoryId", part}}))

        ' The ByRef overload sets the first match and leaves the result when none matches.
        Dim found As cSerializedInventoryItemHistory = Nothing
        list.FindFirstInTheList(New Hashtable From {{"ID", c.ID}}, found)
        Assert.Same(c, found)
        ' An empty filter matches nothing, so found still holds c from the previous call.
        list.FindFirstInTheList(New Hashtable, found)
        Assert.Same(c, found)

        ' a is stamped first, c one day later and b two days later, so the descending sort gives
        ' b, c, a.
        a.RecordedDt = New DateTimeOffset(2024, 3, 1, 0, 0, 0, TimeSpan.Zero)
        b.RecordedDt = a.RecordedDt.AddDays(2)
        c.RecordedDt = a.RecordedDt.AddDays(1)
        list.SortList("RecordedDt", ListSortDirection.Descending)
        Assert.Equal({b, c, a}, list)
        ' Sorting by type with a lower-case key puts ISSD before RTRN. c and a tie and keep their
        ' order from b, c, a, which gives c, a, b.
        list.SortList("transactionTypeCd", ListSortDirection.Ascending)
        Assert.Equal({c, a, b}, list)
    End Sub

    <Fact()> _
    Public Sub PumpAndSupplyRulesAndChangeTracking()
        ' A new pump with a category and a disposition reason, nothing else filled.
        Dim pump As New cBreastPump(True, Guid.NewGuid(), Guid.NewGuid()) With {.SerCategoryId = Guid.NewGuid(), .DispositionTransactionTypeCd = "RTRN"}
        ' Each entry is a broken member key and its label. The category and disposition reason set
        ' above appear nowhere in the list.
        Assert.Equal({"TypeId Type", "ItemId Serial Number", "SerInvHistoryDueDt Contact / Return Date", "IssueReasonCd Reason",
                      "ProofofIdentityCd Proof of Identity", "Contact1 Contact 1", "SerInvHistoryRecordedDt Date", "SI_ID Signature"}, Broken(pump))
        ' A pump from the parameterless constructor is expected to break no rule.
        Assert.Empty(Broken(New cBreastPump()))
        With pump
            .TypeId = Guid.NewGuid() : .ItemId = Guid.NewGuid() : .SerInvHistoryDueDt = Today : .IssueReasonCd = "R"
            .ProofofIdentityCd = "P" : .Contact1 = "Ann" : .SerInvHistoryRecordedDt = Today : .SI_ID = Guid.NewGuid()
        End With
        Assert.Empty(Broken(pump))

        ' Guid.Empty counts as no category, so both the category and the item are reported.
        Dim supply As New cBFSupply(True, pump.ID) With {.CategoryId = Guid.Empty}
        Assert.Equal({"CategoryId Category", "NSIT_ID Item"}, Broken(supply))
        supply.CategoryId = Guid.NewGuid()
        supply.NSIT_ID = Guid.NewGuid()
        Assert.Empty(Broken(supply))

        ' A different value marks the entity changed and names the property; an equal one does nothing.
        Dim clean As New cBreastPump() With {.Contact1 = "Ann"}
        ' SetClean comes before the handler is added, so only the later assignments are observed.
        clean.SetClean()
        Dim names As New List(Of String)
        AddHandler clean.PropertyChanged, Sub(sender, e) names.Add(e.PropertyName)
        ' Assigning the value already held raises no event and leaves isChanged False. Only the
        ' assignment of a different value names Contact1, and it does so once.
        clean.Contact1 = "Ann"
        Assert.False(clean.isChanged)
        clean.Contact1 = "Bea"
        Assert.True(clean.isChanged)
        Assert.Equal({"Contact1"}, names)

        Dim participant As New cParticipant With {.MostRecentParticipantStatus = New cParticipantStatus With {.WICStatusCd = "T"}}
        ' Status code T formats as Terminated. RefreshesFromOtherScreens expects the same text on
        ' the screen.
        Assert.Equal("Terminated", participant.FormattedWICStatus)
    End Sub

    ''' <summary>
    ''' The broken rules as "key label", each checked to be message 9001 with one parameter.
    ''' </summary>
    Private Shared Function Broken(ByVal target As Object) As List(Of String)
        ' Cast throws if any result is not a WICValidationResult, so this also checks that the
        ' entities add that type.
        Dim results As List(Of WICValidationResult) = Validation.Validate(target).Cast(Of WICValidationResult)().ToList()
        Assert.All(results, Sub(r) Assert.Equal("9001", r.Message))
        Assert.All(results, Sub(r) Assert.Single(r.Parameters))
        ' Joins the key and the label; for example, TypeId with the label Type gives "TypeId
        ' Type".
        Return results.Select(Function(r) r.Key & " " & r.Parameters(0)).ToList()
    End Function

End Class
