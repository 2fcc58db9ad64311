Imports RenleTro.RFID.EPCglobal.TDS

Partial Public Class Alderex96

    ''' <summary>
    ''' Builds a tag from its fields. Each field is set through its property, so every range check
    ''' applies. A pallet id shorter than six characters, such as a 5-character zip code, is
    ''' left-padded with "0".
    ''' </summary>
    Public Sub New(Filter As FilterValues, Plant As UInt16, Station As UInt16, Hour As UInt16,
                   Minute As UInt16, TenthMin As UInt16, TagType As Tag_Type, PalletID As String)
        MyBase.New()
        ValidateFilterValue(Filter)
        InitMelleLioTag(NumBits, FilterValueToGen2PC(Filter), New UInt16(Functions.WordsForNumBits(NumBits) - 1) {})
        Me.Plant = Plant
        Me.Station = Station
        Me.Hour = Hour
        Me.Minute = Minute
        Me.TenthMin = TenthMin
        Me.TagType = TagType
        Me.PalletId = If(String.IsNullOrEmpty(PalletID), PalletID, PalletID.PadLeft(PalletIDLength, "0"c))
    End Sub

End Class
