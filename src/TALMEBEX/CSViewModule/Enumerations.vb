Namespace TALMEBEX.CSViewModule.Enumerations

    ''' <summary>
    ''' Which family alerts the base presenter updates.
    ''' </summary>
    Public Enum FamilyAlertUpdateData
        ''' <summary>
        ''' The current participants' outstanding serialized items (loaned pumps).
        ''' </summary>
        CurrentForSerial
    End Enum

End Namespace
