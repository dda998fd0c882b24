' Builds Modbus-style request frames for one slave, runs a queue of them, and parses the replies.
' Request builders fill the shared mybuf or TDRbuf byte arrays, append a table-driven CRC and
' return the bytes as a string for Form1.SendMessage. Incoming text builds up in rxbuf through
' HandleRx, which flags a complete frame once its length matches the one expected for the function
' code in modbusTxBuf. Process_Message then logs and parses that frame and sends the next queued
' request, or after a timeout moves on without a reply. Init must run first so the CRC tables and
' receive flags start clean; hex-text and bit-string helpers support the rest.
Imports System.Text

Module comms
''' <summary>
''' Process_Message only takes the timeout path once this has reached 0 and no frame has arrived;
''' Start_transcations sets it to 8.
''' </summary>
Public MsgTimeout As Integer = 0

''' <summary>
''' Loads the CRC tables and starts from an empty receive buffer.
''' </summary>
Public Sub Init()
    InitCRC16()
    rxbuf = ""
    bMsgReceived = False
End Sub
''' <summary>
''' Appends a received chunk and decides whether a whole reply is present, using the function code
''' of the request in modbusTxBuf as the expected frame type. Once bMsgReceived is set, later chunks
''' are ignored until Process_Message clears the flag.
''' </summary>
Public Sub HandleRx(rxd As String)
Try

    If Not bMsgReceived Then
        RxMsgtype = 0
        ' rxbuf is not cleared here, so chunks keep adding up until a length matches.
        rxbuf += rxd

        ' The whole accumulated text is converted back to bytes with the same Encoding.Default
        ' that built the outgoing strings.
        modbusRxBuf = System.Text.Encoding.Default.GetBytes(rxbuf)

        'we know what we expect at this point so we can improve frame sync
        Dim n As Integer = Len(rxbuf)
        ' The length must match exactly. For reads of codes 1/2 that is 6 bytes: address, code,
        ' count, one data byte and two CRC bytes. For codes 3/4 it is 7, with two data bytes. The
        ' write echoes for codes 5/6 are 8 bytes.
        Select Case modbusTxBuf(1)
            Case 1  'coil read
                If n = 6 Then
                    RxMsgtype = 1
                    bMsgReceived = True
                End If
            Case 2
                If n = 6 Then
                    RxMsgtype = 1
                    bMsgReceived = True
                End If
            Case 5  'coil write
                If n = 8 Then
                    RxMsgtype = 2
                    bMsgReceived = True
                End If
            Case 3  'holding read
                If n = 7 Then
                    RxMsgtype = 3
                    bMsgReceived = True
                End If
            Case 4
                If n = 7 Then
                    RxMsgtype = 3
                    bMsgReceived = True
                End If
            Case 6  'holding write
                If n = 8 Then
                    RxMsgtype = 4
                    bMsgReceived = True
                End If
            ' A 17-byte reply is 3 header bytes, 12 data bytes (six 16-bit values read by
            ' Parse_Message) and 2 CRC bytes.
            Case 23  'TDR read/write
                If n = 17 Then
                    RxMsgtype = 5
                    bMsgReceived = True
                End If
            ' For any other request code, a 3-byte frame is accepted and marked &HA, which
            ' Parse_Message treats as the error case.
            Case Else
                If n = 3 Then
                    RxMsgtype = &HA
                    bMsgReceived = True
                End If
        End Select


    End If

Catch ex As Exception
    FormTrace.Addlog("[RX] ERROR " + ex.Message, 1)
End Try

End Sub


''' <summary>
''' Blocks the caller while still pumping UI messages, so the timer and receive handlers can keep
''' advancing the queue until it goes idle (-1).
''' </summary>
Public Sub WaitForTransactions()
    Do Until noof_transactions = -1
        Application.DoEvents()
    Loop
End Sub

