Imports System.ComponentModel
Imports TALMEBEX.Infrastructure.Control
Imports Xunit

''' <summary>
''' The rules of the product's controls that the BF Equipment jobs rest on. Each test shows its
''' controls on a form (bindings need a binding context) and disposes it.
''' </summary>
Public Class ControlsTests

#Region "Test records"
    ''' <summary>
    ''' A code entry for the combo lists. AssignedCd is the value member and LongDc is the display
    ''' member, which is derived from the code, so New Code("A") displays "A text".
    ''' </summary>
    Public Class Code
        Public Property AssignedCd As String
        Public Property LongDc As String
        Public Sub New(ByVal cd As String)
            AssignedCd = cd
            LongDc = cd & " text"
        End Sub
    End Class

    ''' <summary>
    ''' The bound record. Each instance gets a fresh ID, and DueDt is nullable so the date picker
    ''' can start with no value.
    ''' </summary>
    Public Class Record
        Public Property ID As Guid = Guid.NewGuid()
        Public Property Cd As String
        Public Property Name As String
        Public Property DueDt As Date?
    End Class
#End Region

    ''' <summary>
    ''' Puts the controls on a new form, shows it and pumps pending messages once, so handles and
    ''' the binding context exist before a test reads or sets values. The caller disposes the form,
    ''' and with it the controls on it.
    ''' </summary>
    Private Shared Function ShowOn(ByVal ParamArray controls As System.Windows.Forms.Control()) As Form
        Dim f As New Form
        f.Controls.AddRange(controls)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub ComboKeepsBoundValueAcrossListSwapAndLocks()
        ' The saved code Z is in MyList but not in MyActiveList. The assertions expect the
        ' read-only combo to hold all three codes, so Z still displays, and the editable combo to
        ' hold only the two active ones.
        Dim rec As New Record With {.Cd = "Z"}
        Dim bs As New BindingSource With {.DataSource = New List(Of Record) From {rec}}
        Dim cbo As New WICComboBox With {.DisplayMember = "LongDc", .ValueMember = "AssignedCd"}
        cbo.DataBindings.Add(New WicBinding("SelectedValue", bs, "Cd", True))
        Dim txt As New TextBox
        Using f As Form = ShowOn(cbo, txt)
            cbo.MyList = New List(Of Code) From {New Code("A"), New Code("B"), New Code("Z")}
            cbo.MyActiveList = New List(Of Code) From {New Code("A"), New Code("B")}
            cbo.ReadOnly = True
            Assert.Equal("Z", cbo.SelectedValue)          ' an inactive saved value still shows
            Assert.False(cbo.Enabled)                      ' locked: the user cannot change it
            cbo.ReadOnly = False
            Assert.True(cbo.Enabled)
            Assert.Equal(2, cbo.Items.Count)
            Assert.Equal("Z", rec.Cd)                      ' the swap does not write the record
            ' Focus is on the combo when SelectedValue changes, as when the user picks. It moves
            ' to the text box before rec.Cd is checked.
            cbo.Focus()
            cbo.SelectedValue = "B"                        ' the user's pick, written at once (focused)
            txt.Focus()
            Assert.Equal("B", rec.Cd)
            cbo.ReadOnly = True
            Assert.Equal("B", cbo.SelectedValue)
            Assert.Equal(3, cbo.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DatePickerShowsNothingBlankAndWritesUserChange()
        Dim rec As New Record
        Dim bs As New BindingSource With {.DataSource = New List(Of Record) From {rec}}
        ' The binding is made with DataSourceUpdateMode.Never, yet a value set on the picker is
        ' expected in rec.DueDt. The test therefore expects the control itself to push the user's
        ' change.
        Dim dtp As New WICDateTimePicker With {.CanBeNull = True}
        dtp.DataBindings.Add(New WicBinding("NullableValue", bs, "DueDt", True, DataSourceUpdateMode.Never))
        Using f As Form = ShowOn(dtp)
            Assert.Null(dtp.NullableValue)
            ' A Nothing value is expected to show as a custom format of one space. The cast reads
            ' the property of the DateTimePicker base.
            Assert.Equal(" ", DirectCast(dtp, DateTimePicker).CustomFormat)
            DirectCast(dtp, DateTimePicker).Value = New Date(2024, 5, 6)   ' as the user's pick
            Assert.Equal(New Date(2024, 5, 6), rec.DueDt.Value)
            dtp.ReadOnly = True
            Assert.False(dtp.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NavigatorAddLeavesOneNewCurrentRecord()
        ' The list starts with two records. The AddingNew handler both supplies the new record and
        ' adds it to the source itself, and the list is expected to hold three, not four, so the
        ' add is not made twice.
        Dim list As New List(Of Record) From {New Record With {.Name = "one"}, New Record With {.Name = "two"}}
        Dim bs As New BindingSource With {.DataSource = list}
        Dim added As Record = Nothing
        AddHandler bs.AddingNew, Sub(s, e)
                                     added = New Record With {.Name = "new"}
                                     e.NewObject = added
                                     bs.Add(added)                    ' like the view's handler
                                 End Sub
        Dim nav As New NavigatorUserControl With {.BindingSource = bs, .DisplayMember = "Name"}
        Using f As Form = ShowOn(nav)
            ' The navigator's first child holds its buttons and its text box. The Add button is
            ' found by its caption, mnemonic ampersand included.
            Dim parts = nav.Controls(0).Controls.Cast(Of System.Windows.Forms.Control)()
            parts.OfType(Of Button).First(Function(b) b.Text = "&Add").PerformClick()
            Assert.Equal(3, list.Count)
            Assert.Same(added, bs.Current)
            Assert.True(nav.CurrentlyAdding)
            Assert.Contains(parts, Function(c) TypeOf c Is TextBox AndAlso c.Text = "new")
        End Using
    End Sub

    <Fact>
    Public Sub GridMakesAddedRowCurrent()
        ' With AllowUserToAddRows off there is no trailing new-row. For i = 0 and 1, the row
        ' appended by AddNew sits at index i, and both the grid's current row and the source's
        ' Position are expected there.
        Dim bs As New BindingSource With {.DataSource = New List(Of Record)}
        Dim grd As New WICDataGridView With {.AutoGenerateColumns = False, .AllowUserToAddRows = False}
        grd.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "Name"})
        Using f As Form = ShowOn(grd)
            grd.DataSource = bs
            For i As Integer = 0 To 1
                bs.AddNew()
                Assert.Equal(i, grd.CurrentRow.Index)
                Assert.Equal(i, bs.Position)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ExtenderMarksRequiredLabel()
        ' Setting the mark twice must still give one asterisk, *Type rather than **Type, and
        ' clearing it restores the plain text.
        Dim ext As New WICExtender(New Container)
        Dim lbl As New Label With {.Text = "Type"}
        ext.SetRequired(lbl, True)
        ext.SetRequired(lbl, True)
        Assert.Equal("*Type", lbl.Text)
        ext.SetRequired(lbl, False)
        Assert.Equal("Type", lbl.Text)
    End Sub

End Class
