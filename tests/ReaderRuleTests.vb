''' <summary>
''' The form's frame building and reply parsing, on which every reader command rests.
''' </summary>
Public Class ReaderRuleTests

    ''' <summary>
    ''' The form is built but never shown; its methods are called directly.
    ''' </summary>
    Private ReadOnly desk As New 出席データ読込()

    <Fact>
    Public Sub SendDataSetAppendsTheXorOfTheFrame()
        ' 0A XOR 0B gives 01; for the second frame 11 XOR 08 XOR 06 XOR 01 gives 1E.
        desk.cSendData_set("0A0B", 2)
        Assert.Equal(New Byte() {&HA, &HB, &H1}, Sendbyte)
        desk.cSendData_set("001100080006010000000000", 12)
        Assert.Equal(New Byte() {0, &H11, 0, 8, 0, 6, 1, 0, 0, 0, 0, 0, &H1E}, Sendbyte)
    End Sub

    <Fact>
    Public Sub StatusParsesEachReply()
        ' Replies are decimal fields after R: RRespons joins the first two bytes, and RStatus
        ' joins the two status bytes, giving 0 and 32.
        bReceivedData = "R,16,16,0,2,0,32,34"
        desk.cStatus()
        Assert.Equal("1616", RRespons)
        Assert.Equal("032", RStatus)

        bReceivedData = "R,16,33,0,10,0,0,1,2,3,4,5,6,7,8,51"
        desk.cStatus()
        Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, bRCardSno)

        bReceivedData = "R,16,34,0,4,0,0,7,9,56"
        desk.cStatus()
        Assert.Equal(New Byte() {7, 9}, bRAid)

        bReceivedData = "R,16,52,0,18,0,0," & String.Join(",", "XXAB123456CDEFGH".Select(Function(c) AscW(c))) & ",57"
        desk.cStatus()
        Assert.Equal("1652", RRespons)
        Assert.Equal("XXAB123456CDEFGH", RData)

        ' This reply keeps RRespons from the previous one and gives RStatus 00.
        bReceivedData = "R,16,20,0,0,0"
        desk.cStatus()
        Assert.Equal("1652", RRespons)
        Assert.Equal("00", RStatus)
    End Sub

End Class
