Imports PXFLoader

''' <summary>The rules the jobs rest on: value conversion, addresses, Modbus frames and replies.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Runs the program's start-up once, so the Msg lookups compared against InfoText below come
    ''' from the loaded message table.
    ''' </summary>
    Public Sub New()
        TestApp.Start()
    End Sub

    ''' <summary>
    ''' Turns bytes into spaced hex pairs, e.g. {1, 3} becomes "01 03", so a whole frame compares as
    ''' one string.
    ''' </summary>
    Private Shared Function Hex(bytes() As Byte) As String
        Return BitConverter.ToString(bytes).Replace("-", " ")
    End Function

    ''' <summary>
    ''' Appends the CRC from the program's own getCRC16, low byte first: a CRC of &amp;H0A84 appends
    ''' 84 0A, as at the end of the first expected frame below.
    ''' </summary>
    Private Shared Function WithCrc(mbc As ModBusComm, ParamArray body() As Byte) As Byte()
        Dim crc As UShort = mbc.getCRC16(body)
        Return body.Concat({CByte(crc And &HFF), CByte(crc >> 8)}).ToArray()
    End Function

    <Fact>
    Public Sub TParameterConvertsWithItsDecimals()
        ' FloatPoint "1" means one decimal: PCValue 1234 / 10 gives 123.4.
        Dim p As New Others.TParameter With {.FloatPoint = "1", .PCValue = 1234}
        Assert.Equal(123.4, p.FormulaToValue())
        Assert.Equal("123.4", p.FormatValue())
        ' "PVd" takes the decimals from the PVd row's value.
        p = New Others.TParameter With {.FloatPoint = "PVd", .Pvd = 2, .Value = 12.345}
        ' With two decimals, 12.345 rounds to 12.35, and 12.35 × 100 gives the PC value 1235.
        Assert.Equal(12.35, p.FormulaRound())
        Dim pc As Long
        Assert.True(p.FormulaToPCValue(pc))
        Assert.Equal(1235L, pc)
        Assert.Equal("0101", p.ChangeToBinary(5, 4))
    End Sub

    <Fact>
    Public Sub TimeFormulaKeepsMinutesAndSeconds()
        ' 99 × 60 + 59 = 5999 seconds reads as 99.59: minutes before the point, seconds after.
        Dim p As New Others.TParameter With {.Formula = 8, .FloatPoint = "0", .PCValue = 99 * 60 + 59}
        Assert.Equal(99.59, p.FormulaToValue())
        p.Value = 1.3
        Dim pc As Long
        ' 1.3 is 1 minute 30 seconds, so 60 + 30 = 90; 1.6 would need 60 seconds after the point
        ' and is refused.
        Assert.True(p.FormulaToPCValue(pc))
        Assert.Equal(90L, pc)
        p.Value = 1.6
        Assert.False(p.FormulaToPCValue(pc))
    End Sub

    <Fact>
    Public Sub RegisterNumbersBecomeProtocolAddresses()
        Assert.Equal(17US, Others.ChangeAdress(30017))
        Assert.Equal(114US, Others.ChangeAdress(40114))
    End Sub

    <Fact>
    Public Sub RequestFramesCarryAddressCountAndCrc()
        Dim mbc As New ModBusComm
        ' A 4xxxx register is read with function 3, whatever code is asked for.
        Assert.True(mbc.createFunctionCode03_04(4, 1, 40000, 1))
        ' Station 01, function 03, start 0000, count 0001, then the CRC; 40000 maps to address 0.
        Assert.Equal("01 03 00 00 00 01 84 0A", Hex(mbc.sendBufferByte))
        Assert.True(mbc.createFunctionCode03_04(3, 2, 30017, 4))
        ' Station 2 asks with code 4 for 30017: the function byte stays 4 and the address low byte
        ' is &H11 = 17.
        Assert.Equal(4, mbc.sendBufferByte(1))
        Assert.Equal(&H11, mbc.sendBufferByte(3))
        Assert.True(mbc.createFunctionCode10(1, 40001, 2, {&H1234US, 10US}))
        ' Function &H10: start 0001, count 0002, byte count 4, then each word high byte first.
        Assert.Equal(WithCrc(mbc, 1, &H10, 0, 1, 0, 2, 4, &H12, &H34, 0, 10), mbc.sendBufferByte)
    End Sub

    <Fact>
    Public Sub RepliesAreCheckedBeforeTheirWordsAreUsed()
        Dim mbc As New ModBusComm
        mbc.createFunctionCode03_04(3, 1, 40010, 2)
        ' Station 1, function 3, byte count 4, then the two requested words 0005 and FFFE.
        mbc.recvBufferByte = WithCrc(mbc, 1, 3, 4, 0, 5, &HFF, &HFE)
        Assert.True(mbc.recvFunctionEnd())
        Assert.True(mbc.recvFunctionCode03_04())
        Assert.Equal(5US, mbc.ReadWordData(0))
        Assert.Equal(&HFFFEUS, mbc.ReadWordData(1))
        ' A damaged CRC, another station and a short frame are refused with their messages.
        mbc.recvBufferByte(6) = mbc.recvBufferByte(6) Xor 1
        Assert.False(mbc.recvFunctionCode03_04())
        Assert.Equal(Msg("errorCRC"), mbc.InfoText)
        mbc.recvBufferByte = WithCrc(mbc, 2, 3, 4, 0, 5, 0, 6)
        Assert.False(mbc.recvFunctionCode03_04())
        Assert.Equal(2, mbc.ErrorNo)
        mbc.recvBufferByte = WithCrc(mbc, 1, 3, 2, 0, 5)
        Assert.False(mbc.recvFunctionCode03_04())
        Assert.Equal(Msg("errorRecvWordDataLength"), mbc.InfoText)
    End Sub

    <Fact>
    Public Sub ExceptionRepliesGiveTheirCodesMessage()
        Dim mbc As New ModBusComm
        mbc.createFunctionCode10(1, 40001, 1, {1US})
        ' &H90 is function &H10 with its top bit set, the Modbus exception form, and 2 is its
        ' exception code.
        mbc.recvBufferByte = WithCrc(mbc, 1, &H90, 2)
        Assert.True(mbc.recvFunctionEnd())
        Assert.False(mbc.recvFunctionCode10())
        Assert.Equal(11, mbc.ErrorNo)
        Assert.Equal(2, mbc.ModbusErrNo)
        Assert.Equal(Msg("errorCODE2"), mbc.InfoText)
        ' This echo of start 0001 and count 0001 matches the request; the next echo's start 0002
        ' does not.
        mbc.recvBufferByte = WithCrc(mbc, 1, &H10, 0, 1, 0, 1)
        Assert.True(mbc.recvFunctionCode10())
        mbc.recvBufferByte = WithCrc(mbc, 1, &H10, 0, 2, 0, 1)
        Assert.False(mbc.recvFunctionCode10())
        Assert.Equal(Msg("errorAddress"), mbc.InfoText)
    End Sub
End Class