''' <summary>
''' Holds up to 501 request strings, sent in index order. An empty entry ends the run early.
''' </summary>
Public transaction_queue(500) As String
''' <summary>
''' Counts requests still outstanding; -1 means idle. Process_Message subtracts one per reply or
''' timeout.
''' </summary>
Public noof_transactions As Integer = -1
Public current_transaction As Integer = 0

''' <summary>
''' Starts a run by sending entry 0. Later entries are sent only from Process_Message as each reply
''' or timeout is handled.
''' </summary>
Public Sub Start_transcations()

    ' A count of 0 or -1 starts nothing.
    If noof_transactions > 0 Then
        current_transaction = 0
        ' The progress bar goes up by one per completed transaction in Process_Message, so its
        ' maximum is the starting count.
        Form1.ProgressBar1.Maximum = noof_transactions
        Form1.ProgressBar1.Value = 0
        MsgTimeout = 8
        Application.DoEvents()
        Form1.SendMessage(transaction_queue(0))
    End If
End Sub


''' <summary>
''' Checks that the frame in modbusRxBuf echoes the request's slave address and function code, then
''' handles the data by the RxMsgtype set in HandleRx.
''' </summary>
Sub Parse_Message()

    Dim param As UInt16
    Dim val As UInt32


    If modbusRxBuf(0) = modbusTxBuf(0) Then
        If modbusRxBuf(1) = modbusTxBuf(1) Then
            ' The parameter number comes from the register address in request bytes 2 and 3, since
            ' read replies do not carry it. For example, request bytes &H01,&HF4 give 500.
            param = modbusTxBuf(2) * 256 + modbusTxBuf(3)
            Select Case RxMsgtype
                Case 1  'Coil Read Response 
                    ' A coil reply packs the bit into data byte 3; any nonzero value is stored as
                    ' 1.
                    If modbusRxBuf(3) = 0 Then
                        val = 0
                    Else
                        val = 1
                    End If
                    FormTrace.Addlog("Coil Read response", -1)
                    Handle_Param_Read(param, val)
                Case 2  'Coil Write Response
                    FormTrace.Addlog("Coil Write response", -1)
                Case 3  'holding register Read Response 16 bit
                    ' Data bytes 3 and 4 are big-endian, so &H01,&H2C gives 300.
                    val = modbusRxBuf(3) * 256 + modbusRxBuf(4)
                    FormTrace.Addlog("Holding Read response", -1)
                    Handle_Param_Read(param, val)
                Case 4  'holding register Write Response
                    FormTrace.Addlog("Holding Write response", -1)
                Case 5  'TDR read/write
                    FormTrace.Addlog("Read/Write(TDR) Read/Write response", -1)
                    ' Six big-endian register pairs from bytes 3 through 14 fill TDR_vals(0) to
                    ' TDR_vals(5).
                    TDR_vals(0) = modbusRxBuf(3) * 256 + modbusRxBuf(4)
                    TDR_vals(1) = modbusRxBuf(5) * 256 + modbusRxBuf(6)
                    TDR_vals(2) = modbusRxBuf(7) * 256 + modbusRxBuf(8)
                    TDR_vals(3) = modbusRxBuf(9) * 256 + modbusRxBuf(10)
                    TDR_vals(4) = modbusRxBuf(11) * 256 + modbusRxBuf(12)
                    TDR_vals(5) = modbusRxBuf(13) * 256 + modbusRxBuf(14)
                    Form2.Show_TDR_Data()
                Case Else   'Error
                    FormTrace.Addlog("invalid msgtype", 1)
            End Select
        Else
            FormTrace.Addlog("fcode mismatch", 1)
        End If

    Else
        'packet intended for different slave device.
        FormTrace.Addlog("address mismatch", 1)
    End If

End Sub
''' <summary>
''' Last value read for each parameter number, indexed directly by register address, 0 to 2000.
''' </summary>
Public params(2000) As UInt32
''' <summary>
''' An out-of-range param raises an exception that is swallowed, so the form is not updated for it
''' either.
''' </summary>
Public Sub Handle_Param_Read(ByVal param As UInt16, ByVal val As UInt32)
    Try
        params(param) = val

        Form1.json_SetPresentValue(param, val)

    Catch ex As Exception

    End Try

End Sub

Public TDR_vals(6) As UInt16
''' <summary>
''' Frame type decided by HandleRx: 1 coil read, 2 coil write, 3 register read, 4 register write, 5
''' TDR, &amp;HA short frame.
''' </summary>
Dim RxMsgtype = 0

Public rxbuf As String

