''' <summary>
''' Names three length units; by default feet is 0, inches 1 and meters 2.
''' </summary>
Public Enum e_Units
    feet
    inches
    meters
End Enum
