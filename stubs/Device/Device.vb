' Stand-in for the Modbus RTU device: a slave console program on the far end of the socat pty pair.
' It answers functions 1, 2, 5 (bits) and 3, 4, 6, &H17 (registers) at its own slave address, all
' in one space of 65536 values, checks the CRC of each request, sets it on each reply, and keeps
' what is written. It does not answer other addresses or broken frames. Registers 832-835 hold its
' 8-character ID, two ASCII characters a register, low byte first; register 820 its firmware.
' Usage: DeviceStandIn.exe <pty path> [slave=N] [id=XXXXXXXX] [register=value ...]
' The same settings, one a line on standard input, change it while it runs.
Imports System.IO
Imports System.Threading

Module Device
   Private ReadOnly registers(65535) As UShort
   Private slave As Byte = 1

   Sub Main(args As String())
      If args.Length = 0 Then
         Console.WriteLine("usage: DeviceStandIn.exe <pty path> [slave=N] [id=XXXXXXXX] [register=value ...]")
         Environment.Exit(2)
      End If
      Apply("id=R1247A01")
      Apply("820=103")
      For Each setting As String In args.Skip(1)
         Apply(setting)
      Next
      Dim input As New Thread(AddressOf ReadSettings) With {.IsBackground = True}
      input.Start()

      Using port As New FileStream(args(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
         Console.WriteLine("slave " & slave & " listening on " & args(0))
         Dim buf(255) As Byte
         Dim frame As New List(Of Byte)
         Dim lastByte As DateTime = DateTime.Now
         Do
            Dim n As Integer = port.Read(buf, 0, buf.Length)
            If n <= 0 Then Exit Do
            ' A silence between bytes starts a new frame, as on an RTU line.
            If (DateTime.Now - lastByte).TotalMilliseconds > 50 Then frame.Clear()
            lastByte = DateTime.Now
            frame.AddRange(buf.Take(n))
            Dim length As Integer = RequestLength(frame)
            If length > 0 AndAlso frame.Count >= length Then
               Dim reply() As Byte = Answer(frame.Take(length).ToArray())
               frame.Clear()
               If reply IsNot Nothing Then
                  port.Write(reply, 0, reply.Length)
                  port.Flush()
                  Console.WriteLine("Tx " & Hex(reply))
               End If
            End If
         Loop
      End Using
   End Sub

   Private Sub ReadSettings()
      Do
         Dim line As String = Console.ReadLine()
         If line Is Nothing Then Exit Do
         If line.Trim() <> "" Then Apply(line.Trim())
      Loop
   End Sub

   ''' <summary>
   ''' slave=N sets the slave address, id=XXXXXXXX the ID registers, and register=value one value.
   ''' </summary>
   Private Sub Apply(setting As String)
      Dim parts() As String = setting.Split("="c)
      Try
         Select Case parts(0).ToLower()
            Case "slave"
               slave = CByte(parts(1))
            Case "id"
               For k As Integer = 0 To 3
                  registers(832 + k) = CUShort(AscW(parts(1)(2 * k)) + AscW(parts(1)(2 * k + 1)) * 256)
               Next
            Case Else
               registers(CInt(parts(0))) = CUShort(CInt(parts(1)) And &HFFFF)
         End Select
         Console.WriteLine("set " & setting)
      Catch ex As Exception
         Console.WriteLine("not a setting: " & setting)
      End Try
   End Sub

   ''' <summary>
   ''' The request length its function code gives, or 0 while too few bytes are in to tell.
   ''' </summary>
   Private Function RequestLength(frame As List(Of Byte)) As Integer
      If frame.Count < 2 Then Return 0
      Select Case frame(1)
         Case 1 To 6
            Return 8
         Case &H17
            Return If(frame.Count < 11, 0, 11 + frame(10) + 2)
         Case Else
            Return frame.Count
      End Select
   End Function

   Private Function Hex(bytes As IEnumerable(Of Byte)) As String
      Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
   End Function

   Function Crc16(bytes As IList(Of Byte), count As Integer) As UShort
      Dim crc As Integer = &HFFFF
      For i As Integer = 0 To count - 1
         crc = crc Xor bytes(i)
         For bit As Integer = 1 To 8
            crc = If((crc And 1) <> 0, (crc >> 1) Xor &HA001, crc >> 1)
         Next
      Next
      Return CUShort(crc)
   End Function

   ''' <summary>
   ''' The reply to one request, CRC included, or Nothing where the device stays silent.
   ''' </summary>
   Function Answer(request() As Byte) As Byte()
      Console.WriteLine("Rx " & Hex(request))
      Dim n As Integer = request.Length
      If Crc16(request, n - 2) <> request(n - 2) + request(n - 1) * 256 Then
         Console.WriteLine("bad CRC, no reply")
         Return Nothing
      End If
      If request(0) <> slave Then
         Console.WriteLine("for slave " & request(0) & ", no reply")
         Return Nothing
      End If
      Dim start As Integer = request(2) * 256 + request(3)
      Dim quantity As Integer = request(4) * 256 + request(5)
      Dim reply As New List(Of Byte) From {request(0), request(1)}
      Try
         Select Case request(1)
            Case 1, 2
               reply.Add(CByte((quantity + 7) \ 8))
               For i As Integer = 0 To quantity - 1 Step 8
                  Dim bits As Integer = 0
                  For b As Integer = 0 To Math.Min(7, quantity - 1 - i)
                     If registers(start + i + b) <> 0 Then bits = bits Or (1 << b)
                  Next
                  reply.Add(CByte(bits))
               Next
            Case 3, 4
               reply.Add(CByte(quantity * 2))
               reply.AddRange(ReadRegisters(start, quantity))
            Case 5
               Store(start, If(request(4) = &HFF, 1, 0))
               reply.AddRange(request.Skip(2).Take(4))
            Case 6
               Store(start, quantity)
               reply.AddRange(request.Skip(2).Take(4))
            Case &H17
               ' The write goes first, then the read, so a read of the written register sees it.
               Dim writeStart As Integer = request(6) * 256 + request(7)
               For i As Integer = 0 To request(8) * 256 + request(9) - 1
                  Store(writeStart + i, request(11 + 2 * i) * 256 + request(12 + 2 * i))
               Next
               reply.Add(CByte(quantity * 2))
               reply.AddRange(ReadRegisters(start, quantity))
            Case Else
               Console.WriteLine("function " & request(1) & " not supported, no reply")
               Return Nothing
         End Select
      Catch ex As Exception
         Console.WriteLine("request out of range, no reply")
         Return Nothing
      End Try
      Dim crc As UShort = Crc16(reply, reply.Count)
      reply.Add(CByte(crc And &HFF))
      reply.Add(CByte(crc >> 8))
      Return reply.ToArray()
   End Function

   Private Function ReadRegisters(start As Integer, quantity As Integer) As IEnumerable(Of Byte)
      Dim data As New List(Of Byte)
      For i As Integer = 0 To quantity - 1
         data.Add(CByte(registers(start + i) >> 8))
         data.Add(CByte(registers(start + i) And &HFF))
      Next
      Return data
   End Function

   Private Sub Store(address As Integer, value As Integer)
      registers(address) = CUShort(value)
      Console.WriteLine("write " & address & " = " & value)
   End Sub
End Module
