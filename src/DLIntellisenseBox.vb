''' <summary>
''' A suggestion list: Popup shows, at the given place, the values that hold the typed text;
''' picking one (click or Enter) raises intellisenseItemSelected and hides the list.
''' </summary>
Public Class DLIntellisenseBox
    Inherits ListBox

    Public Event intellisenseItemSelected(itemKey As String)

    Private ReadOnly _values As New List(Of String)

    Public Sub New()
        Visible = False
        IntegralHeight = False
        Size = New Size(200, 100)
    End Sub

    Public Sub Clear()
        _values.Clear()
        Items.Clear()
    End Sub

    Public Sub PopulateValuesBySimpleList(values As List(Of String))
        _values.AddRange(values)
    End Sub

    ''' <summary>Lists the values holding text (any case); hidden when none does, or when the
    ''' only one is the text itself.</summary>
    Public Sub Popup(text As String, location As Point)
        Dim matches = _values.Where(Function(v) text <> "" AndAlso v.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0).Distinct().ToList()
        If matches.Count = 0 OrElse (matches.Count = 1 AndAlso matches(0) = text) Then
            Visible = False
            Return
        End If
        Items.Clear()
        Items.AddRange(matches.ToArray())
        Me.Location = location
        Visible = True
        BringToFront()
    End Sub

    Private Sub PickSelected()
        If SelectedItem Is Nothing Then Return
        Dim picked = SelectedItem.ToString()
        Visible = False
        RaiseEvent intellisenseItemSelected(picked)
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        PickSelected()
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter Then PickSelected()
        If e.KeyCode = Keys.Escape Then Visible = False
    End Sub

End Class
