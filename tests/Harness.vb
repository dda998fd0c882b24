''' <summary>
''' Starts the socat pty pair and the device stand-in once for all tests, and drives the program
''' through its default form instances as its own start does.
''' </summary>
<SetUpFixture>
Public Class Harness
   Public Shared Folder As String
   Public Shared Port As String
   Private Shared socat As Process
   Private Shared device As Process
   Private Shared ReadOnly deviceOutput As New List(Of String)

   Public Shared ReadOnly Property Template As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "templates", "x1247.json")

   <OneTimeSetUp>
   Public Sub StartStandIns()
      Folder = Path.Combine(Path.GetTempPath(), "configtoolmodbus-tests-" & Process.GetCurrentProcess().Id)
      Directory.CreateDirectory(Folder)
      Port = Path.Combine(Folder, "ttyProgram")
      Dim deviceEnd As String = Path.Combine(Folder, "ttyDevice")
      socat = Process.Start("socat", $"pty,raw,echo=0,link={Port} pty,raw,echo=0,link={deviceEnd}")
      Assert.True(WaitUntil(Function() File.Exists(deviceEnd)), "socat made no pty pair")
      Dim exe As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "DeviceStandIn.exe")
      device = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {deviceEnd}") With {
         .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
      AddHandler device.OutputDataReceived, Sub(sender, e)
                                               SyncLock deviceOutput
                                                  If e.Data IsNot Nothing Then deviceOutput.Add(e.Data)
                                               End SyncLock
                                            End Sub
      device.BeginOutputReadLine()
      Assert.True(WaitUntil(Function() DeviceLines().Any(Function(l) l.Contains("listening"))), "the device stand-in did not start")
      Environment.SetEnvironmentVariable("DEVICE_STANDIN_PORT", Port)
   End Sub

   <OneTimeTearDown>
   Public Sub StopStandIns()
      device.Kill()
      socat.Kill()
      Environment.CurrentDirectory = TestContext.CurrentContext.TestDirectory
      Directory.Delete(Folder, True)
   End Sub

   Public Shared Function DeviceLines() As List(Of String)
      SyncLock deviceOutput
         Return deviceOutput.ToList()
      End SyncLock
   End Function

   ''' <summary>
   ''' The register writes the device has printed, in order, as "register = value".
   ''' </summary>
   Public Shared Function DeviceWrites() As List(Of String)
      Return DeviceLines().Where(Function(l) l.StartsWith("write ")).Select(Function(l) l.Substring(6)).ToList()
   End Function

   ''' <summary>
   ''' Sets device registers as a user types them at the device stand-in, as "register=value".
   ''' </summary>
   Public Shared Sub DeviceSet(ParamArray settings() As String)
      For Each setting As String In settings
         device.StandardInput.WriteLine(setting)
         device.StandardInput.Flush()
         Assert.True(WaitUntil(Function() DeviceLines().Contains("set " & setting)))
      Next
   End Sub

   ''' <summary>
   ''' Runs the message loop until the condition holds, for at most the timeout.
   ''' </summary>
   Public Shared Function WaitUntil(condition As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
      Dim watch As Stopwatch = Stopwatch.StartNew()
      Do Until condition()
         If watch.ElapsedMilliseconds > timeoutMs Then Return False
         Application.DoEvents()
         Threading.Thread.Sleep(10)
      Loop
      Return True
   End Function

   ''' <summary>
   ''' An ini holding the stand-in's port, the given template and any further lines.
   ''' </summary>
   Public Shared Function Ini(Optional template As String = "", Optional more As String = "") As String
      Return $"[comms]{vbLf}port={Port}{vbLf}[device]{vbLf}configfile={template}{vbLf}{more}{vbLf}"
   End Function

   ''' <summary>
   ''' Starts the program in a fresh folder that holds the given ini, or none.
   ''' </summary>
   Public Shared Function StartProgram(ini As String) As Form1
      Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Folder, Guid.NewGuid().ToString("N"))).FullName
      If ini IsNot Nothing Then File.WriteAllText("ConfigToolModbus.ini", ini)
      Return RestartProgram()
   End Function

   ''' <summary>
   ''' Starts the program again in the present folder.
   ''' </summary>
   Public Shared Function RestartProgram() As Form1
      My.MyProject.Forms.Form1.Show()
      Return My.MyProject.Forms.Form1
   End Function

   Public Shared Sub StopProgram()
      If My.MyProject.Forms.m_Form1 IsNot Nothing Then
         My.MyProject.Forms.Form1.CloseComPort()
         My.MyProject.Forms.Form1 = Nothing
      End If
      My.MyProject.Forms.Form2 = Nothing
      comms.AbortTransactions()
   End Sub

   ''' <summary>
   ''' The lines the trace has logged from the given line on.
   ''' </summary>
   Public Shared Function TraceSince(first As Integer) As List(Of String)
      Return My.MyProject.Forms.FormTrace.ListBoxLog.Items.Cast(Of String)().Skip(first).ToList()
   End Function

   Public Shared Function TraceCount() As Integer
      Return My.MyProject.Forms.FormTrace.ListBoxLog.Items.Count
   End Function

   ''' <summary>
   ''' Answers the next modal dialog that fits, from a timer, as a user would, while the program
   ''' waits in it.
   ''' </summary>
   Public Shared Sub Answer(fits As Func(Of Form, Boolean), reply As Action(Of Form))
      Dim timer As New Timer With {.Interval = 50}
      AddHandler timer.Tick, Sub()
                                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso fits(f))
                                If dialog Is Nothing Then Exit Sub
                                timer.Dispose()
                                reply(dialog)
                             End Sub
      timer.Start()
   End Sub

   ''' <summary>
   ''' Types the path into the next file dialog and presses its Save or Open button.
   ''' </summary>
   Public Shared Sub AnswerFile(path As String)
      Answer(Function(f) f.GetType().Assembly Is GetType(Form).Assembly,
             Sub(dialog)
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
             End Sub)
   End Sub

   ''' <summary>
   ''' The editors of the shown group, in table order.
   ''' </summary>
   Public Shared Function Editors(Of T As Control)(program As Form1) As List(Of T)
      Return program.TableLayoutPanel1.Controls.OfType(Of T)().OrderBy(Function(c) CInt(c.Tag)).ToList()
   End Function
End Class