''' <summary>
''' Setting the count to -1 makes Process_Message and WaitForTransactions treat the queue as idle
''' straight away.
''' </summary>
Public Sub AbortTransactions()
    bMsgReceived = False
    noof_transactions = -1
    bMsgAbort = True

End Sub
''' <summary>
''' Hex text of num. Size 0 pads to at least 2 digits (10 gives "0A"), size 1 pads to 4 digits, and
''' other sizes get no padding.
''' </summary>
Function GetHexStr(ByVal num As Long, ByVal size As Integer)
    GetHexStr = Hex(num)

    Select Case size
        Case 0 'pad with 0's 1 byte
            If Len(GetHexStr) = 1 Then
                GetHexStr = "0" & GetHexStr
            End If
        Case 1 'pad with 0's 2 bytes
            Do Until Len(GetHexStr) >= 4
                GetHexStr = "0" & GetHexStr
            Loop
    End Select

End Function
''' <summary>
''' Advances the transaction queue. It handles a complete frame if one is flagged, otherwise it
''' checks for a timeout. When the run ends, it rebuilds the selected tab.
''' </summary>
Public Sub Process_Message()
    Dim sendnext As Boolean = False
    ' While idle, any stray frame is dropped by clearing the flag.
    If noof_transactions = -1 Then
        bMsgReceived = False
        Exit Sub
    End If

    If bMsgReceived Then
        'HandleRx stores a Modbus message in modbusRxBuf[]
        Dim s As String = ""
        ' Logs the frame as space-separated two-digit hex bytes.
        For n = 0 To modbusRxBuf.Length - 1
            s = s & GetHexStr(modbusRxBuf(n), 0) & " "
        Next
        FormTrace.Addlog("[Rx] " + s, -1)

        Parse_Message()
        bMsgReceived = False
        ' After a reply, the count goes down and the index goes up. With 3 queued, replies take
        ' the count 3 to 2 to 1 to 0, and the last is set to -1.
        If noof_transactions > 0 Then
            Form1.ProgressBar1.Value += 1
            Application.DoEvents()

            noof_transactions -= 1
            current_transaction += 1
            ' The next request is sent only while some remain. Otherwise the queue goes idle and
            ' the tab refresh is flagged.
            If noof_transactions > 0 Then

                ' An empty queue slot ends the run even when the count says more remain.
                If transaction_queue(current_transaction) = "" Then
                    noof_transactions = -1
                    sendnext = True
                Else
                    Form1.SendMessage(transaction_queue(current_transaction))
                End If
            Else
                noof_transactions = -1
                sendnext = True
            End If
        End If
    Else
        If noof_transactions > 0 Then

            ' A timeout skips the current request the same way a reply would, but nothing is
            ' parsed and the progress bar does not move.
            If MsgTimeout = 0 Then

                FormTrace.Addlog("[Rx] Timeout!", 1)

                noof_transactions -= 1
                current_transaction += 1
                If noof_transactions > 0 Then

                    If transaction_queue(current_transaction) = "" Then
                        sendnext = True
                        noof_transactions = -1
                    Else
                        Form1.SendMessage(transaction_queue(current_transaction))

                    End If
                Else
                    sendnext = True
                    noof_transactions = -1
                End If
            End If
        End If
    End If

    ' Set only when a run finishes, by reply or by timeout.
    If sendnext Then
        Form1.Build_Tab(Form1.TabControl1.SelectedIndex)
    End If

