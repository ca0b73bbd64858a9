Imports System.IO
Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Shell
Imports TALMEBEX.SystemAdminClinicServices.BFEquipment
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

''' <summary>
''' The screen as the shell opens it, on a copy of the data file: the root work item, the shell
''' window and the BF Equipment view, with the ways a user reaches its controls.
''' </summary>
Public Class ScreenFixture
    Implements IDisposable

    Public ReadOnly DataFile As String = Path.GetTempFileName()
    Public ReadOnly Root As WorkItem
    Public ReadOnly Shell As ShellForm
    Public ReadOnly View As BFEquipmentView

    Public Sub New()
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(ScreenFixture).Assembly.Location), "clinic-data.json"), DataFile, True)
        Root = ShellApplication.CreateWorkItem(DataFile)
        Shell = ShellApplication.OpenShell(Root)
        View = CType(Shell.pnlWorkspace.Controls(0), BFEquipmentView)
        Shell.Show()
        Application.DoEvents()
    End Sub

    Public ReadOnly Property Family() As cBenefitFamily
        Get
            Return Root.Services.Get(Of IClinicServicesDataModuleService)().BenefitFamily
        End Get
    End Property

    ''' <summary>The screen's presenter, as the builder made it.</summary>
    Public ReadOnly Property Presenter() As BFEquipmentViewPresenter
        Get
            Return CType(Member("_presenter"), BFEquipmentViewPresenter)
        End Get
    End Property

    ''' <summary>A non-public member of the view or its base screen (fields and WithEvents controls).</summary>
    Public Function Member(ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim type As Type = View.GetType()
        While type IsNot Nothing
            Dim prop As PropertyInfo = type.GetProperty(name, flags Or BindingFlags.DeclaredOnly)
            If prop IsNot Nothing Then Return prop.GetValue(View, Nothing)
            Dim field As FieldInfo = type.GetField(name, flags Or BindingFlags.DeclaredOnly)
            If field IsNot Nothing Then Return field.GetValue(View)
            type = type.BaseType
        End While
        Throw New ArgumentException(name)
    End Function

    ''' <summary>The view's control of that name.</summary>
    Public Function Find(Of T As Control)(ByVal name As String) As T
        Return CType(View.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Clicks the button of that text in the named navigator (or a plain button of that name).</summary>
    Public Sub Click(ByVal name As String, Optional ByVal buttonText As String = Nothing)
        Dim target As Control = Find(Of Control)(name)
        If buttonText IsNot Nothing Then target = FindByText(target, buttonText)
        Press(CType(target, Button))
    End Sub

    ''' <summary>Presses a button as the user does.</summary>
    Public Shared Sub Press(ByVal target As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Private Shared Function FindByText(ByVal parent As Control, ByVal text As String) As Control
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then Return child
            Dim found As Control = FindByText(child, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Picks an entry of a combo as the user does (SelectionChangeCommitted follows).</summary>
    Public Sub Pick(ByVal comboName As String, ByVal index As Integer)
        Dim combo As ComboBox = Find(Of ComboBox)(comboName)
        combo.Focus()
        combo.SelectedIndex = index
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(combo, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Picks the entry of that text in the current row's combo cell of the column as the user does:
    ''' the cell becomes current, its editor opens and the entry is picked. Returns what the editor offered.
    ''' </summary>
    Public Function PickInCell(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String) As String()
        grid.CurrentCell = grid.CurrentRow.Cells(column)
        grid.BeginEdit(True)
        Dim editor As ComboBox = CType(grid.EditingControl, ComboBox)
        Dim offered As String() = editor.Items.Cast(Of Object)().Select(Function(i) editor.GetItemText(i)).ToArray()
        editor.Focus()
        editor.SelectedIndex = Array.IndexOf(offered, text)
        Application.DoEvents()
        Return offered
    End Function

    ''' <summary>Answers the next message box with the given result, as the user would.</summary>
    Public Shared Sub AnswerNextMessageBox(ByVal answer As DialogResult)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms
                                       If form.Modal Then
                                           timer.Stop()
                                           form.DialogResult = answer
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The messages shown in the shell's message area.</summary>
    Public Function Messages() As List(Of String)
        Return Shell.lstMessages.Items.Cast(Of String)().ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Shell.IsDisposed Then Shell.Dispose()
        File.Delete(DataFile)
    End Sub

End Class
