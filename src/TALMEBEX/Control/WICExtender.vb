Imports System.ComponentModel

''' <summary>
''' Adds entry settings to the controls of a screen: a required mark on labels, and the sizing and
''' value rules of entry fields.
''' </summary>
<ProvideProperty("Required", GetType(System.Windows.Forms.Control)), ProvideProperty("NeverResize", GetType(System.Windows.Forms.Control)),
 ProvideProperty("CanBeNegative", GetType(System.Windows.Forms.Control)), ProvideProperty("IntegerLength", GetType(System.Windows.Forms.Control)),
 ProvideProperty("ValueType", GetType(System.Windows.Forms.Control))>
Public Class WICExtender
    Inherits Component
    Implements IExtenderProvider

#Region "Private fields"
    ''' <summary>The mark put before the text of a required label.</summary>
    Private Const RequiredMark As String = "*"
    ''' <summary>
    ''' Membership here is what GetRequired reports, and SetRequired checks it first so the mark is
    ''' added or taken away only on a real change of state.
    ''' </summary>
    Private ReadOnly _required As New HashSet(Of System.Windows.Forms.Control)
    Private ReadOnly _neverResize As New HashSet(Of System.Windows.Forms.Control)
    Private ReadOnly _canBeNegative As New HashSet(Of System.Windows.Forms.Control)
    ''' <summary>
    ''' A control with no entry reads as length 0, since TryGetValue leaves 0 for a missing key.
    ''' </summary>
    Private ReadOnly _integerLength As New Dictionary(Of System.Windows.Forms.Control, Byte)
    Private ReadOnly _valueType As New Dictionary(Of System.Windows.Forms.Control, AcceptedType)
#End Region

    ''' <summary>
    ''' The extender joins the given container, so it lives and is disposed with the screen's other
    ''' components.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    ''' <summary>
    ''' Only controls get the five provided properties; any other object gets none.
    ''' </summary>
    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        Return TypeOf extendee Is System.Windows.Forms.Control
    End Function

#Region "Required"
    Public Function GetRequired(ByVal ctl As System.Windows.Forms.Control) As Boolean
        Return _required.Contains(ctl)
    End Function

    ''' <summary>
    ''' Marks the control as required by putting the mark before its text; False takes it away.
    ''' </summary>
    Public Sub SetRequired(ByVal ctl As System.Windows.Forms.Control, ByVal value As Boolean)
        ' Setting the current state again returns here, so "Name" becomes "*Name" once and never
        ' "**Name".
        If value = _required.Contains(ctl) Then Return
        If value Then
            _required.Add(ctl)
            ctl.Text = RequiredMark & ctl.Text
        Else
            _required.Remove(ctl)
            ' Only a leading mark is cut. If the text was changed since and no longer starts with
            ' "*", it stays as it is, though the control still leaves the set.
            If ctl.Text.StartsWith(RequiredMark) Then ctl.Text = ctl.Text.Substring(RequiredMark.Length)
        End If
    End Sub
#End Region

#Region "Entry rules"
    Public Function GetNeverResize(ByVal ctl As System.Windows.Forms.Control) As Boolean
        Return _neverResize.Contains(ctl)
    End Function

    Public Sub SetNeverResize(ByVal ctl As System.Windows.Forms.Control, ByVal value As Boolean)
        ' HashSet Add and Remove ignore a control already in or not in the set, so repeating a
        ' setting leaves the set unchanged.
        If value Then _neverResize.Add(ctl) Else _neverResize.Remove(ctl)
    End Sub

    Public Function GetCanBeNegative(ByVal ctl As System.Windows.Forms.Control) As Boolean
        Return _canBeNegative.Contains(ctl)
    End Function

    Public Sub SetCanBeNegative(ByVal ctl As System.Windows.Forms.Control, ByVal value As Boolean)
        If value Then _canBeNegative.Add(ctl) Else _canBeNegative.Remove(ctl)
    End Sub

    Public Function GetIntegerLength(ByVal ctl As System.Windows.Forms.Control) As Byte
        Dim length As Byte = 0
        _integerLength.TryGetValue(ctl, length)
        Return length
    End Function

    Public Sub SetIntegerLength(ByVal ctl As System.Windows.Forms.Control, ByVal value As Byte)
        ' The indexer adds or replaces, so setting again overwrites. Setting 0 keeps an entry that
        ' reads the same as no entry.
        _integerLength(ctl) = value
    End Sub

    Public Function GetValueType(ByVal ctl As System.Windows.Forms.Control) As AcceptedType
        Dim type As AcceptedType = AcceptedType.Alpha
        _valueType.TryGetValue(ctl, type)
        Return type
    End Function

    Public Sub SetValueType(ByVal ctl As System.Windows.Forms.Control, ByVal value As AcceptedType)
        ' The indexer adds or replaces the control's entry. Entries are never removed, so each
        ' control ever set stays referenced here.
        _valueType(ctl) = value
    End Sub
#End Region

End Class