End Sub
''' <summary>
''' Maps '0'-'9' and uppercase 'A'-'F' to 0-15. Any other byte, including lowercase hex, gives 0.
''' </summary>
Function AsciiToInteger(ByVal b As Byte) As Integer
    Dim i As Integer = 0
    If b >= &H30 And b <= &H39 Then
        i = b - &H30
    ElseIf b >= &H41 And b <= &H46 Then
        i = b - &H41 + 10
    End If
    Return i

End Function
''' <summary>
''' Two hex characters to a byte: "3F" gives 16*3+15 = 63. A string that is too short throws, which
''' is caught and returns 0.
''' </summary>
Function Decode_Byte(ByVal str As String) As Byte
    Try
        Dim rxstr = Encoding.Default.GetBytes(str)

        Decode_Byte = 16 * AsciiToInteger(rxstr(0)) + AsciiToInteger(rxstr(1))
    Catch eg As Exception
        Decode_Byte = 0
    End Try
End Function
''' <summary>
''' Eight hex characters, most significant first: "0000012C" gives 300. Bytes are placed in reverse
''' so BitConverter reads them in the platform's little-endian order.
''' </summary>
Function Decode_Uint32(ByVal str As String) As UInt32

    Dim bytaddr(0 To 4) As Byte
    Dim val As UInt32 = 0
    Try
        If str <> "" Then
            Dim rxstr = Encoding.Default.GetBytes(str)


            ' Characters 0-1 are the top byte, stored at index 3.
            bytaddr(3) = 16 * AsciiToInteger(rxstr(0)) + AsciiToInteger(rxstr(1))
            bytaddr(2) = 16 * AsciiToInteger(rxstr(2)) + AsciiToInteger(rxstr(3))
            bytaddr(1) = 16 * AsciiToInteger(rxstr(4)) + AsciiToInteger(rxstr(5))
            bytaddr(0) = 16 * AsciiToInteger(rxstr(6)) + AsciiToInteger(rxstr(7))

            ' Reads only indices 0 to 3 of the 5-element array. An empty or short string leaves
            ' val at 0.
            val = BitConverter.ToUInt32(bytaddr, 0)
        End If
    Catch ex As Exception
    End Try

    Return val
End Function
''' <summary>
''' Four hex characters, most significant first: "01F4" gives 500. Any failure returns 0.
''' </summary>
Function Decode_Uint16(ByVal str As String) As UInt16

    Dim bytaddr(0 To 1) As Byte
    Dim val As UInt16 = 0
    Try
        Dim rxstr = Encoding.Default.GetBytes(str)


        bytaddr(1) = 16 * AsciiToInteger(rxstr(0)) + AsciiToInteger(rxstr(1))
        bytaddr(0) = 16 * AsciiToInteger(rxstr(2)) + AsciiToInteger(rxstr(3))

        val = BitConverter.ToUInt16(bytaddr, 0)
    Catch ex As Exception
    End Try

    Return val
End Function
''' <summary>
''' Values 10-15 become 'A'-'F'. Values 0-9 become '0'-'9'.
''' </summary>
Function Encode_Nibble(ByVal val As Byte) As String
    If val >= 10 Then
        val -= 10
        Encode_Nibble = Chr(&H41 + val)


    Else
        Encode_Nibble = Chr(&H30 + val)
    End If
End Function
Function Encode_Byte(ByVal val As Byte) As String
    ' Masking the high nibble and dividing by 16 gives exactly 0-15, so &HC2 becomes "C2".
    Encode_Byte = Encode_Nibble((val And &HF0) / 16)
    Encode_Byte += Encode_Nibble(val And &HF)


End Function
Function Encode_Integer(ByVal val As Integer) As String
    ' Gives four digits, high byte first, so 500 gives "01F4". The value must fit in 0 to 65535
    ' for each byte to convert.
    Encode_Integer = Encode_Byte(Int(val / 256))
    Encode_Integer += Encode_Byte(val And &HFF)


End Function
''' <summary>
''' Eight hex digits, most significant first; index 3 of the little-endian byte array is emitted
''' first.
''' </summary>
Function Encode_ULong(ByVal val As UInt32) As String

    Dim bytaddr() As Byte = BitConverter.GetBytes(val)

    Encode_ULong = Encode_Byte(bytaddr(3))
    Encode_ULong += Encode_Byte(bytaddr(2))
    Encode_ULong += Encode_Byte(bytaddr(1))
    Encode_ULong += Encode_Byte(bytaddr(0))


End Function

''' <summary>
''' Hex of the single's raw IEEE bits, most significant first, so 1.0 gives "3F800000".
''' </summary>
Function Encode_Float(ByVal val As Single) As String

    Dim bytaddr() As Byte = BitConverter.GetBytes(val)

    Encode_Float = Encode_Byte(bytaddr(3))
    Encode_Float += Encode_Byte(bytaddr(2))
    Encode_Float += Encode_Byte(bytaddr(1))
    Encode_Float += Encode_Byte(bytaddr(0))


