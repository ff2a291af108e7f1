''' <summary>
''' How a ProgressFader draws itself: ProgressBar as a filled bar, KnopFader as a ruler with a knob.
''' </summary>
Public Enum FaderMode
    ProgressBar = 0
    KnopFader = 1
End Enum
