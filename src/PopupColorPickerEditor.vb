' Keeps three numeric editors for red, green and blue in step with a popup colour picker, in both
' directions. Any editor change rebuilds the colour from all three values and pushes it to the
' picker. A picker change writes its components into the editors. Either way the stored colour is
' updated and OnChangeColor is raised.
Imports Globals
Public Class PopupColorPickerEditor

    Public Event OnChangeColor(ByVal Sender As Object, ByVal e As EventArgs)

    Private _SelectedColor As Color
    Public Property SelectedColor() As Color
        Get
            Return _SelectedColor
        End Get
        Set
            ' Assigning the property updates the editors and picker but does not itself raise
            ' OnChangeColor.
            _SelectedColor = Value
            edRed.Value = Value.R
            edGreen.Value = Value.G
            edBlue.Value = Value.B
            Picker.SelectedColor = Value
        End Set
    End Property

    Private Sub edRed_AfterChangeValue(ByVal sender As Object) Handles edRed.AfterChangeValue
        Dim NewColor = Color.FromArgb(CInt(edRed.Value), CInt(edGreen.Value), CInt(edBlue.Value))
        Picker.SelectedColor = NewColor
        ' The field is written directly because the property setter would push the colour back
        ' into the editors and picker again.
        Me._SelectedColor = NewColor
        RaiseEvent OnChangeColor(Me, New EventArgs())
    End Sub

    Private Sub edGreen_AfterChangeValue(ByVal sender As Object) Handles edGreen.AfterChangeValue
        Dim NewColor = Color.FromArgb(CInt(edRed.Value), CInt(edGreen.Value), CInt(edBlue.Value))
        Picker.SelectedColor = NewColor
        Me._SelectedColor = NewColor
        RaiseEvent OnChangeColor(Me, New EventArgs())
    End Sub

    Private Sub edBlue_AfterChangeValue(ByVal sender As Object) Handles edBlue.AfterChangeValue
        Dim NewColor = Color.FromArgb(CInt(edRed.Value), CInt(edGreen.Value), CInt(edBlue.Value))
        Picker.SelectedColor = NewColor
        Me._SelectedColor = NewColor
        RaiseEvent OnChangeColor(Me, New EventArgs())
    End Sub

    Private Sub Picker_OnColorChange(ByVal Sender As Object, e As EventArgs) Handles Picker.OnColorChange
        Dim NewColor = Picker.SelectedColor
        edRed.Value = NewColor.R
        edGreen.Value = NewColor.G
        edBlue.Value = NewColor.B
        ' The field is written directly for the same reason: going through the property would
        ' reassign the picker that raised this event.
        Me._SelectedColor = NewColor
        RaiseEvent OnChangeColor(Me, New EventArgs())
    End Sub
End Class