End Function
''' <summary>
''' Low 8 bits as text, most significant first: 5 gives "00000101". Higher bits are ignored.
''' </summary>
Function BitStringFromByte(ByVal val As Long) As String

    Dim i As Long
    BitStringFromByte = ""
    For i = 7 To 0 Step -1
        If val And CLng(2 ^ i) Then
            BitStringFromByte = BitStringFromByte + "1"
        Else
            BitStringFromByte = BitStringFromByte + "0"
        End If
    Next


End Function
''' <summary>
''' 32 characters: a sign bit from val &lt; 0, then bits 30 down to 0.
''' </summary>
Function BitStringFromLong(ByVal val As Long) As String

    Dim i As Long
    If val < 0 Then
        BitStringFromLong = "1"

    Else
        BitStringFromLong = "0"
    End If
    For i = 30 To 0 Step -1
        If val And CLng(2 ^ i) Then
            BitStringFromLong = BitStringFromLong + "1"
        Else
            BitStringFromLong = BitStringFromLong + "0"
        End If
    Next


End Function
''' <summary>
''' Reinterprets the 32 bits as a single without numeric conversion; the reverse of Encode_Float's
''' byte order once decoded.
''' </summary>
Function SingleFromUlong(ByVal val As UInt32) As Single

    Dim bytaddr() As Byte = BitConverter.GetBytes(val)
    Return BitConverter.ToSingle(bytaddr, 0)
End Function
''' <summary>
''' CRC over mybuf indices 0 through usDataLen inclusive, both CRC bytes starting at &amp;HFF.
''' Callers store the low byte first in the frame.
''' </summary>
Function Crc16_alt(ByVal usDataLen As Integer) As Long

    Dim uchCRCHi As Byte = &HFF
    Dim uchCRCLo As Byte = &HFF
    Dim uIndex As Integer
    Dim AchX As Byte
    Dim Initialized As Boolean
    If Not Initialized Then
        InitCRC16()
        Initialized = True
    End If

    ' The bound is inclusive, so passing 5 covers the six header bytes 0 to 5.
    For i = 0 To usDataLen
        AchX = mybuf(i)
        uIndex = uchCRCLo Xor AchX
        uchCRCLo = uchCRCHi Xor auchCRCHi(uIndex)
        uchCRCHi = auchCRCLo(uIndex)

    Next i

    ' Packs the result as Hi*256 + Lo. For example, Hi &H12 and Lo &H34 give &H1234.
    Crc16_alt = uchCRCHi
    Crc16_alt = (Crc16_alt * 256 Or uchCRCLo) And &HFFFF

End Function
''' <summary>
''' Same CRC as Crc16_alt, but over the first usDataLen characters of a string, counted from 1 as
''' Mid requires.
''' </summary>
Function Crc16(ByVal buf As String, ByVal usDataLen As Integer) As Long

    Dim uchCRCHi As Byte = &HFF
    Dim uchCRCLo As Byte = &HFF
    Dim uIndex As Integer
    Dim AchX As Byte
    Dim Initialized As Boolean
    If Not Initialized Then
        InitCRC16()
        Initialized = True
    End If

    ' Each character's Asc code is fed in, so the result depends on the characters matching the
    ' intended bytes.
    For i = 1 To usDataLen
        AchX = Asc(Mid(buf, i, 1))
        uIndex = uchCRCLo Xor AchX
        uchCRCLo = uchCRCHi Xor auchCRCHi(uIndex)
        uchCRCHi = auchCRCLo(uIndex)
    Next i

    Crc16 = uchCRCHi
    Crc16 = (Crc16 * 256 Or uchCRCLo) And &HFFFF

End Function


