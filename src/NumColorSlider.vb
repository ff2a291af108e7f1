''' <summary>
''' Keeps a colour slider and a numeric box showing the same byte value. A slider move is written
''' into the box, and the box's change handler then updates the slider, stores the value and raises
''' OnValueChanged. The Value setter writes both controls but holds the event back.
''' </summary>
Public Class NumColorSlider

#Region "Events"

    ''' <summary>
    ''' Raised only from numValue_ValueChanged, after the stored value is updated, and not when
    ''' Value is set from code.
    ''' </summary>
    Public Event OnValueChanged(ByVal Sender As Object, ByVal NewValue As Byte)

#End Region

#Region "Declarations"
    Private _Value As Byte = 0
#End Region

    ''' <summary>
    ''' True only while the Value setter writes numValue, so numValue_ValueChanged then skips
    ''' raising OnValueChanged.
    ''' </summary>
    Dim DontChange As Boolean = False

    ''' <summary>
    ''' Setting numValue.Value here runs numValue_ValueChanged, which raises OnValueChanged for
    ''' slider moves.
    ''' </summary>
    Private Sub ColorSlider1_OnValueChanged(ByVal NewValue As Byte) Handles ColorSlider1.OnValueChanged
        SliderChange = True
        _Value = NewValue
        numValue.Value = NewValue
        SliderChange = False
    End Sub

    Private Sub ColorSlider1_OnValueHasChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColorSlider1.OnValueHasChanged
        ColorSlider1_OnValueChanged(ColorSlider1.Value)
    End Sub

    Private Sub numValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numValue.ValueChanged
        ColorSlider1.Value = CByte(numValue.Value)
        _Value = CByte(numValue.Value)
        If Not DontChange Then RaiseEvent OnValueChanged(Me, _Value)
    End Sub

    Public Property Value() As Byte
        Get
            Return _Value
        End Get
        Set(ByVal Value As Byte)
            ' Setting the current value returns early and touches neither control.
            If Value <> _Value Then
                _Value = Value
                SliderChange = True
                ColorSlider1.Value = Value
                DontChange = True
                numValue.Value = Value
                DontChange = False
                SliderChange = False
            End If
        End Set
    End Property

    Dim SliderChange As Boolean = False

End Class
