' Stand-in for System.IO.Ports.SerialPort, whose Mono version cannot open a pseudo-terminal and
' never raises DataReceived. PortName is the path of one end of a socat pty pair. A reader thread
' collects the bytes that arrive and raises DataReceived from that thread, as the real port does.
' Only the members that Form1 calls are here.
Imports System.IO
Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading

Public Class SerialPort
   Private Const O_RDWR As Integer = 2
   Private Const O_NOCTTY As Integer = &H100
   Private Const O_NONBLOCK As Integer = &H800

   Private Declare Function posix_open Lib "libc" Alias "open" (path As String, flags As Integer) As Integer
   Private Declare Function posix_read Lib "libc" Alias "read" (fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
   Private Declare Function posix_write Lib "libc" Alias "write" (fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
   Private Declare Function posix_close Lib "libc" Alias "close" (fd As Integer) As Integer

   Public Event DataReceived As SerialDataReceivedEventHandler
   Public Property PortName As String
   ''' <summary>
   ''' BaudRate, DataBits, StopBits, Parity and Handshake are only held here and never applied to
   ''' the pty, unlike the real port, which sets them on the line when it opens.
   ''' </summary>
   Public Property BaudRate As Integer = 9600
   Public Property DataBits As Integer = 8
   Public Property StopBits As StopBits = StopBits.One
   Public Property Parity As Parity = Parity.None
   Public Property Handshake As Handshake = Handshake.None

   Private fd As Integer = -1
   Private reader As Thread
   Private ReadOnly received As New List(Of Byte)

   ''' <summary>
   ''' The machine's serial devices, and the device stand-in's port named in DEVICE_STANDIN_PORT.
   ''' </summary>
   Public Shared Function GetPortNames() As String()
      Dim ports As New List(Of String)
      For Each pattern As String In {"ttyS*", "ttyUSB*", "ttyACM*"}
         ports.AddRange(Directory.GetFiles("/dev", pattern))
      Next
      Dim standIn As String = Environment.GetEnvironmentVariable("DEVICE_STANDIN_PORT")
      If Not String.IsNullOrEmpty(standIn) Then ports.Add(standIn)
      Return ports.ToArray()
   End Function

   Public ReadOnly Property IsOpen As Boolean
      Get
         Return fd >= 0
      End Get
   End Property

   Public Sub Open()
      If IsOpen Then Throw New InvalidOperationException("The port is already open.")
      If String.IsNullOrEmpty(PortName) OrElse Not File.Exists(PortName) Then
         Throw New IOException("The port '" & PortName & "' does not exist.")
      End If
      Dim handle As Integer = posix_open(PortName, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
      If handle < 0 Then Throw New IOException("The port '" & PortName & "' cannot be opened.")
      fd = handle
      reader = New Thread(AddressOf ReadLoop) With {.IsBackground = True}
      reader.Start(handle)
   End Sub

   Public Sub Close()
      If Not IsOpen Then Return
      Dim handle As Integer = fd
      fd = -1
      If Thread.CurrentThread IsNot reader Then reader.Join()
      posix_close(handle)
   End Sub

   Private Sub ReadLoop(handle As Object)
      Dim buf(255) As Byte
      Dim args = CType(Activator.CreateInstance(GetType(SerialDataReceivedEventArgs),
                                                BindingFlags.Instance Or BindingFlags.NonPublic, Nothing,
                                                New Object() {SerialData.Chars}, Nothing), SerialDataReceivedEventArgs)
      Do While fd = CInt(handle)
         Dim n As Integer = posix_read(fd, buf, New IntPtr(buf.Length)).ToInt32()
         If n > 0 Then
            SyncLock received
               received.AddRange(buf.Take(n))
            End SyncLock
            RaiseEvent DataReceived(Me, args)
         Else
            Thread.Sleep(5)
         End If
      Loop
   End Sub

   Public Sub Write(buffer() As Byte, offset As Integer, count As Integer)
      If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
      Dim data() As Byte = buffer.Skip(offset).Take(count).ToArray()
      Do While data.Length > 0
         Dim n As Integer = posix_write(fd, data, New IntPtr(data.Length)).ToInt32()
         If n <= 0 Then Throw New IOException("The write to '" & PortName & "' failed.")
         data = data.Skip(n).ToArray()
      Loop
   End Sub

   Public ReadOnly Property BytesToRead As Integer
      Get
         SyncLock received
            Return received.Count
         End SyncLock
      End Get
   End Property

   ''' <summary>
   ''' With no bytes in, this returns 0 at once, where the real port waits up to ReadTimeout and
   ''' then throws TimeoutException. Nor does it throw on a closed port, as the real one does.
   ''' </summary>
   Public Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
      SyncLock received
         Dim n As Integer = Math.Min(count, received.Count)
         received.CopyTo(0, buffer, offset, n)
         received.RemoveRange(0, n)
         Return n
      End SyncLock
   End Function

   Public Sub DiscardInBuffer()
      SyncLock received
         received.Clear()
      End SyncLock
   End Sub

   ''' <summary>
   ''' Write hands every byte to the pty before it returns, so nothing waits to be discarded.
   ''' </summary>
   Public Sub DiscardOutBuffer()
   End Sub
End Class
