''' <summary>
''' Measure Mode
''' </summary>
Public Enum MeasureMode
    ''' <summary>
    ''' Distance is 0, so an unset MeasureMode means distance measuring.
    ''' </summary>
    Distance = 0
    Area = 1
End Enum
