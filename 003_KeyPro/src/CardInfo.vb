''' <summary>
''' A user's access card: its type, raw number and facility code, and the nine card-data bytes the
''' cabinet stores for it.
''' </summary>
Public Class CardInfo

    Public Enum UserCardType
        Unselected
        Standard_26BitWeigand
        HID_Corporate_1000
        GE_40BitFormat_4002
        Standard_64Bit_Raw
        USC_Type1
        GE_CardInfor_Type
    End Enum

End Class