''' <summary>
''' 256-entry lookup tables indexed by the running low byte XOR the data byte.
''' </summary>
Dim auchCRCHi(0 To 255), auchCRCLo(0 To 255) As Byte

''' <summary>
''' Fills both CRC tables from comma-separated hex text. Each text must hold at least 256 entries.
''' </summary>
Sub InitCRC16()

    Dim s() As String
    Dim i As Integer

    s = Split _
    ("00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40,00,C1,81,40,01,C0,80,41,00,C1,81,40,01,C0,80,41,01,C0,80,41,00,C1,81,40" _
    , ",")


    For i = 0 To 255
        ' Prefixing "&H" makes the string conversion parse each entry as hex.
        auchCRCHi(i) = "&H" & s(i)

    Next

    s = Split _
    ("00,C0,C1,01,C3,03,02,C2,C6,06,07,C7,05,C5,C4,04,CC,0C,0D,CD,0F,CF,CE,0E,0A,CA,CB,0B,C9,09,08,C8,D8,18,19,D9,1B,DB,DA,1A,1E,DE,DF,1F,DD,1D,1C,DC,14,D4,D5,15,D7,17,16,D6,D2,12,13,D3,11,D1,D0,10,F0,30,31,F1,33,F3,F2,32,36,F6,F7,37,F5,35,34,F4,3C,FC,FD,3D,FF,3F,3E,FE,FA,3A,3B,FB,39,F9,F8,38,28,E8,E9,29,EB,2B,2A,EA,EE,2E,2F,EF,2D,ED,EC,2C,E4,24,25,E5,27,E7,E6,26,22,E2,E3,23,E1,21,20,E0,A0,60,61,A1,63,A3,A2,62,66,A6,A7,67,A5,65,64,A4,6C,AC,AD,6D,AF,6F,6E,AE,AA,6A,6B,AB,69,A9,A8,68,78,B8,B9,79,BB,7B,7A,BA,BE,7E,7F,BF,7D,BD,BC,7C,B4,74,75,B5,77,B7,B6,76,72,B2,B3,73,B1,71,70,B0,50,90,91,51,93,53,52,92,96,56,57,97,55,95,94,54,9C,5C,5D,9D,5F,9F,9E,5E,5A,9A,9B,5B,99,59,58,98,88,48,49,89,4B,8B,8A,4A,4E,8E,8F,4F,8D,4D,4C,8C,44,84,85,45,87,47,46,86,82,42,43,83,41,81,80,40" _
    , ",")
    For i = 0 To 255
        auchCRCLo(i) = "&H" & s(i)
    Next

End Sub

