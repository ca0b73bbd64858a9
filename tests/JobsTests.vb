Imports System.IO
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Shell
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.Services.Interface
Imports Xunit

''' <summary>
''' The BF Equipment jobs, each through the screen as the shell opens it on a copy of the data file.
''' </summary>
Public Class JobsTests

    ''' <summary>
    ''' The participant the view currently shows, which changes as the primary navigator moves.
    ''' </summary>
    Private Shared Function Participant(ByVal screen As ScreenFixture) As cParticipant
        Return screen.View.CurrentParticipant
    End Function

    ''' <summary>Moves to the current pregnancy record (the second), whose pump is issued.</summary>
    Private Shared Sub ToCurrentPregnancy(ByVal screen As ScreenFixture)
        ' One step forward on the pregnancy navigator. It assumes the screen still shows the first
        ' pregnancy record, as it does when opened.
        screen.Click("baseNavigatorUserControl", ">")
    End Sub

    ''' <summary>Adds a pump and picks the first category, type and available serial number.</summary>
    Private Shared Function AddPump(ByVal screen As ScreenFixture) As cBreastPump
        ' The pump is added on the current pregnancy. Index 1 is the first real entry in each
        ' combo, index 0 being the blank that the clearing test picks, and the picks go category,
        ' type, then serial number.
        ToCurrentPregnancy(screen)
        screen.Click("baseNavigatorBreastPump", "&Add")
        screen.Pick("cboCategory", 1)
        screen.Pick("cboType", 1)
        screen.Pick("cboSerialNumber", 1)
        Return screen.View.CurrentBreastPump
    End Function

    Private Shared Sub Save(ByVal screen As ScreenFixture)
        ' Saves through the shell's Save button, the same path a user takes.
        ScreenFixture.Press(screen.Shell.btnSave)
    End Sub

    <Fact>
    Public Sub OpensTheFamilyWithPumpRecordAndFooter()
        Using screen As New ScreenFixture
            ' The screen opens on the first pregnancy record, whose pump was returned, while the
            ' alert label reflects the pump still issued on the current record.
            Assert.Equal("Elena", Participant(screen).FirstName)
            Assert.True(CType(screen.Member("lblBreastPumpInd"), Label).Visible)     ' EP-1001 is issued to her
            Assert.Equal("Breast Pumps", screen.Find(Of ComboBox)("cboCategory").Text)
            Assert.False(String.IsNullOrEmpty(screen.Find(Of ComboBox)("cboSerialNumber").Text))
            Assert.False(String.IsNullOrEmpty(screen.Find(Of Label)("lblRental").Text))
            Assert.Equal("Returned", screen.Find(Of ComboBox)("cboSerInvReason").Text)
            Dim footer As Label = screen.Find(Of Label)("lblmodifiedDate")
            Assert.Equal("11/25/2024 2:40 PM", footer.Text)
            ' The footer's bounds are mapped to screen coordinates and then into the workspace
            ' panel's client coordinates. Rectangle.Contains of a rectangle is true only when it
            ' lies wholly inside, so a footer cut off by the panel fails.
            Assert.True(screen.Shell.pnlWorkspace.ClientRectangle.Contains(screen.Shell.pnlWorkspace.RectangleToClient(footer.RectangleToScreen(footer.ClientRectangle))))
        End Using
    End Sub

    <Fact>
    Public Sub MovesBetweenPregnancyRecordsAndParticipants()
        Using screen As New ScreenFixture
            Dim first As cBreastPump = screen.View.CurrentBreastPump
            Dim pregnancy As cPregnancy = screen.Family.CurrentParticipants(0).cPregnancyList(1)
            ' The unlinked pump is added to the second pregnancy's list before the screen moves
            ' there.
            Dim unlinked As New cBreastPump() With {.PRG_ID = pregnancy.ID}      ' a supplies-only record with no history links, as the server holds it
            pregnancy.cBreastPumpList.Add(unlinked)
            ToCurrentPregnancy(screen)
            Assert.NotSame(first, screen.View.CurrentBreastPump)
            ' Its ItemId staying empty shows that the move copied no values from the pump shown
            ' before.
            Assert.Equal(Guid.Empty, unlinked.ItemId)                              ' not the pump before it
            ' The grid and the disposition reason belong to the pump current on that record, which
            ' has one supply row and no disposition.
            Assert.Equal(1, screen.Find(Of DataGridView)("grdNonSerializedItems").RowCount)
            Assert.Equal(String.Empty, screen.Find(Of ComboBox)("cboSerInvReason").Text)
            ' The next participant is an infant with no pregnancy, so CurrentPregnancy is Nothing
            ' and every listed field must be blank.
            screen.Click("bngPrimary", ">")
            Assert.True(Participant(screen).IsInfant)
            Assert.Null(screen.View.CurrentPregnancy)
            For Each name As String In New String() {"cboCategory", "cboType", "cboSerialNumber", "cboReason", "cboProof", "cboSerInvReason", "txtContact1", "txtComment", "lblRental", "lblmodifiedDate", "DtReturnDate", "dtDate"}
                ' Trim allows for the date pickers, which show a blank as a single space.
                Assert.Equal(String.Empty, screen.Find(Of Control)(name).Text.Trim())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MovesToAnotherParticipantAfterASavedEditAndFromTheLastPregnancyRecord()
        Using screen As New ScreenFixture
            Dim pump As cBreastPump = screen.View.CurrentBreastPump
            Dim itemId As Guid = pump.ItemId
            ' Edit and save with no change, then leave and come back. The first pregnancy record
            ' must show EP-1002 again with no supply rows.
            screen.Click("baseNavigatorBreastPump", "&Edit")
            Save(screen)
            screen.Click("bngPrimary", ">")
            Assert.True(Participant(screen).IsInfant)
            Assert.Equal(String.Empty, screen.Find(Of ComboBox)("cboSerialNumber").Text)
            screen.Click("bngPrimary", "<")
            Assert.Equal("EP-1002", screen.Find(Of ComboBox)("cboSerialNumber").Text)
            Assert.Equal(0, screen.Find(Of DataGridView)("grdNonSerializedItems").RowCount)     ' her first pump has no supplies
            ' A second work item built on the same data file loads what was written. The saved
            ' pump must keep its item and rental company.
            Dim saved As cBreastPump = ShellApplication.CreateWorkItem(screen.DataFile).Services.Get(Of IClinicServicesDataModuleService)() _
                .BenefitFamily.CurrentParticipants(0).cPregnancyList(0).cBreastPumpList(0)
            Assert.Equal(itemId, saved.ItemId)
            Assert.Equal(pump.RentalCompany, saved.RentalCompany)
            ' Moving to the infant from the second, last pregnancy record must also leave category
            ' and serial number blank. The concatenation is empty only when both are.
            ToCurrentPregnancy(screen)
            screen.Click("bngPrimary", ">")
            Assert.True(Participant(screen).IsInfant)
            Assert.Equal(String.Empty, screen.Find(Of ComboBox)("cboSerialNumber").Text & screen.Find(Of ComboBox)("cboCategory").Text)
        End Using
    End Sub

    <Fact>
    Public Sub AddsAPumpWithAnIssuedHistoryOfAnAvailableItem()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            ' Counted before adding, so the new pump must add exactly one entry.
            Dim pumps As Integer = screen.View.CurrentPregnancy.cBreastPumpList.Count
            Dim pump As cBreastPump = AddPump(screen)
            Assert.Equal(pumps + 1, screen.View.CurrentPregnancy.cBreastPumpList.Count)
            Assert.True(pump.isNew)
            ' The active serial numbers offered, skipping the first, blank entry. ProductSerialNr
            ' is read late-bound on Object.
            Dim offered = CType(screen.Find(Of WICComboBox)("cboSerialNumber").MyActiveList, IEnumerable).Cast(Of Object)().Skip(1) _
                .Select(Function(i) CStr(i.ProductSerialNr)).ToList()
            Assert.Contains("EP-1003", offered)                 ' returned: offered again
            Assert.DoesNotContain("EP-1004", offered)           ' another clinic's
            ' The issued history is found by the pump's SIIHIssued_ID, and Single fails if there
            ' is none or more than one. It must be ISSD for the picked item and leave the
            ' participant with an outstanding item.
            Dim issued = Participant(screen).cSerializedInventoryItemHistoryList.Single(Function(h) h.ID = pump.SIIHIssued_ID.Value)
            Assert.Equal("ISSD", issued.TransactionTypeCd)
            Assert.Equal(pump.ItemId, issued.SII_ID)
            Assert.True(Participant(screen).HasOutstandingSerializedItem)
        End Using
    End Sub

    <Fact>
    Public Sub RecordsADispositionOnSave()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            Dim pump As cBreastPump = screen.View.CurrentBreastPump
            screen.Click("baseNavigatorBreastPump", "&Edit")
            Dim reasons As WICComboBox = screen.Find(Of WICComboBox)("cboSerInvReason")
            ' The index of the LOST reason among the combo's items, read late-bound through
            ' AssignedCd. FindIndex gives -1 when no item matches.
            screen.Pick("cboSerInvReason", reasons.Items.Cast(Of Object)().ToList().FindIndex(Function(c) c.AssignedCd = "LOST"))
            ' Picking a reason is expected to mark the date label as required with the leading
            ' asterisk.
            Assert.True(screen.Find(Of Label)("lblDate").Text.StartsWith("*"))
            CType(screen.Find(Of WICDateTimePicker)("dtDate"), DateTimePicker).Value = New Date(2026, 11, 30)
            ' The comment box takes focus before its text is set, and the view takes focus after,
            ' so the box has been left before the save.
            screen.Find(Of TextBox)("txtComment").Focus()
            screen.Find(Of TextBox)("txtComment").Text = "Lost on the bus"
            screen.View.SetFocus()
            Save(screen)
            Dim disposition = Participant(screen).cSerializedInventoryItemHistoryList.Single(Function(h) h.ID = pump.SIIHDisposition_ID.Value)
            Assert.Equal("LOST", disposition.TransactionTypeCd)
            Assert.Equal("Lost on the bus", disposition.Comment)
            ' The code must also reach the data file, not only the in-memory history.
            Assert.Contains("LOST", File.ReadAllText(screen.DataFile))
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTheCategoryClearsFieldsAndDropsTheIssuedHistory()
        Using screen As New ScreenFixture
            Dim pump As cBreastPump = AddPump(screen)
            ' Held before clearing, since the history it names is expected to go.
            Dim issuedId As Guid = pump.SIIHIssued_ID.Value
            ' Index 0 is the blank category. The item, type, serial number and due date are
            ' expected to be cleared with it.
            screen.Pick("cboCategory", 0)
            Assert.Equal(Guid.Empty, pump.ItemId)
            Assert.Equal(String.Empty, screen.Find(Of ComboBox)("cboType").Text & screen.Find(Of ComboBox)("cboSerialNumber").Text)
            Assert.Null(pump.SerInvHistoryDueDt)
            ' Called directly, without a save. It must drop the issued history from the
            ' participant's list.
            screen.View.UpdateHistoryBeforeSave()
            Assert.DoesNotContain(Participant(screen).cSerializedInventoryItemHistoryList, Function(h) h.ID = issuedId)
        End Using
    End Sub

    <Fact>
    Public Sub DeletesAPumpAfterConfirmation()
        Using screen As New ScreenFixture
            Dim returned As cBreastPump = screen.View.CurrentBreastPump
            ' The answer is queued before the click, so the delete confirmation is accepted.
            ScreenFixture.AnswerNextMessageBox(DialogResult.Yes)
            screen.Click("baseNavigatorBreastPump", "&Delete")
            ' Deleting the returned pump must move exactly its issued and disposition histories,
            ' in that order, to the deleted list.
            Assert.Equal(New Guid() {returned.SIIHIssued_ID.Value, returned.SIIHDisposition_ID.Value},
                         Participant(screen).cSerializedInventoryItemHistoryDeletedList.Select(Function(h) h.ID).ToArray())   ' its own two, no other pump's
            ToCurrentPregnancy(screen)
            Dim pregnancy As cPregnancy = screen.View.CurrentPregnancy
            Dim pump As cBreastPump = screen.View.CurrentBreastPump
            ScreenFixture.AnswerNextMessageBox(DialogResult.Yes)
            screen.Click("baseNavigatorBreastPump", "&Delete")
            ' The second pump moves from the pregnancy's list to its deleted list, its supplies
            ' are emptied and its issued history is deleted with it. After saving, its ID is
            ' absent from the data file.
            Assert.DoesNotContain(pump, pregnancy.cBreastPumpList)
            Assert.Contains(pump, pregnancy.cBreastPumpDeletedList)
            Assert.Equal(pump.cBFSupplyList.Count, 0)
            Assert.Contains(Participant(screen).cSerializedInventoryItemHistoryDeletedList, Function(h) h.ID = pump.SIIHIssued_ID.Value)
            Save(screen)
            Assert.DoesNotContain(pump.ID.ToString(), File.ReadAllText(screen.DataFile))
        End Using
    End Sub

    <Fact>
    Public Sub AddsAndRemovesSupplyRows()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            Dim pump As cBreastPump = screen.View.CurrentBreastPump
            Dim grid As DataGridView = screen.Find(Of DataGridView)("grdNonSerializedItems")
            Assert.Equal("Breastfeeding Supplies / Nursing Pads", grid.Rows(0).Cells(0).FormattedValue & " / " & grid.Rows(0).Cells(1).FormattedValue)
            screen.Click("baseNavigatorBreastPump", "&Edit")
            ' btnAddRow adds a blank supply beside the existing one, so the pump holds two.
            screen.Click("btnAddRow")
            Assert.Equal(2, pump.cBFSupplyList.Count)
            ' A save refused for the blank row leaves the grid showing the pump's rows.
            ScreenFixture.AnswerNextMessageBox(DialogResult.OK)
            Save(screen)
            Assert.Equal("Breastfeeding Supplies / Nursing Pads", grid.Rows(0).Cells(0).FormattedValue & " / " & grid.Rows(0).Cells(1).FormattedValue)
            ' The refused save leaves the new row, index 1, current.
            Assert.Equal(1, grid.CurrentRow.Index)
            ' PickInCell picks in a column of the current row and returns what that column
            ' offered. Column 0 lists a blank and the two categories, and column 1 lists the items
            ' of the chosen category.
            Assert.Equal(New String() {"", "Breastfeeding Supplies", "Pump Kits"}, screen.PickInCell(grid, 0, "Pump Kits"))
            Assert.Equal(New String() {"Single Pump Kit", "Double Pump Kit"}, screen.PickInCell(grid, 1, "Single Pump Kit"))  ' the local agency's: the clinic has none of this category
            screen.PickInCell(grid, 0, "Breastfeeding Supplies")
            ' Back on Breastfeeding Supplies, the item column offers that category's three items.
            Assert.Equal(New String() {"Nursing Pads", "Breast Shells", "Milk Storage Bags"}, screen.PickInCell(grid, 1, "Breast Shells"))
            screen.View.SetFocus()
            ' Once focus leaves the grid, no required-field message may stand for the completed
            ' row.
            Assert.DoesNotContain(screen.Messages(), Function(m) m.EndsWith("is required."))
            Dim supply As cBFSupply = pump.cBFSupplyList(1)
            ' The new row ends with the same category as the first row.
            Assert.Equal(pump.cBFSupplyList(0).CategoryId, supply.CategoryId)
            Save(screen)
            ' Reloading from the data file must give the second supply with the category and item
            ' picked.
            Dim restarted As WorkItem = ShellApplication.CreateWorkItem(screen.DataFile)
            Dim saved As cBFSupply = restarted.Services.Get(Of IClinicServicesDataModuleService)().BenefitFamily.CurrentParticipants(0).cPregnancyList(1).cBreastPumpList(0).cBFSupplyList(1)
            Assert.Equal(supply.CategoryId, saved.CategoryId)
            Assert.Equal(supply.NSIT_ID, saved.NSIT_ID)
            screen.Click("baseNavigatorBreastPump", "&Edit")
            ' Row 1 is the new supply, and making it current selects it for removal.
            grid.CurrentCell = grid.Rows(1).Cells(0)
            ScreenFixture.AnswerNextMessageBox(DialogResult.Yes)
            screen.Click("btnRemoveRow")
            Assert.Equal(1, pump.cBFSupplyList.Count)
            Save(screen)
            ' After the removal and save, its ID is absent from the file.
            Assert.DoesNotContain(supply.ID.ToString(), File.ReadAllText(screen.DataFile))
            ' The first of two rows is removed while its category cell is being edited: the row that
            ' moves into its place keeps its category and item.
            screen.Click("baseNavigatorBreastPump", "&Edit")
            screen.Click("btnAddRow")
            screen.PickInCell(grid, 0, "Pump Kits")
            screen.PickInCell(grid, 1, "Double Pump Kit")
            Dim kit As cBFSupply = pump.cBFSupplyList(1)
            ' Row 0's category cell is put in edit mode before the remove, so the remove happens
            ' mid-edit.
            grid.CurrentCell = grid.Rows(0).Cells(0)
            grid.BeginEdit(True)
            ScreenFixture.AnswerNextMessageBox(DialogResult.Yes)
            screen.Click("btnRemoveRow")
            Save(screen)
            ' The only supply left after reloading must be the kit, with its ID, category and
            ' item.
            saved = ShellApplication.CreateWorkItem(screen.DataFile).Services.Get(Of IClinicServicesDataModuleService)().BenefitFamily.CurrentParticipants(0).cPregnancyList(1).cBreastPumpList(0).cBFSupplyList.Single()
            Assert.Equal(kit.ID, saved.ID)
            Assert.Equal(kit.CategoryId, saved.CategoryId)
            Assert.Equal(kit.NSIT_ID, saved.NSIT_ID)
        End Using
    End Sub

    <Fact>
    Public Sub EditsASupplyRowWhoseCategoryWasMadeInactive()
        Using screen As New ScreenFixture
            ' Sets the first supply's item to a fixed ID before the record is shown. Per the
            ' test's name, that item's category is inactive.
            screen.Family.CurrentParticipants(0).cPregnancyList(1).cBreastPumpList(0).cBFSupplyList(0).NSIT_ID = New Guid("b2000000-0000-4000-8000-000000000008")  ' a Nursing Cover
            ToCurrentPregnancy(screen)
            screen.Click("baseNavigatorBreastPump", "&Edit")
            Dim grid As DataGridView = screen.Find(Of DataGridView)("grdNonSerializedItems")
            grid.CurrentCell = grid.Rows(0).Cells(0)
            ' BeginEdit returning True means the category cell's editor opened even though its
            ' entry is not among the active ones.
            Assert.True(grid.BeginEdit(True))                                   ' its editor has no entry to start on
        End Using
    End Sub

    <Fact>
    Public Sub ShowsMessagesKeepsNavigationOffAndRefusesSave()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            screen.Click("baseNavigatorBreastPump", "&Add")
            ' Adding raises a message mentioning BF Equipment and disables the primary navigator
            ' while the add stands.
            Assert.Contains(screen.Messages(), Function(m) m.Contains("BF Equipment"))
            Assert.False(screen.Find(Of Control)("baseNavigatorUserControl").Enabled)
            screen.Pick("cboCategory", 1)
            ' Picking only a category leaves the type missing, which is reported as Type is
            ' required.
            Assert.Contains("Type is required.", screen.Messages())
            ScreenFixture.AnswerNextMessageBox(DialogResult.OK)
            ' OK closes the refusal message, and the unsaved pump's ID must not reach the file.
            Save(screen)
            Assert.DoesNotContain(screen.View.CurrentBreastPump.ID.ToString(), File.ReadAllText(screen.DataFile))
        End Using
    End Sub

    <Fact>
    Public Sub CapturesASignatureForANewPump()
        Using screen As New ScreenFixture
            Dim pump As cBreastPump = AddPump(screen)
            ' Counted before the click, so exactly one image must be added.
            Dim imageCount As Integer = screen.Family.cSignatureImageList.Count
            screen.Click("btnSignature")
            Dim image As cSignatureImage = screen.Family.cSignatureImageList.Last()
            Assert.Equal(imageCount + 1, screen.Family.cSignatureImageList.Count)
            ' The new image is linked to the pump through SI_ID and recorded for the head of
            ' household.
            Assert.Equal(image.ID, pump.SI_ID)
            Assert.Equal("Head of Household", image.PersonType)
            Assert.NotEmpty(image.CapturedImage)
            ScreenFixture.AnswerNextMessageBox(DialogResult.Yes)
            screen.Click("baseNavigatorBreastPump", "&Delete")
            ' Deleting the new pump also removes its signature image from the family.
            Assert.DoesNotContain(image, screen.Family.cSignatureImageList)
        End Using
    End Sub

    <Fact>
    Public Sub SavesAndARestartShowsWhatWasSaved()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            Dim pumpId As Guid = screen.View.CurrentBreastPump.ID
            screen.Click("baseNavigatorBreastPump", "&Edit")
            Dim contact As TextBox = screen.Find(Of TextBox)("txtContact3")
            contact.Focus()
            ' The text box takes focus, gets its text, and loses focus again before saving.
            contact.Text = "Aunt Marta 555-0100"
            screen.View.SetFocus()
            Save(screen)
            ' The save keeps the same pump current, and a second work item on the file loads the
            ' new contact.
            Assert.Equal(pumpId, screen.View.CurrentBreastPump.ID)
            Dim restarted As WorkItem = ShellApplication.CreateWorkItem(screen.DataFile)
            Dim family As cBenefitFamily = restarted.Services.Get(Of IClinicServicesDataModuleService)().BenefitFamily
            Assert.Equal("Aunt Marta 555-0100", family.CurrentParticipants(0).cPregnancyList(1).cBreastPumpList(0).Contact3)
        End Using
    End Sub

    <Fact>
    Public Sub ClosesWithoutSavingAgainWhenNothingChanged()
        Using screen As New ScreenFixture
            ' Saving first leaves nothing pending. The file's write time is then set to a fixed
            ' marker that any later write would change.
            Save(screen)
            Dim marked As New Date(2000, 1, 1, 0, 0, 0, DateTimeKind.Utc)
            File.SetLastWriteTimeUtc(screen.DataFile, marked)
            ' The Close topic is fired as a publisher would fire it. Its subscriber is expected to
            ' turn Data from False to True and dispose the view.
            Dim args As New EventArgs(Of Boolean)(False)
            screen.Root.EventTopics("Close").Fire(Me, args, screen.Root, PublicationScope.Global)
            Assert.True(args.Data)
            Assert.Equal(marked, File.GetLastWriteTimeUtc(screen.DataFile))   ' nothing to save: not written
            Assert.True(screen.View.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub AreaChangeIsRefusedWhileMessagesStand()
        Using screen As New ScreenFixture
            ' The area change starts as not allowed and must come back allowed while no message
            ' stands.
            Dim allowed As New EventArgs(Of String, Boolean)("Nutrition", False)
            screen.Root.EventTopics("ChangingCSUIArea").Fire(Me, allowed, screen.Root, PublicationScope.Global)
            Assert.True(allowed.Second)
            ToCurrentPregnancy(screen)
            screen.Click("baseNavigatorBreastPump", "&Add")
            ' After an add, the message still stands. The change starts allowed and must come back
            ' refused once the message box is answered OK.
            Dim refused As New EventArgs(Of String, Boolean)("Nutrition", True)
            ScreenFixture.AnswerNextMessageBox(DialogResult.OK)
            screen.Root.EventTopics("ChangingCSUIArea").Fire(Me, refused, screen.Root, PublicationScope.Global)
            Assert.False(refused.Second)
        End Using
    End Sub

    <Fact>
    Public Sub RefreshesFromOtherScreens()
        Using screen As New ScreenFixture
            ' Changing the status code in memory and firing ShowOverAgeAndDeceased must update the
            ' status label to Terminated.
            Participant(screen).MostRecentParticipantStatus.WICStatusCd = "T"
            screen.Root.EventTopics("ShowOverAgeAndDeceased").Fire(Me, EventArgs.Empty, screen.Root, PublicationScope.Global)
            Assert.Equal("Terminated", CType(screen.Member("lblWICStatusData"), Label).Text)
            ' The family is changed and saved through the proxy service, outside the screen.
            ' Firing RefreshFamily must then bring the new contact onto the screen.
            Dim server As IClinicServicesProxyService = screen.Root.Services.Get(Of IClinicServicesProxyService)()
            Dim family As cBenefitFamily = server.GetBenefitFamily(screen.Family.ID)
            family.CurrentParticipants(0).cPregnancyList(0).cBreastPumpList(0).Contact1 = "Changed elsewhere"
            server.SaveBenefitFamily(family)
            screen.Root.EventTopics("RefreshFamily").Fire(Me, EventArgs.Empty, screen.Root, PublicationScope.Global)
            Assert.Equal("Changed elsewhere", screen.Find(Of TextBox)("txtContact1").Text)
            Assert.True(CType(screen.Member("lblBreastPumpInd"), Label).Visible)     ' alerts computed for the reloaded family
        End Using
    End Sub

    <Fact>
    Public Sub AccessFollowsRightsAndTheParticipant()
        Using screen As New ScreenFixture
            ToCurrentPregnancy(screen)
            ' On the second pregnancy record every right is granted, and on the infant every one
            ' is denied.
            Assert.True(CBool(screen.Member("_canAdd")) AndAlso CBool(screen.Member("_canEdit")) AndAlso CBool(screen.Member("_canDelete")))
            screen.Click("bngPrimary", ">")
            Assert.False(CBool(screen.Member("_canAdd")) OrElse CBool(screen.Member("_canEdit")) OrElse CBool(screen.Member("_canDelete")))
        End Using
    End Sub

    <Fact>
    Public Sub SignaturePadCallsOfThePresenter()
        Using screen As New ScreenFixture
            ' A known pad code pair gives prompts and passes validation. An unknown code fails and
            ' leaves the required-text message.
            Dim pad As SignaturePadDatasetEntity = screen.Presenter.GetSignaturePadEntity("BFEQ", "SPAN")
            Assert.NotEmpty(pad.SignaturePadPromptList)
            Assert.True(screen.Presenter.ValidateSignature(pad))
            Assert.False(screen.Presenter.ValidateSignature(screen.Presenter.GetSignaturePadEntity("BFEQ", "XXXX")))
            Assert.Contains("Signature Pad Text is required.", screen.Messages())
            ' The signature reason codes must come back in this order.
            Assert.Equal(New String() {"REFU", "UNAB", "PADX"}, screen.Presenter.SignatureReasonList.Select(Function(c) c.AssignedCd).ToArray())
        End Using
    End Sub

End Class
