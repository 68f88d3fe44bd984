' Holds one taxi fee table (day and night prices, start and empty-run prices, distances, waiting
' prices and the night time window) and packs it into a fixed 127-byte BCD buffer. ToBytes writes
' the fields one after another at a running offset, so each value's position in the output depends
' on every field written before it. ClassTaxiFeeSetReport.ToTaxiFeeSet fills instances from stored
' JSON, and ToBytes then serializes them.
Imports NetLibrary

Public Class ClassTaxiFeeSet
    ''' <summary>
    ''' ToBytes multiplies every Decimal price and distance property by 100 before BCD encoding, so
    ''' for example 2.5 is sent as 250.
    ''' </summary>
    Public Property dayPrice As Decimal
    Public Property nightPrice As Decimal
    Public Property dayEmptyPrice As Decimal
    Public Property nightEmptyPrice As Decimal
    Public Property dayStartPrice As Decimal
    Public Property nightStartPrice As Decimal
    Public Property distance As Decimal
    Public Property startDistance As Decimal
    Public Property oneWayDistance As Decimal
    Public Property emptyDistance As Decimal
    Public Property dayWaitPrice As Decimal
    Public Property nightWaitPrice As Decimal
    ''' <summary>
    ''' waitTimeFree and increasePriceTime are whole counts that ToBytes splits by 60 into two
    ''' two-digit groups.
    ''' </summary>
    Public Property waitTimeFree As Integer
    Public Property increasePriceTime As Integer
    ''' <summary>
    ''' ToBytes removes colons from nightStartTime and nightEndTime, so "22:00" is encoded from the
    ''' digit text "2200".
    ''' </summary>
    Public Property nightStartTime As String = ""
    Public Property nightEndTime As String = ""

    ''' <summary>
    ''' ToBytes parses this with CDate. A text that cannot be read as a date makes ToBytes throw
    ''' before any byte is written.
    ''' </summary>
    Public Property paraEnableDate As String
    Public Property dayGBPrice As Decimal
    Public Property nightGBPrice As Decimal

    Public Function ToBytes() As Byte()
        ' An upper bound of 126 gives 127 bytes. Bytes after the last written field keep their
        ' zero default.
        Dim comPara(126) As Byte
        ' Running write offset. Each block advances it by the number of bytes just copied, so the
        ' field order fixes the layout.
        Dim bufLength = 0
        ' The enable date comes first, and exactly five bytes of its BCD form are copied.
        Dim bcd = NetLibrary.ModuleDate.ConvertDateToBcd(CDate(Me.paraEnableDate))
        Array.Copy(bcd, 0, comPara, bufLength, 5)
        bufLength += 5
        ' Scaling by 100 turns a price of 12.35 into 1235 before encoding. Every price and
        ' distance below uses the same scaling.
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(dayGBPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(nightGBPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(dayPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(nightPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(dayEmptyPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(nightEmptyPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(dayStartPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(nightStartPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        ' Distances are scaled by 100 like prices, so 3.2 is encoded as 320.
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(distance * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(startDistance * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(oneWayDistance * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(emptyDistance * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(dayWaitPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        bcd = NetLibrary.ModuleBCD.GetBCDArrayInt(nightWaitPrice * 100, 4)
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length

        '停车时间
        bcd = NetLibrary.ModuleBCD.GetBCDArray((Me.waitTimeFree \ 60).ToString("d2") & (Me.waitTimeFree Mod 60).ToString("d2"), 4, "classTaxiFeeSet")
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        '计时加价时间
        bcd = NetLibrary.ModuleBCD.GetBCDArray((Me.increasePriceTime \ 60).ToString("d2") & (Me.increasePriceTime Mod 60).ToString("d2"), 4, "classTaxiFeeSet1")
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        '夜间收费开始
        bcd = NetLibrary.ModuleBCD.GetBCDArray(Me.nightStartTime.Replace(":", ""), 4, "classTaxiFeeSet2")
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        '夜间收费结束
        bcd = NetLibrary.ModuleBCD.GetBCDArray(Me.nightEndTime.Replace(":", ""), 4, "classTaxiFeeSet3")
        Array.Copy(bcd, 0, comPara, bufLength, bcd.Length)
        bufLength += bcd.Length
        ' The whole 127-byte buffer is returned, however far bufLength advanced.
        Return comPara
    End Function
End Class
