''' <summary>
''' Builds Modbus RTU request frames and validates the replies, one exchange at a time. A create
''' call stores the station, mapped address, function code and word count in the public fields. It
''' leaves a CRC-terminated frame in sendBufferByte and a spaced hex copy in sendBufferString. Reply
''' bytes are placed in recvBufferByte, and recvFunctionEnd reports when they form a complete frame.
''' The matching recv function then checks them against the stored request fields, filling
''' ReadWordData on a good read or ErrorNo and InfoText on failure, so the create call must come
''' before that exchange's reply checks.
''' </summary>
Public Class ModBusComm

    Public StationNo As Byte
    Public Address As UShort    'changed address
    Public fullAddress As UShort   'original address
    Public FunctionCode As Byte
    ''' <summary>
    ''' Both word arrays have 129 elements, indices 0 to 128; createFunctionCode10 copies the
    ''' caller's whole array in here, so that array can be no longer than this.
    ''' </summary>
    Public WriteWordData(128) As UShort
    ''' <summary>
    ''' Filled from index 0 by recvFunctionCode03_04, one element per received register.
    ''' </summary>
    Public ReadWordData(128) As UShort
    ''' <summary>
    ''' Set to the requested register count by both create functions and compared against the reply;
    ''' a good 03/04 reply overwrites it with the received byte count divided by 2.
    ''' </summary>
    Public WordDataLength As UShort
    Public sendBufferByte(0) As Byte
    Public recvBufferByte(0) As Byte
    Public sendBufferString As String = ""      'format use:(01 03 00 02 00 01 C0 CB)
    Public recvBufferString As String = ""      'format use:(01 03 00 02 00 01 C0 CB)
    Public ErrorNo As Byte
    ''' <summary>
    ''' Exception code taken from byte 2 of an exception reply; the recv checks set ErrorNo to 11
    ''' just before this is filled.
    ''' </summary>
    Public ModbusErrNo As Byte
    Public InfoText As String
    Public recvFlag As Boolean
    'Recive error:1=Data of answer error
    '             2=StationNo error
    '             3=FunctionCode error
    '             4=Address error
    '             5=Wordlength error
    '             6=CRC error
    '             7=Data length error
    '             8=Data length error

    Sub New()
        'Construct the class
    End Sub

    ''' <summary>
    ''' WordDataLength and the word data arrays keep their values; the received bytes are emptied.
    ''' </summary>
    Public Sub Init()
        ' With an empty buffer, recvFunctionEnd returns False until at least five reply bytes have
        ' arrived.
        Me.recvBufferByte = New Byte() {}
        Me.StationNo = 0
        Me.Address = 0
        Me.FunctionCode = 0
        Me.sendBufferString = ""
        Me.recvBufferString = ""
        Me.ErrorNo = 0
        Me.InfoText = ""
        Me.fullAddress = 0
        Me.ModbusErrNo = 0
    End Sub

    ''' <summary>
    ''' Builds a 0x10 frame: station, function, address high and low, register count, byte count,
    ''' each word high byte first, then the CRC. Returns True when built; an exception is shown in a
    ''' message box and the result stays False because it was set first.
    ''' </summary>
    Public Function createFunctionCode10(ByVal sendStationNo As UShort, ByVal sendAddress As UShort, ByVal sendLength As UShort, ByVal sendWordData() As UShort) As Boolean

        Dim crcWord As Long
        Dim count As Integer

        Try
            createFunctionCode10 = False
            Me.InfoText = ""
            Me.StationNo = sendStationNo
            Me.fullAddress = sendAddress
            Me.Address = ChangeAdress(sendAddress)
            Me.FunctionCode = &H10
            Me.WordDataLength = sendLength
            ' CopyTo throws if sendWordData has more than 129 elements; a shorter array leaves the
            ' rest of WriteWordData as it was.
            sendWordData.CopyTo(Me.WriteWordData, 0)

            ' Seven header bytes plus two per word: with sendLength 3 this is 13 bytes, indices 0
            ' to 12, before the CRC is added.
            ReDim sendBufferByte(7 + Me.WordDataLength * 2 - 1)
            Me.sendBufferByte(0) = Me.StationNo
            Me.sendBufferByte(1) = Me.FunctionCode
            Me.sendBufferByte(2) = Me.Address \ &H100
            Me.sendBufferByte(3) = Me.Address Mod &H100
            ' The register count goes out as high byte 0 and low byte WordDataLength, and byte 6
            ' holds twice the count in one byte, so the count has to be 127 or less.
            Me.sendBufferByte(4) = 0
            Me.sendBufferByte(5) = Me.WordDataLength
            Me.sendBufferByte(6) = Me.WordDataLength * 2
            For count = 0 To Me.WordDataLength - 1
                Me.sendBufferByte(count * 2 + 7) = Me.WriteWordData(count) \ &H100
                Me.sendBufferByte(count * 2 + 8) = Me.WriteWordData(count) Mod &H100
            Next

            ' The CRC covers every byte built so far and is appended low byte first as Modbus RTU
            ' requires; with sendLength 3 the frame grows to 15 bytes, with the CRC at indices 13
            ' and 14.
            crcWord = getCRC16(Me.sendBufferByte)
            count = Me.sendBufferByte.Length
            ReDim Preserve Me.sendBufferByte(7 + Me.WordDataLength * 2 - 1 + 2)
            Me.sendBufferByte(count) = crcWord And &HFF
            Me.sendBufferByte(count + 1) = ((crcWord And &HFF00&) \ &H100) And &HFF

            ' BitConverter yields dash-separated hex pairs; replacing the dashes gives the
            ' space-separated text that is also logged.
            Me.sendBufferString = BitConverter.ToString(Me.sendBufferByte)
            Me.sendBufferString = Me.sendBufferString.Replace("-", " ")

            LogWrite("Send:" & Me.sendBufferString)

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds an 8-byte read frame: station, function, start address and register count (both high
    ''' byte first), then the CRC low byte first. The funCode argument is stored but replaced at
    ''' once by a code chosen from the address.
    ''' </summary>
    Public Function createFunctionCode03_04(ByVal funCode As Byte, ByVal sendStationNo As UShort, ByVal sendAddress As UShort, ByVal sendWordDatalen As UShort) As Boolean

        Dim crcWord As UShort
        Dim count As Integer

        Try
            createFunctionCode03_04 = False
            Me.InfoText = ""
            Me.StationNo = sendStationNo
            Me.fullAddress = sendAddress
            Me.Address = ChangeAdress(sendAddress)
            Me.FunctionCode = funCode
            ' The ten-thousands digit picks the code: 40530 \ 10000 is 4, giving 0x03, while 30017
            ' gives 3 and so 0x04; any digit other than 4 selects 0x04.
            If sendAddress \ 10000 = 4 Then
                Me.FunctionCode = &H3
            Else
                Me.FunctionCode = &H4
            End If
            Me.WordDataLength = sendWordDatalen

            ReDim sendBufferByte(5)
            Me.sendBufferByte(0) = Me.StationNo
            Me.sendBufferByte(1) = Me.FunctionCode
            Me.sendBufferByte(2) = Me.Address \ 256
            Me.sendBufferByte(3) = Me.Address Mod 256
            Me.sendBufferByte(4) = Me.WordDataLength \ 256
            Me.sendBufferByte(5) = Me.WordDataLength Mod 256
            ' CRC over the six header bytes; ReDim Preserve then widens the buffer to 8 bytes so
            ' indices 6 and 7 take its low and high byte.
            crcWord = getCRC16(Me.sendBufferByte)
            count = Me.sendBufferByte.Length
            ReDim Preserve Me.sendBufferByte(7)
            Me.sendBufferByte(count) = crcWord And &HFF&
            Me.sendBufferByte(count + 1) = ((crcWord And &HFF00&) \ &H100) And &HFF&
            Me.sendBufferString = BitConverter.ToString(Me.sendBufferByte)
            Me.sendBufferString = Me.sendBufferString.Replace("-", " ")

            LogWrite("Send:" & Me.sendBufferString)

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checks the 8-byte echo that follows a 0x10 write, in the order length, station, function,
    ''' address, register count, CRC, and returns at the first mismatch with ErrorNo and InfoText
    ''' set. A 5-byte reply passes the length check so that an exception reply can reach
    ''' recvFunctionErrorCode.
    ''' </summary>
    Public Function recvFunctionCode10() As Boolean

        Dim crc16 As UShort
        Dim crcInData As UShort
        Dim recvAddress As UShort
        Dim recvDataLength As UShort
        Dim crcByteData() As Byte

        Try
            recvFunctionCode10 = False
            Me.InfoText = ""
            Me.recvBufferString = BitConverter.ToString(Me.recvBufferByte)
            Me.recvBufferString = Me.recvBufferString.Replace("-", " ")
            LogWrite("Recive:" & Me.recvBufferString)

            If (recvBufferByte.Length <> 8) And (recvBufferByte.Length <> 5) Then
                Me.InfoText = GetXMLMessage("errorDataAnswer")
                Me.ErrorNo = 1                          'Data length error
                Return False
            End If

            If Me.recvBufferByte(0) <> Me.StationNo Then
                Me.InfoText = GetXMLMessage("errorStationNo")
                Me.ErrorNo = 2
                Return False
            End If

            If Me.recvBufferByte(1) <> Me.FunctionCode Then
                ' A reply code equal to the request's plus 0x80 is a Modbus exception reply;
                ' recvFunctionErrorCode always returns False, so the write counts as failed.
                If Me.recvBufferByte(1) = Me.FunctionCode + &H80 Then
                    Me.ErrorNo = 11
                    Return recvFunctionErrorCode()
                Else
                    Me.InfoText = GetXMLMessage("errorFunctionCode")
                    Me.ErrorNo = 3
                    Return False
                End If
            End If

            ' The echo is compared with the mapped Address, not fullAddress, because the mapped
            ' value is what went into the request frame.
            recvAddress = Me.recvBufferByte(2) * &H100 + Me.recvBufferByte(3)
            If Me.Address <> recvAddress Then
                Me.InfoText = GetXMLMessage("errorAddress")
                Me.ErrorNo = 4
                Return False
            End If

            recvDataLength = Me.recvBufferByte(4) * &H100 + Me.recvBufferByte(5)
            If Me.WordDataLength <> recvDataLength Then
                Me.InfoText = GetXMLMessage("errorWordDataLength")
                Me.ErrorNo = 5
                Return False
            End If

            ' The CRC is recomputed over all but the last two bytes, which is bytes 0 to 5 for the
            ' echo, and the received CRC is read from byte 6 (low) and byte 7 (high).
            ReDim crcByteData(Me.recvBufferByte.Length - 1 - 2)
            Array.Copy(Me.recvBufferByte, crcByteData, Me.recvBufferByte.Length - 2)
            crc16 = getCRC16(crcByteData)

            crcInData = Me.recvBufferByte(6) + Me.recvBufferByte(7) * &H100
            If crc16 <> crcInData Then
                Me.InfoText = GetXMLMessage("errorCRC")
                Me.ErrorNo = 1 'only for 1,not No.6
                Return False
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies the exception code from byte 2 into ModbusErrNo and picks a message: codes 1, 2, 3, 4
    ''' and 6 have their own text, and any other code, such as 5, gets the generic one. Every path
    ''' returns False, so callers can pass its result straight back as a failed check.
    ''' </summary>
    Public Function recvFunctionErrorCode() As Boolean
        Try
            Me.ModbusErrNo = Me.recvBufferByte(2)
            Select Case Me.recvBufferByte(2)
                Case 1
                    Me.InfoText = GetXMLMessage("errorCODE1")
                Case 2
                    Me.InfoText = GetXMLMessage("errorCODE2")
                Case 3
                    Me.InfoText = GetXMLMessage("errorCODE3")
                Case 4
                    Me.InfoText = GetXMLMessage("errorCODE4")
                Case 6
                    Me.InfoText = GetXMLMessage("errorCODE6")
                Case Else
                    Me.InfoText = GetXMLMessage("errorCODEOther")
            End Select
            Return False
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Validates a 0x03/0x04 reply: station, function, byte count, total length and CRC, then
    ''' unpacks the registers. The layout is station, function, byte count, data words high byte
    ''' first, then CRC low byte first, so a one-register reply is 7 bytes.
    ''' </summary>
    Public Function recvFunctionCode03_04() As Boolean

        Dim crc16 As UShort
        Dim crcInData As UShort
        Dim count As Integer
        Dim recvDataLen As UShort
        Dim crcByteData() As Byte

        Try
            recvFunctionCode03_04 = False
            Me.InfoText = ""
            Me.recvBufferString = BitConverter.ToString(Me.recvBufferByte)
            Me.recvBufferString = Me.recvBufferString.Replace("-", " ")
            LogWrite("Recive:" & Me.recvBufferString)

            ' Three bytes are the minimum needed to reach the byte count at index 2; shorter
            ' replies fail with ErrorNo 7 before any later index is read.
            If Me.recvBufferByte.Length < 3 Then
                Me.InfoText = GetXMLMessage("errorDataAnswer")
                Me.ErrorNo = 7
                Return False
            End If

            If Me.recvBufferByte(0) <> Me.StationNo Then
                Me.InfoText = GetXMLMessage("errorStationNo")
                Me.ErrorNo = 2
                Return False
            End If

            If Me.recvBufferByte(1) <> Me.FunctionCode Then
                If Me.recvBufferByte(1) = Me.FunctionCode + &H80 Then
                    Me.ErrorNo = 11
                    Return recvFunctionErrorCode()
                Else
                    Me.InfoText = GetXMLMessage("errorFunctionCode")
                    Me.ErrorNo = 3
                    Return False
                End If
            End If

            recvDataLen = Me.recvBufferByte(2)
            ' The byte count must be exactly twice the registers requested; a request for 4
            ' registers expects 8 here.
            If (Me.WordDataLength * 2 <> recvDataLen) Then
                Me.InfoText = GetXMLMessage("errorRecvWordDataLength")
                Me.ErrorNo = 5
                Return False
            End If

            ' Five framing bytes surround the data, so 8 data bytes make a 13-byte reply.
            If recvBufferByte.Length <> recvDataLen + 5 Then
                Me.InfoText = GetXMLMessage("errorDataLength")
                Me.ErrorNo = 8
                Return False
            End If

            ReDim crcByteData(Me.recvBufferByte.Length - 1 - 2)
            Array.Copy(Me.recvBufferByte, crcByteData, Me.recvBufferByte.Length - 2)
            crc16 = getCRC16(crcByteData)
            ' The received CRC is the last two bytes with the high byte last, the same order the
            ' create functions append it.
            crcInData = Me.recvBufferByte(Me.recvBufferByte.Length - 1) * 256 + Me.recvBufferByte(Me.recvBufferByte.Length - 2)
            If crc16 <> crcInData Then
                Me.InfoText = GetXMLMessage("errorCRC")
                Me.ErrorNo = 6
                Return False
            End If

            ' WordDataLength becomes the received word count (byte count 8 gives 4), and word k is
            ' rebuilt from byte 3+2k as high byte and byte 4+2k as low byte.
            Me.WordDataLength = Int(recvDataLen / 2)
            For count = 0 To Me.WordDataLength - 1
                Me.ReadWordData(count) = Me.recvBufferByte(2 * count + 3) * &H100 + Me.recvBufferByte(2 * count + 4)
            Next

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Turns data bytes into text one byte per character, starting at index 3 just after the byte
    ''' count and taking up to sLen*2 bytes, two characters per register. Zero bytes become spaces
    ''' and the loop stops at the buffer end, so sLen 4 with a full reply reads bytes 3 to 10.
    ''' </summary>
    Public Function GetrecvStringByByte(ByVal sLen As Integer) As String

        Dim count As Integer

        Dim maxLen As Integer
        Dim rtnStr As String

        rtnStr = ""

        Try
            maxLen = Me.recvBufferByte.Length
            For count = 0 To (sLen * 2 - 1)
                If (count + 3) >= maxLen Then
                    Exit For
                End If
                If Me.recvBufferByte(count + 3) = 0 Then
                    rtnStr = rtnStr & " "
                Else
                    rtnStr = rtnStr & Chr(Me.recvBufferByte(count + 3))
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return rtnStr

    End Function

    ''' <summary>
    ''' Takes one character per register from its low byte only, at offsets 4, 6, 8 and so on; sLen
    ''' 4 reads bytes 4, 6, 8 and 10. A zero byte is appended as character 0 rather than a space,
    ''' and a conversion that throws adds a space instead.
    ''' </summary>
    Public Function GetrecvStringByWord(ByVal sLen As Integer) As String

        Dim count As Integer

        Dim maxLen As Integer
        Dim offSet As Integer
        Dim rtnStr As String

        rtnStr = ""
        Try
            maxLen = Me.recvBufferByte.Length
            For count = 0 To (sLen - 1)
                offSet = count * 2 + 3 + 1
                If offSet >= maxLen Then
                    Exit For
                End If
                Try
                    rtnStr = rtnStr & Chr(Me.recvBufferByte(offSet))
                Catch ex As Exception
                    rtnStr = rtnStr & " "
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return rtnStr

    End Function

    ''' <summary>
    ''' Integer-typed form of the same CRC loop starting from 0xFFFF; the register stays between 0
    ''' and 0xFFFF, so it yields the same value as getCRC16, returned as an Integer.
    ''' </summary>
    Public Function getCRC16MM(ByVal byteBuf() As Byte) As Integer

        Dim x As Integer
        Dim ii As Integer
        Dim crc16 As Integer
        Dim AH As Integer
        Dim AL As Integer

        Try

            crc16 = &HFFFF&

            For x = 0 To UBound(byteBuf)
                crc16 = crc16 Xor byteBuf(x)
                For ii = 0 To 7
                    AH = crc16 And &H1

                    If crc16 < 0 Then
                        AL = 1
                        crc16 = crc16 And &H7FFF
                    Else
                        AL = 0
                    End If

                    crc16 = Int(crc16 / 2)

                    If AL = 1 Then crc16 = crc16 Or &H4000&
                    If AH = 1 Then crc16 = crc16 Xor &HA001&

                Next ii

            Next x


            getCRC16MM = crc16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Same loop on a UShort register, giving the same value as getCRC16.
    ''' </summary>
    Public Function getCRC16_readerror(ByVal byteBuf() As Byte) As UShort

        Dim x As Integer
        Dim ii As Integer
        Dim crc16 As UShort
        Dim AH As Integer
        Dim AL As Integer

        Try

            crc16 = &HFFFFUS

            For x = 0 To UBound(byteBuf)
                crc16 = crc16 Xor byteBuf(x)
                For ii = 0 To 7
                    AH = crc16 And &H1

                    If crc16 < 0 Then
                        AL = 1
                        crc16 = crc16 And &H7FFFUS
                    Else
                        AL = 0
                    End If

                    crc16 = Int(crc16 / 2)

                    If AL = 1 Then crc16 = crc16 Or &H4000US
                    If AH = 1 Then crc16 = crc16 Xor &HA001US

                Next ii

            Next x


            getCRC16_readerror = crc16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Standard CRC-16/MODBUS: start at 0xFFFF, XOR each byte into the low end, then eight times
    ''' shift right and XOR 0xA001 whenever the bit shifted out was 1. The check string "123456789"
    ''' gives 0x4B37. An exception, such as a null buffer, shows a message box and returns 0.
    ''' </summary>
    Public Function getCRC16(ByVal byteBuf() As Byte) As UShort

        Dim x As Integer
        Dim ii As Integer
        Dim crc16 As UShort
        Dim AH As Integer
        Dim AL As Integer

        Try

            crc16 = &HFFFFUS

            For x = 0 To UBound(byteBuf)
                crc16 = crc16 Xor byteBuf(x)
                For ii = 0 To 7
                    AH = crc16 And &H1US

                    If AH <> 0 Then
                        AL = 1
                    Else
                        AL = 0
                    End If

                    ' Taking Int of the halved value is a one-bit right shift here, because the
                    ' UShort register is never negative.
                    crc16 = Int(crc16 / 2)

                    If AL = 1 Then crc16 = crc16 Xor &HA001US

                Next ii

            Next x


            getCRC16 = crc16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try


    End Function

    Public Function getCRC16T(ByVal byteBuf() As Byte) As Integer

        Dim x As Integer
        Dim ii As Integer
        Dim crc16 As Integer
        Dim AH As Integer
        Dim AL As Integer

        Try

            crc16 = &HFFFF&

            For x = 0 To UBound(byteBuf)
                crc16 = crc16 Xor byteBuf(x)
                For ii = 0 To 7
                    AH = crc16 And &H1

                    If crc16 < 0 Then
                        AL = 1
                    Else
                        AL = 0
                    End If

                    crc16 = crc16 And &H7FFF
                    crc16 = Int(crc16 / 2)

                    If AL = 1 Then crc16 = crc16 Or &H4000&
                    If AH = 1 Then crc16 = crc16 Xor &HA001&

                Next ii

            Next x


            getCRC16T = crc16

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Lets a receive loop ask whether recvBufferByte holds a whole reply to the stored
    ''' FunctionCode. An exception reply is complete at 5 bytes; an 03/04 reply at byte count plus 5
    ''' (reading 4 registers: 8 + 5 = 13 bytes); a 0x10 echo at 8. Any other code returns False.
    ''' </summary>
    Public Function recvFunctionEnd() As Boolean
        'Check if the answer data is all recived.

        Dim dataLen As Integer
        recvFunctionEnd = False

        If Me.recvBufferByte.Length < 5 Then
            Return False
        End If
        If Me.recvBufferByte(1) <> Me.FunctionCode Then
            If Me.recvBufferByte(1) = Me.FunctionCode + &H80 Then
                If Me.recvBufferByte.Length >= 5 Then   'Error code
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If

        recvFunctionEnd = False
        Select Case Me.recvBufferByte(1)
            Case &H3, &H4
                dataLen = Me.recvBufferByte(2)
                If Me.recvBufferByte.Length >= dataLen + 5 Then
                    Return True
                End If
            Case &H10
                If Me.recvBufferByte.Length >= 8 Then
                    Return True
                End If
        End Select

    End Function


End Class