''' <summary>
''' Builds an 8-byte read request for one item, choosing the function code by register range.
''' </summary>
Public Function Read_Register(ByVal reg As Long) As String

    Dim result As String
    Dim cs As Long
    Dim t As Byte


    ' 500 and up uses code 3; 400-499 uses code 4; 200-399 uses code 2; below 200 uses code 1. For
    ' example, reg 450 gets &H04.
    If reg >= 500 Then
        t = &H3
    ElseIf reg >= 400 Then
        t = &H4

    ElseIf reg >= 200 Then
        t = &H2
    Else
        t = &H1
    End If

    mybuf(0) = CByte(Form1.EditboxSlaveAddress.Value)
    mybuf(1) = t
    ' Address high then low byte, followed by a fixed quantity of 1.
    mybuf(2) = CByte(((reg And &HFF00) / &H100))
    mybuf(3) = CByte(reg And &HFF)
    mybuf(4) = CByte(0)
    mybuf(5) = CByte(1)
    ' The CRC covers bytes 0 to 5, and bytes 6 and 7 hold it low byte first.
    cs = Crc16_alt(5)
    mybuf(6) = CByte(cs And &HFF)
    mybuf(7) = CByte(((cs And &HFF00) / &H100))
    ' The bytes become a string through Encoding.Default, and HandleRx reverses this the same way.
    result = Encoding.Default.GetString(mybuf)


    Return result

End Function
Public bMsgReceived As Boolean
Public bMsgAbort As Boolean

''' <summary>
''' Registers 500 and above get a single-register write (code 6). Registers 100 and below get a coil
''' write (code 5), both as 8-byte frames in mybuf.
''' </summary>
Public Function Write_register(ByVal reg As Long, ByVal val As UInt32) As String

    Dim result As String
    Dim cs As Long
    Dim t As Byte
    If reg >= 500 Then
        t = &H6
        mybuf(0) = CByte(Form1.EditboxSlaveAddress.Value)
        mybuf(1) = t
        mybuf(2) = CByte(((reg And &HFF00) / &H100))
        mybuf(3) = CByte(reg And &HFF)
        mybuf(4) = CByte(((val And &HFF00) / &H100))
        mybuf(5) = CByte(val And &HFF)
        cs = Crc16_alt(5)

        mybuf(6) = CByte(cs And &HFF)
        mybuf(7) = CByte(((cs And &HFF00) / &H100))
    ElseIf reg <= 100 Then
        t = &H5
        mybuf(0) = CByte(Form1.EditboxSlaveAddress.Value)
        mybuf(1) = t
        mybuf(2) = CByte(((reg And &HFF00) / &H100))
        mybuf(3) = CByte(reg And &HFF)
        ' A coil is written as &HFF00 for any nonzero val and &H0000 for zero.
        If val = 0 Then
            mybuf(4) = CByte(0)
        Else
            mybuf(4) = CByte(255)
        End If
        mybuf(5) = CByte(0)
        cs = Crc16_alt(5)

        mybuf(6) = CByte(cs And &HFF)
        mybuf(7) = CByte(((cs And &HFF00) / &H100))
    End If


    result = Encoding.Default.GetString(mybuf)


    Return result
End Function
Public RxMsg As String
Public bRxInProgress As Boolean
Public DeviceCommsMode As Integer
Public mybuf(0 To 7) As Byte
Public TDRbuf(0 To 14) As Byte

Public bSamba_MsgReceived As Boolean = False
Public bSamba_RxMsg As String
Private modbusRxBuf() As Byte
Public modbusTxBuf() As Byte
Public buf As String

Public Function TDR_Crc16_alt(ByVal usDataLen As Integer) As Long

    Dim uchCRCHi As Byte = &HFF
    Dim uchCRCLo As Byte = &HFF
    Dim uIndex As Integer
    Dim AchX As Byte
    Dim Initialized As Boolean
    If Not Initialized Then
        InitCRC16()
        Initialized = True
    End If

    For i = 0 To usDataLen
        AchX = TDRbuf(i)
        uIndex = uchCRCLo Xor AchX
        uchCRCLo = uchCRCHi Xor auchCRCHi(uIndex)
        uchCRCHi = auchCRCLo(uIndex)

    Next i

    TDR_Crc16_alt = uchCRCHi
    TDR_Crc16_alt = (TDR_Crc16_alt * 256 Or uchCRCLo) And &HFFFF

End Function

''' <summary>
''' Builds a 15-byte function &amp;H17 frame with a fixed six-register read range and a one-register
''' write of val.
''' </summary>
Public Function TDR_ReadWrite_register(ByVal val As UInt16) As String


    Dim result As String
    Dim cs As Long
    TDRbuf(0) = CByte(Form1.EditboxSlaveAddress.Value)
    TDRbuf(1) = &H17 'fcode
    TDRbuf(2) = &H1 ' ref num
    TDRbuf(3) = &HC2

    TDRbuf(4) = &H0
    TDRbuf(5) = 6

    TDRbuf(6) = &H1 'ref num
    TDRbuf(7) = &HCC

    ' Write part: one register, byte count 2, then val high byte and low byte.
    TDRbuf(8) = &H0 'num of registers
    TDRbuf(9) = 1

    TDRbuf(10) = 2
    TDRbuf(11) = CByte(((val And &HFF00) / &H100))

    TDRbuf(12) = CByte(val And &HFF)


    ' The CRC covers bytes 0 to 12, and bytes 13 and 14 hold it low byte first.
    cs = TDR_Crc16_alt(12)

    TDRbuf(13) = CByte(cs And &HFF)
    TDRbuf(14) = CByte(((cs And &HFF00) / &H100))


    result = Encoding.Default.GetString(TDRbuf)


    Return result
End Function
''' <summary>
''' Both fields share offset 0, so a Short written here reads back as its unsigned bits: -1 gives
''' 65535.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)>
Public Structure UnionInt16

    <System.Runtime.InteropServices.FieldOffset(0)>
    Dim IntValue As Short

    <System.Runtime.InteropServices.FieldOffset(0)>
    Dim UIntValue As UShort


End Structure

''' <summary>
''' Same overlay for 32 bits: IntValue -1 reads as UIntValue 4294967295.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)>
Public Structure UnionInt32

    <System.Runtime.InteropServices.FieldOffset(0)>
    Dim IntValue As Integer

    <System.Runtime.InteropServices.FieldOffset(0)>
    Dim UIntValue As UInteger


End Structure
End Module
