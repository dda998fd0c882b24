' Drives a Modbus device configuration window. A JSON template describes groups of register
' points, and the form turns each point into a row of address, name and control, queues register
' reads and writes through the comms module, and shows the results. Serial settings and the last
' template path live in ConfigToolModbus.ini, which is read at load and rewritten whenever they
' change. Each register batch follows the same order: fill comms.transaction_queue with request
' strings ending in an empty entry, set noof_transactions and current_transaction, then call
' Start_transcations; the code treats noof_transactions = -1 as idle. TimerPoll re-sends PollList
' while idle, Build_Tab refreshes the visible controls from params, and TimerSettle and
' TimerConnect defer writes and device identification to timer ticks.
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports Newtonsoft.Json
Imports ConfigToolModbus.comms
Imports System.Math


Public Class Form1
   ''' <summary>
   ''' Created once in Form1_Load and reused. OpenComPort reconfigures and reopens it, and wires its
   ''' DataReceived event by hand with AddHandler rather than through a Handles clause.
   ''' </summary>
   Public WithEvents DeviceSerialPort As SerialPort
   ''' <summary>
   ''' strPort holds the port name last chosen or read from the ini. DeviceType is "X" plus four ID
   ''' characters set by TimerConnect, is cleared when the slave address changes, and is what
   ''' DownloadConfig checks templates against.
   ''' </summary>
   Public strPort, strBaud, strParity, strStopbits, DeviceType As String
   Dim ini As New IniFile
   Public TxTimeout As Integer
   ''' <summary>
   ''' The deserialized template. Load_json_config replaces it, and every point lookup goes through
   ''' Group(json_Group).Point(index).
   ''' </summary>
   Public gui_template As JsonRootobject
   ''' <summary>
   ''' json_Group and the point range describe the page currently shown and are set by
   ''' TreeView1_AfterSelect. The control Tags hold point indexes within json_Group, so json_Group
   ''' must not change while those controls exist.
   ''' </summary>
   Public json_Group As Integer
   Public json_firstpoint As Integer
   Public json_lastpoint As Integer
   ''' <summary>
   ''' True while Build_Device_Tab pushes device values into the controls, so the ValueChanged and
   ''' SelectedIndexChanged events raised by that code are not taken as user edits. It starts True
   ''' and is first cleared by the first refresh.
   ''' </summary>
   Dim IgnoreValueChange As Boolean = True
   ''' <summary>
   ''' Keeps the baud, parity and stop-bit combo handlers from reopening the port while Form1_Load
   ''' sets their saved indexes.
   ''' </summary>
   Dim bStartup As Boolean = True
   ''' <summary>
   ''' ParamControl is the control whose value TimerSettle will write. LastParamControl is the
   ''' up-down control left after an edit, and Build_Device_Tab resets its border to black on the
   ''' next refresh.
   ''' </summary>
   Dim ParamControl As Control = Nothing
   Dim LastParamControl As Control = Nothing
   ''' <summary>
   ''' Cleared when an editable control is entered and set by a key press or a value change. Leave
   ''' schedules a write only when it is set.
   ''' </summary>
   Dim bControlChanged As Boolean = False
   ''' <summary>
   ''' Log tab statistics: running minimum, maximum, out-of-limit count, sample count and the x
   ''' counter.
   ''' </summary>
   Dim log_min, log_max, logerrcount, logcount, plotx As Integer
   ''' <summary>
   ''' Register read requests that TimerPoll re-sends each time the comms batch goes idle.
   ''' TreeView1_AfterSelect fills it with the reads for the shown page, and the log tab replaces it
   ''' with a single read.
   ''' </summary>
   Dim PollList As New List(Of String)
   Dim bPoll_Once As Boolean = False
   Public poll_idx As Integer
   Public userlevel As String
   ''' <summary>
   ''' Register sampled by the log tab. Button19 overwrites it from NumericUpDown3.
   ''' </summary>
   Public logparam As Integer = &H190
   ''' <summary>
   ''' One log sample. Build_log_Tab fills x and y1.
   ''' </summary>
   Public Structure DataPointType
      Public x As Integer
      Public y1 As Integer
      Public y2 As Integer
      Public y3 As Integer
   End Structure
   ''' <summary>
   ''' Rolling sample history for Chart2, which Build_log_Tab trims to at most 501 entries.
   ''' </summary>
   Private LogDataList As New List(Of DataPointType)
   ''' <summary>
   ''' TimerConnect state: 0 queues the identity reads, 1 waits for them to finish, and -1 means
   ''' idle.
   ''' </summary>
   Dim connectState As Integer = -1
   ''' <summary>
   ''' Startup order matters here. The ini supplies the user level and the serial settings, the port
   ''' list is discovered and matched, the port is opened, comms is initialised, and only then is
   ''' the saved template loaded. bStartup is cleared last.
   ''' </summary>
   Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim tempStr As String
      ' A missing ini is created empty first, so Load always has a file to read.
      If Not System.IO.File.Exists("ConfigToolModbus.ini") Then
         ini.Save("ConfigToolModbus.ini")
      End If

      ini.Load("ConfigToolModbus.ini", False)
      userlevel = ini.GetKeyValue("system", "user")
      ' Only "AccessLevelMaster" reveals the development tools menu. Any other value, including an
      ' empty one, removes the log tab for this session.
      Select Case userlevel
         Case "AccessLevelMaster"
            DevelopmentToolsToolStripMenuItem.Visible = True
         Case Else
            Me.TabControl1.TabPages.Remove(Me.TabLog)
      End Select

      strPort = ini.GetKeyValue("comms", "port")
      tempStr = ini.GetKeyValue("comms", "baud")
      ' An empty value is treated as never saved: index 0 is stored and selected. Any other value
      ' goes through Val, so the stored text is a combo index, not a baud rate.
      If tempStr = "" Then
         ini.SetKeyValue("comms", "baud", "0")
         ComboBoxBaud.SelectedIndex = 0 '9600
      Else
         ComboBoxBaud.SelectedIndex = Val(tempStr)
      End If
      tempStr = ini.GetKeyValue("comms", "parity")
      If tempStr = "" Then
         ini.SetKeyValue("comms", "parity", "0")
         ComboBoxParity.SelectedIndex = 0
      Else
         ComboBoxParity.SelectedIndex = Val(tempStr)
      End If
      tempStr = ini.GetKeyValue("comms", "stopbits")
      If tempStr = "" Then
         ini.SetKeyValue("comms", "stopbits", "0")
         ComboBoxStopbits.SelectedIndex = 0
      Else
         ComboBoxStopbits.SelectedIndex = Val(tempStr)
      End If

      DeviceSerialPort = New SerialPort
      ' The port list is refilled from the system, and the saved name is then matched against it.
      ' Selecting the match raises ComboPortList_SelectedIndexChanged, which bStartup does not
      ' gate, so CommSettingsChanged already opens the port and saves the ini before OpenComPort
      ' runs below. If the saved port is absent, nothing is selected and the open error is only
      ' logged.
      DiscoverPorts(ComboPortList, DeviceSerialPort)

      For i As Integer = 0 To ComboPortList.Items.Count - 1
         If ComboPortList.Items(i) = strPort Then
            ComboPortList.SelectedIndex = i
            Exit For
         End If
      Next i
      OpenComPort()


      comms.Init()

      ' Load_json_config seeds params from the template's stored values. An empty configfile key
      ' loads nothing and leaves the tree empty.
      Load_json_config(ini.GetKeyValue("device", "configfile"))
      ' Writes back any defaults filled in above.
      ini.Save("ConfigToolModbus.ini")
      bStartup = False
   End Sub

   Private Sub DiscoverPorts(ByRef combo As ComboBox, ByRef mscomport As SerialPort)
      combo.Items.Clear()
      Try
         Dim ports As Array = SerialPort.GetPortNames
         ' UBound of an empty array is -1, so a machine with no ports leaves the list empty. Any
         ' enumeration error is swallowed.
         For io As Integer = 0 To UBound(ports) ' insert available comports from system to combobox
            combo.Items.Add(ports(io))
         Next
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Handler attached in OpenComPort; SerialPort raises DataReceived on a worker thread, not the
   ''' UI thread. It reads every byte available at that moment, converts them with Encoding.Default
   ''' (the encoding SendMessage also uses to build its bytes) and passes the text to HandleRx.
   ''' comms.bRxInProgress makes an event that arrives while another is being handled return without
   ''' reading.
   ''' </summary>
   Sub Device_Receive_Data(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)
      Try
         If comms.bRxInProgress = False Then
            ' A throw before the flag is reset clears it in the Catch.
            comms.bRxInProgress = True
            Dim byteCount As Integer
            ' BytesToRead is sampled once, and the buffer is sized to that count.
            byteCount = DeviceSerialPort.BytesToRead()
            Dim rcvBuf() As Byte
            ReDim rcvBuf(byteCount - 1)
            byteCount = DeviceSerialPort.Read(rcvBuf, 0, byteCount)
            HandleRx(System.Text.Encoding.Default.GetString(rcvBuf))
            comms.bRxInProgress = False
         End If
      Catch ex As Exception
         comms.bRxInProgress = False
      End Try
   End Sub

   ''' <summary>
   ''' Sends text to the trace window at level -1, which this form uses for port events and errors.
   ''' Tx frames go at level 0.
   ''' </summary>
   Sub AddToLog(ByVal str As String)
      FormTrace.Addlog(str, -1)
   End Sub

   ''' <summary>
   ''' Applies strPort and the three combo indexes to the port and reopens it. Baud index 0 to 5
   ''' maps to 9600 through 115200; an index outside those cases, such as -1, keeps the previous
   ''' rate. Data bits are fixed at 8 and handshaking is off. Any failure, such as a missing or busy
   ''' port, is only logged.
   ''' </summary>
   Public Sub OpenComPort()
      Try
         If DeviceSerialPort.IsOpen Then
            DeviceSerialPort.Close()
         End If
         DeviceSerialPort.PortName = strPort
         Select Case ComboBoxBaud.SelectedIndex
            Case 0
               DeviceSerialPort.BaudRate = 9600
            Case 1
               DeviceSerialPort.BaudRate = 19200
            Case 2
               DeviceSerialPort.BaudRate = 38400
            Case 3
               DeviceSerialPort.BaudRate = 57600
            Case 4
               DeviceSerialPort.BaudRate = 76800
            Case 5
               DeviceSerialPort.BaudRate = 115200
         End Select

         DeviceSerialPort.DataBits = 8
         Select Case ComboBoxStopbits.SelectedIndex
            Case 0
               DeviceSerialPort.StopBits = StopBits.One
            Case 1
               DeviceSerialPort.StopBits = StopBits.Two
         End Select
         Select Case ComboBoxParity.SelectedIndex
            Case 0
               DeviceSerialPort.Parity = Parity.None
            Case 1
               DeviceSerialPort.Parity = Parity.Even
            Case 2
               DeviceSerialPort.Parity = Parity.Odd
         End Select

         DeviceSerialPort.Handshake = Handshake.None
         ' Removing the handler before adding it keeps exactly one subscription however often the
         ' port is reopened. RemoveHandler on a delegate that is not subscribed does nothing.
         RemoveHandler DeviceSerialPort.DataReceived, AddressOf Device_Receive_Data
         AddHandler DeviceSerialPort.DataReceived, AddressOf Device_Receive_Data
         DeviceSerialPort.Open()
         Do Until DeviceSerialPort.IsOpen = True
         Loop
         ' Cleared so that a flag left set while an earlier port was open cannot block receiving
         ' on the new one.
         comms.bRxInProgress = False
         AddToLog("[" & strPort & " Opened]")
      Catch ex As Exception
         AddToLog("OpenComPort: " & ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Detaches the receive handler first, so no receive event runs against a closing port, then
   ''' discards both buffers and closes. When the port is Nothing or already closed, nothing else
   ''' happens.
   ''' </summary>
   Public Sub CloseComPort()
      Try
         If DeviceSerialPort IsNot Nothing Then
            RemoveHandler DeviceSerialPort.DataReceived, AddressOf Device_Receive_Data
            If DeviceSerialPort.IsOpen = True Then
               DeviceSerialPort.DiscardInBuffer()
               DeviceSerialPort.DiscardOutBuffer()
               DeviceSerialPort.Close()
               Do Until DeviceSerialPort.IsOpen = False
               Loop
               AddToLog("[" & strPort & " Closed]")
            End If
         End If
      Catch ex As Exception
         AddToLog("CloseComPort: " & ex.Message)
      End Try
   End Sub
   ''' <summary>
   ''' Writes one request frame. It sends only while Online or Form2's CheckBox1 is ticked;
   ''' otherwise MsgTimeout is zeroed and nothing is written. A closed port is reopened first, and
   ''' if it still will not open, the frame is dropped without a message.
   ''' </summary>
   Public Sub SendMessage(str As String)
      Try
         If CheckBoxOnline.Checked Or Form2.CheckBox1.Checked Then
            If Not DeviceSerialPort.IsOpen Then
               OpenComPort()
            End If
            If DeviceSerialPort.IsOpen Then
               ' The request string becomes bytes through Encoding.Default and is kept in
               ' modbusTxBuf. The trace line lists each byte as hex, separated by spaces.
               modbusTxBuf = Encoding.Default.GetBytes(str)
               Dim hdr As String = ""
               For idx As Long = 0 To modbusTxBuf.Length - 1
                  hdr = hdr & GetHexStr(modbusTxBuf(idx), 0) & " "
               Next
               FormTrace.Addlog("[Tx] " & hdr, 0)
               ' MsgTimeout counts Timer1 ticks, so the reply window is eight ticks from now.
               ' rxbuf is emptied before the write so the reply is collected from scratch.
               MsgTimeout = 8
               rxbuf = ""
               DeviceSerialPort.Write(modbusTxBuf, 0, modbusTxBuf.Length)
            End If
         Else
            MsgTimeout = 0
         End If
      Catch ex As Exception
         AddToLog("[Tx] " & ex.Message)
      End Try
   End Sub
   ''' <summary>
   ''' Drives the comms layer. Each tick ages MsgTimeout by one, stopping at zero, and then lets
   ''' Process_Message act on the received data or on the timeout.
   ''' </summary>
   Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
      If MsgTimeout > 0 Then MsgTimeout -= 1
      Process_Message()
   End Sub
   ''' <summary>
   ''' Parses a template, rebuilds TreeView1 and seeds params. Top-level nodes are groups. A point
   ''' whose name starts with "#sh#" becomes a child node with the prefix removed and Tag i*100 + j,
   ''' so group 2, point 7 gives 207. Other points of type SetEnum or SetValue copy their
   ''' presentValue into params at their address. Any exception, including a missing file, is
   ''' swallowed, which can leave the tree partly built.
   ''' </summary>
   Private Sub Load_json_config(filename As String)
      Dim str As String
      Try
         If filename <> "" Then
            str = My.Computer.FileSystem.ReadAllText(filename)
            gui_template = JsonConvert.DeserializeObject(Of JsonRootobject)(str)
            LabelJsconVersion.Text = "JSON:" + gui_template.name
            ' number at end of json template name is the minimum fw version that the template will work with
            If CheckBoxOnline.Checked AndAlso IsNumeric(Strings.Right(gui_template.name, 3)) Then
               ' A name that does not end in a number is not checked. Register 820 is the firmware
               ' version shown after " V" on the product label.
               Dim ver As Integer = Strings.Right(gui_template.name, 3)
               ' Example: for a name ending in 105, the warning shows when the device reports 106
               ' or higher. params(820) holds whatever was last read, and the check runs only
               ' while online.
               If params(820) > ver Then
                  MessageBox.Show("Json Template used is for an older version of product firmware. Check online for the latest templates.",
                                  "Template Warning",
                                  MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

               End If
            End If
            TreeView1.Nodes.Clear()
            For i As Integer = 0 To gui_template.Group.Count - 1
               TreeView1.Nodes.Add(gui_template.Group(i).name)
               ' SubCount counts the child nodes added so far to group i, so the Tag goes on the
               ' node that was just added.
               Dim SubCount As Integer = 0
               For j As Integer = 0 To (gui_template.Group(i).Point.Count - 1)
                  str = gui_template.Group(i).Point(j).name
                  If Strings.Left(str, 4) = "#sh#" Then
                     TreeView1.Nodes(i).Nodes.Add(Strings.Right(str, str.Length - 4))
                     ' TreeView1_AfterSelect decodes this Tag correctly only while j stays below
                     ' 100.
                     TreeView1.Nodes(i).Nodes(SubCount).Tag = (i * 100) + j
                     SubCount += 1
                  Else
                     Select Case gui_template.Group(i).Point(j).Type
                        Case "SetEnum", "SetValue" 'Config topic
                           ' Seeding params lets Build_Device_Tab show the template's stored
                           ' values, because it reads params by address.
                           params(gui_template.Group(i).Point(j).Address.index) = Decode_Uint32(gui_template.Group(i).Point(j).presentValue)
                     End Select
                  End If
               Next
            Next i
         End If
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Stops polling, asks for a template, loads it and records its path in the ini for the next
   ''' start. FileName is blanked before the dialog opens, so a cancelled dialog changes nothing.
   ''' </summary>
   Private Sub LoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Stop_Polling()
      OpenFileDialog1.Title = "Load User Interface Template file"
      OpenFileDialog1.Filter = "Json file{*.json)|*.json"
      OpenFileDialog1.FileName = ""
      OpenFileDialog1.ShowDialog()
      If OpenFileDialog1.FileName <> "" Then
         Load_json_config(OpenFileDialog1.FileName)
         ini.SetKeyValue("device", "configfile", OpenFileDialog1.FileName)
         ini.Save("ConfigToolModbus.ini")
      End If
   End Sub

   ''' <summary>
   ''' Rebuilds the parameter table for the selected node and starts polling its registers. A group
   ''' node shows points from 0 up to its first "#sh#" point. A subheading node shows the points
   ''' after its own marker, up to the next marker or the end of the group. Each row gets the
   ''' address in column 0, the name in column 1 and an input or display control in column 2, whose
   ''' Tag is the point index. A read of that address is queued for polling.
   ''' </summary>
   Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
      Try
         TreeView1.SelectedNode.BackColor = SystemColors.Highlight
         TreeView1.SelectedNode.ForeColor = SystemColors.HighlightText

         'pick up transactions already initiated and wait for them to complete
         Dim str As String
         Dim str1 As String
         Dim count As Integer = 0
         ' The old poll requests are dropped, and WaitForTransactions is called before the old
         ' controls are cleared.
         PollList.Clear()
         WaitForTransactions()
         ' The panel is hidden while rows are added and shown again at the end, even after an
         ' error.
         TableLayoutPanel1.Visible = False

         TableLayoutPanel1.AutoSize = True
         TableLayoutPanel1.ColumnCount = 3
         TableLayoutPanel1.RowCount = 1
         TableLayoutPanel1.Controls.Clear()
         TableLayoutPanel1.AutoScroll = False
         If TreeView1.SelectedNode.Level = 1 Then
            ' Example: Tag 207 gives json_Group 2 and json_firstpoint 8, the point after the
            ' marker itself.
            json_Group = Truncate(TreeView1.SelectedNode.Tag / 100)
            json_firstpoint = (TreeView1.SelectedNode.Tag - (json_Group * 100)) + 1
            json_lastpoint = gui_template.Group(json_Group).Point.Count - 1
         Else
            json_Group = TreeView1.SelectedNode.Index
            json_firstpoint = 0
            json_lastpoint = gui_template.Group(json_Group).Point.Count - 1
         End If
         ' The loop stops at the next "#sh#" point, so a page never runs into the points of the
         ' following subsection.
         For i As Integer = json_firstpoint To json_lastpoint
            str = gui_template.Group(json_Group).Point(i).name
            'test for end of pcb/setup subgroup
            If (Strings.Left(str, 4) = "#sh#") Then
               json_lastpoint -= 1
               Exit For
            End If

            ' Add puts the new control last in Controls, which is how the following line fetches
            ' it back.
            TableLayoutPanel1.Controls.Add(New Label, 1, TableLayoutPanel1.RowCount - 1)
            Dim point_name As Control = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
            point_name.Text = str
            point_name.AutoSize = True
            point_name.Anchor = AnchorStyles.Right

            TableLayoutPanel1.Controls.Add(New Label, 0, TableLayoutPanel1.RowCount - 1)
            Dim point_addr As Control = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
            point_addr.Text = gui_template.Group(json_Group).Point(i).Address.index
            point_addr.Enabled = False
            point_addr.AutoSize = True
            point_addr.Anchor = AnchorStyles.Right

            Select Case gui_template.Group(json_Group).Point(i).Type
               Case "ShowEnum"
                  TableLayoutPanel1.Controls.Add(New CustomCombo, 2, TableLayoutPanel1.RowCount - 1)
                  Dim Ctrl As CustomCombo = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
                  Dim w As Integer = 0
                  Dim Maxw As Integer = 0
                  ' Items read "index:  text". Build_Device_Tab selects by register value minus
                  ' Calculate.min, so item j stands for value j + min. The combo is widened to the
                  ' widest measured item.
                  For j As Integer = 0 To (gui_template.Group(json_Group).Point(i)._Enum.Count - 1)
                     str = j & ":  " & gui_template.Group(json_Group).Point(i)._Enum(j)
                     Ctrl.Items.Add(str)
                     Dim s As New Size
                     s = TextRenderer.MeasureText(str, Ctrl.Font)
                     w = s.Width
                     If w > Maxw Then Maxw = w
                  Next
                  If Maxw > Ctrl.Width Then Ctrl.Width = Maxw
                  ' ShowEnum is read-only: the combo is disabled and has no handlers, so only a
                  ' refresh changes it.
                  Ctrl.Enabled = False
                  Ctrl.Tag = i
                  Ctrl.Anchor = AnchorStyles.Left
                  Ctrl.DropDownStyle = ComboBoxStyle.DropDownList
               Case "SetEnum"
                  TableLayoutPanel1.Controls.Add(New CustomCombo, 2, TableLayoutPanel1.RowCount - 1)
                  Dim Ctrl As CustomCombo = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
                  Dim w As Integer = 0
                  Dim Maxw As Integer = 0
                  For j As Integer = 0 To (gui_template.Group(json_Group).Point(i)._Enum.Count - 1)
                     str = j & ":  " & gui_template.Group(json_Group).Point(i)._Enum(j)
                     Ctrl.Items.Add(str)
                     Dim s As New Size
                     s = TextRenderer.MeasureText(str, Ctrl.Font)
                     w = s.Width
                     If w > Maxw Then Maxw = w
                  Next
                  If Maxw > Ctrl.Width Then Ctrl.Width = Maxw
                  Ctrl.Tag = i
                  Ctrl.Anchor = AnchorStyles.Left
                  Ctrl.DropDownStyle = ComboBoxStyle.DropDownList
                  ' These handlers form the edit cycle. Enter stops polling, a selection change
                  ' marks an edit, Return or Leave schedules TimerSettle, and Escape restarts
                  ' polling.
                  AddHandler Ctrl.SelectedIndexChanged, AddressOf Enumeration_SelectionChanged
                  AddHandler Ctrl.Enter, AddressOf Enumeration_Entered
                  AddHandler Ctrl.Leave, AddressOf Enumeration_Left
                  AddHandler Ctrl.KeyUp, AddressOf Enumeration_Keyup
               Case "ShowValue"
                  TableLayoutPanel1.Controls.Add(New CustomTextBox With {.Text = ""}, 2, TableLayoutPanel1.RowCount - 1)
                  Dim Ctrl As CustomTextBox = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
                  Ctrl.Enabled = False
                  Ctrl.Tag = i
                  Ctrl.BorderStyleCustom = CustomTextBox.CustomBorderStyles.CustomColor
                  Ctrl.Anchor = AnchorStyles.Left

               Case "SetValue"
                  TableLayoutPanel1.Controls.Add(New CustomUpDown With {.Value = 0}, 2, TableLayoutPanel1.RowCount - 1)
                  Dim Ctrl As CustomUpDown = TableLayoutPanel1.Controls.Item(TableLayoutPanel1.Controls.Count - 1)
                  ' Scaling "10" means the register holds tenths, so one decimal place is shown.
                  ' The template's min and max bound what can be entered.
                  If gui_template.Group(json_Group).Point(i).Calculate.scaling = "10" Then
                     Ctrl.DecimalPlaces = 1
                  Else
                     Ctrl.DecimalPlaces = 0
                  End If
                  Ctrl.Minimum = Val(gui_template.Group(json_Group).Point(i).Calculate.min)
                  Ctrl.Maximum = Val(gui_template.Group(json_Group).Point(i).Calculate.max)
                  Ctrl.Tag = i
                  Ctrl.Anchor = AnchorStyles.Left
                  AddHandler Ctrl.Enter, AddressOf UpDownValue_Entered
                  AddHandler Ctrl.ValueChanged, AddressOf UpDownValue_Changed
                  AddHandler Ctrl.KeyUp, AddressOf UpDownValue_Keyup
                  AddHandler Ctrl.Leave, AddressOf UpDownValue_Leave
            End Select
            TableLayoutPanel1.RowCount += 1
            ' The same request goes into PollList, which TimerPoll queues again each time comms is
            ' idle.
            str1 = Read_Register(gui_template.Group(json_Group).Point(i).Address.index)
            transaction_queue(count) = str1
            'store message for polling
            PollList.Add(str1)
            count += 1
         Next i
         ' Polling starts only if the page has at least one point. An empty page leaves TimerPoll
         ' off.
         If count > 0 Then Start_Polling()
         TableLayoutPanel1.AutoScroll = True
      Catch ex As Exception
      End Try
      TableLayoutPanel1.Visible = True
   End Sub

   ''' <summary>
   ''' Copies params into the controls of the shown page and then decides whether polling continues.
   ''' The copy happens only while TimerPoll is on, and polling stops afterwards. Each page is
   ''' therefore read once per selection, unless json_Group is 0, which keeps polling, or bPoll_Once
   ''' asks for one more round and is cleared. Each control's Tag gives its point, and the point's
   ''' address picks the params entry.
   ''' </summary>
   Public Sub Build_Device_Tab()
      Try
         If TypeOf (LastParamControl) Is CustomUpDown Then CType(LastParamControl, CustomUpDown).BorderColor = Color.Black
         If TimerPoll.Enabled Then
            Dim d As UnionInt32
            Dim u16 As UnionInt16
            IgnoreValueChange = True
            For Each c As Control In TableLayoutPanel1.Controls
               Try
                  If TypeOf (c) IsNot Label Then
                     Dim idx As Integer = c.Tag
                     ' Values are converted by format. S16 takes the value through
                     ' Convert.ToUInt16, which throws above 65535, and the per-control Try then
                     ' skips that control. S32 is read through IntValue, and any other format
                     ' through UIntValue. With scaling "10" the number is divided by ten, so 235
                     ' shows as 23.5.
                     d.UIntValue = params(gui_template.Group(json_Group).Point(idx).Address.index)
                     If TypeOf (c) Is CustomCombo Then
                        ' Example: with Calculate.min 1, register value 3 selects item 2. A value
                        ' outside the item list throws, and that combo keeps its old selection.
                        CType(c, CustomCombo).SelectedIndex = d.UIntValue - Val(gui_template.Group(json_Group).Point(idx).Calculate.min)
                     ElseIf TypeOf (c) Is CustomUpDown Then
                        ' Setting Value outside the control's Minimum..Maximum throws, which
                        ' leaves that control unchanged.
                        With CType(c, CustomUpDown)
                           Select Case gui_template.Group(json_Group).Point(idx).Address.format
                              Case "S16"
                                 u16.UIntValue = Convert.ToUInt16(d.UIntValue)
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Value = u16.IntValue / 10
                                 Else
                                    .Value = u16.IntValue
                                 End If
                              Case "S32"
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Value = d.IntValue / 10
                                 Else
                                    .Value = d.IntValue
                                 End If
                              Case Else
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Value = d.UIntValue / 10
                                 Else
                                    .Value = d.UIntValue
                                 End If
                           End Select
                        End With
                     ElseIf TypeOf (c) Is CustomTextBox Then
                        With CType(c, CustomTextBox)
                           Select Case gui_template.Group(json_Group).Point(idx).Address.format
                              Case "S16"
                                 u16.UIntValue = Convert.ToUInt16(d.UIntValue)
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Text = u16.IntValue / 10
                                 Else
                                    .Text = u16.IntValue
                                 End If
                              Case "S32"
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Text = d.IntValue / 10
                                 Else
                                    .Text = d.IntValue
                                 End If
                              Case Else
                                 If gui_template.Group(json_Group).Point(idx).Calculate.scaling = "10" Then
                                    .Text = d.UIntValue / 10
                                 Else
                                    .Text = d.UIntValue
                                 End If
                           End Select
                        End With
                     End If
                  End If
               Catch ex As Exception
               End Try
            Next
            ' User edits are recognised again only once the whole copy has finished.
            IgnoreValueChange = False
            Stop_Polling()
         End If
         If json_Group = 0 Then
            Start_Polling()
         ElseIf bPoll_Once = True Then
            bPoll_Once = False
            Start_Polling()
         End If
      Catch ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Marks a user edit with a red border. Changes made during a refresh are ignored.
   ''' </summary>
   Private Sub UpDownValue_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
      If IgnoreValueChange = False Then
         bControlChanged = True
         Dim c As Control = sender
         CType(c, CustomUpDown).BorderColor = Color.Red
      End If
   End Sub

   ''' <summary>
   ''' Entering an editable control stops polling, so a refresh cannot overwrite what the user
   ''' types. The change flag starts clear for this visit.
   ''' </summary>
   Private Sub UpDownValue_Entered(ByVal sender As Object, ByVal e As System.EventArgs)
      Stop_Polling()
      bControlChanged = False
   End Sub

   ''' <summary>
   ''' Only a changed control schedules a write, one second later through TimerSettle. Restarting
   ''' the timer means a later Leave or Return replaces the pending control instead of adding a
   ''' second write. Leaving an unchanged control clears LastParamControl.
   ''' </summary>
   Private Sub UpDownValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim c As CustomUpDown = sender
      If bControlChanged Then
         TimerSettle.Stop()
         TimerSettle.Interval = 1000
         TimerSettle.Start()
         ParamControl = sender
         LastParamControl = sender
         c.BorderColor = Color.Black
      Else
         LastParamControl = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Return schedules the write and turns the border blue. Tab does nothing here, so leaving the
   ''' control is handled by Leave. Escape moves focus to LabelFocus, restarts polling and repaints
   ''' the page from params. Any other key, arrows included, counts as an edit.
   ''' </summary>
   Private Sub UpDownValue_Keyup(sender As Object, e As KeyEventArgs)
      Dim c As CustomUpDown = sender
      Select Case e.KeyCode
         Case Keys.Return
            TimerSettle.Stop()
            TimerSettle.Interval = 1000
            TimerSettle.Start()
            ParamControl = sender
            c.BorderColor = Color.Blue
         Case Keys.Tab
         Case Keys.Escape
            LabelFocus.Focus()
            Start_Polling()
            Build_Device_Tab()
         Case Else
            bControlChanged = True
            c.BorderColor = Color.Red
      End Select

   End Sub

   ''' <summary>
   ''' Marks a user selection with a red border. Selections made during a refresh are ignored.
   ''' </summary>
   Private Sub Enumeration_SelectionChanged(sender As Object, e As EventArgs)
      If IgnoreValueChange = False Then
         Dim c As CustomCombo = sender
         c.BorderColor = Color.Red
         bControlChanged = True
      End If
   End Sub

   Private Sub Enumeration_DropDownClosed(sender As Object, e As EventArgs)
   End Sub

   ''' <summary>
   ''' Entering a combo stops polling and clears the change flag, as for the up-down controls.
   ''' </summary>
   Private Sub Enumeration_Entered(sender As Object, e As EventArgs)
      Stop_Polling()
      bControlChanged = False
   End Sub

   ''' <summary>
   ''' A combo schedules its write after 10 ms, where the up-down controls wait 1000 ms. The border
   ''' turns blue until the next refresh.
   ''' </summary>
   Private Sub Enumeration_Keyup(sender As Object, e As KeyEventArgs)
      If e.KeyCode = Keys.Return Then
         TimerSettle.Stop()
         TimerSettle.Interval = 10
         TimerSettle.Start()
         CType(sender, CustomCombo).BorderColor = Color.Blue
         ParamControl = sender
      ElseIf e.KeyCode = Keys.Escape Then
         LabelFocus.Focus()
         Start_Polling()
         Build_Device_Tab()
      End If
   End Sub

   ''' <summary>
   ''' Unlike UpDownValue_Leave, this neither resets the border nor sets LastParamControl.
   ''' </summary>
   Private Sub Enumeration_Left(sender As Object, e As EventArgs)
      If bControlChanged Then
         TimerSettle.Stop()
         TimerSettle.Interval = 10
         TimerSettle.Start()
         ParamControl = sender
      End If
   End Sub

   ''' <summary>
   ''' Stopping the timer first makes it one-shot, so each scheduling produces a single write of
   ''' ParamControl.
   ''' </summary>
   Private Sub TimerSettle_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSettle.Tick
      TimerSettle.Stop()
      Write_Parameter_Changes()
   End Sub

   ''' <summary>
   ''' Converts the scheduled control's value back into a raw register value, then sends or stores
   ''' it. Online, it waits for any running batch and then runs a one-entry batch that writes
   ''' d.UIntValue to the point's address. Offline, it saves the value as the template's
   ''' presentValue and in params. A control of any other type returns without writing.
   ''' </summary>
   Private Sub Write_Parameter_Changes()
      Dim d As UnionInt32
      Try
         If ParamControl IsNot Nothing Then
            Dim i As Integer = ParamControl.Tag
            If TypeOf (ParamControl) Is CustomCombo Then
               With CType(ParamControl, CustomCombo)
                  ' The reverse of the refresh: item 2 with Calculate.min 1 writes 3.
                  d.IntValue = .SelectedIndex + gui_template.Group(json_Group).Point(i).Calculate.min
               End With
            ElseIf TypeOf (ParamControl) Is CustomUpDown Then
               With CType(ParamControl, CustomUpDown)
                  ' Scaling "10" multiplies by ten before the conversion, so 23.5 becomes 235.
                  ' Signed formats are stored through IntValue, and the write sends UIntValue.
                  Select Case gui_template.Group(json_Group).Point(i).Address.format
                     Case "S16", "S32"
                        If gui_template.Group(json_Group).Point(i).Calculate.scaling = "10" Then
                           d.IntValue = Convert.ToInt32(.Value * 10)
                        Else
                           d.IntValue = Convert.ToInt32(.Value)
                        End If
                     Case Else
                        If gui_template.Group(json_Group).Point(i).Calculate.scaling = "10" Then
                           d.UIntValue = Convert.ToUInt32(.Value * 10)
                        Else
                           d.UIntValue = Convert.ToUInt32(.Value)
                        End If
                  End Select
               End With
            ElseIf TypeOf (ParamControl) Is CustomTextBox Then
               With CType(ParamControl, CustomTextBox)
                  Select Case gui_template.Group(json_Group).Point(i).Address.format
                     Case "S16", "S32"
                        If gui_template.Group(json_Group).Point(i).Calculate.scaling = "10" Then
                           d.IntValue = Val(.Text) * 10
                        Else
                           d.IntValue = Val(.Text)
                        End If
                     Case Else
                        If gui_template.Group(json_Group).Point(i).Calculate.scaling = "10" Then
                           d.UIntValue = Val(.Text) * 10
                        Else
                           d.UIntValue = Val(.Text)
                        End If
                  End Select
               End With
            Else
               Exit Sub
            End If
            Dim param As Integer = gui_template.Group(json_Group).Point(i).Address.index
            If (CheckBoxOnline.Checked = True) Then
               'send write_to_device message
               WaitForTransactions()
               ' The empty entry after the request ends the queue, matching noof_transactions = 1.
               transaction_queue(0) = Write_register(param, d.UIntValue)
               transaction_queue(1) = ""
               noof_transactions = 1
               current_transaction = 0
               Start_transcations()
            Else
               gui_template.Group(json_Group).Point(i).presentValue = Encode_ULong(d.UIntValue)
               params(param) = d.UIntValue
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Restores the outgoing node's colours before the selection moves. The background follows the
   ''' online state: the window colour online, MistyRose offline, as CheckBoxOnline_CheckedChanged
   ''' sets for the tree.
   ''' </summary>
   Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
      Try
         If Not TreeView1.SelectedNode Is Nothing Then
            If CheckBoxOnline.Checked Then
               TreeView1.SelectedNode.BackColor = SystemColors.Window
            Else
               TreeView1.SelectedNode.BackColor = Color.MistyRose
            End If
            TreeView1.SelectedNode.ForeColor = SystemColors.WindowText
         End If
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Queues one read for each SetEnum or SetValue point. Groups named with a leading "###" and
   ''' "#sh#" marker points are skipped. The reads run as one batch, and the call blocks on the
   ''' modal FormProgress dialog until it closes. Aborting from the dialog cancels the batch in
   ''' comms. A template with no such points starts nothing.
   ''' </summary>
   Private Sub Read_Device_Config()
      Dim count As Integer = 0
      Dim bApplicationTooLarge As Boolean = False
      Try
         WaitForTransactions()
         For i As Integer = 0 To gui_template.Group.Count - 1
            If (Strings.Left(gui_template.Group(i).name, 3) = "###") Then Continue For
            For j As Integer = 0 To gui_template.Group(i).Point.Count - 1
               If Strings.Left(gui_template.Group(i).Point(j).name, 4) = "#sh#" Then Continue For
               ' Addresses 1000 to 1199 are never read here. The counter stops at 490, as in
               ' DownloadConfig.
               If (gui_template.Group(i).Point(j).Address.index < 1000 Or gui_template.Group(i).Point(j).Address.index >= 1200) Then
                  Select Case gui_template.Group(i).Point(j).Type
                     Case "SetEnum", "SetValue"
                        transaction_queue(count) = Read_Register(gui_template.Group(i).Point(j).Address.index)
                        If count < 490 Then
                           count += 1
                        Else
                           bApplicationTooLarge = True
                        End If
                  End Select
               End If
            Next j
         Next i
         ' The warning does not stop the batch from running.
         If bApplicationTooLarge = True Then
            MsgBox("Insufficient transaction queue size " & count)
         End If
         If count > 0 Then
            'store message for polling
            transaction_queue(count) = ""
            noof_transactions = count
            current_transaction = 0
            Start_transcations()
            FormProgress.strText = "Upload Device Data"
            FormProgress.ShowDialog()
            If FormProgress.status = FormProgressStatus.Progress_Aborted Then
               comms.AbortTransactions()
            End If
         End If
      Catch ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Stores a register value as text in each SetEnum or SetValue point whose address equals param,
   ''' so a template saved later carries that value. An address repeated in several points is
   ''' updated in all of them. Marker groups and marker points are skipped, as in the batch
   ''' builders. Address.index is compared with the text form of param.
   ''' </summary>
   Public Sub json_SetPresentValue(param As UShort, val As UInteger)
      Try
         Dim c As String = Encode_ULong(val)
         'update json_template
         For i As Integer = 0 To gui_template.Group.Count - 1
            If (Strings.Left(gui_template.Group(i).name, 3) = "###") Then Continue For
            For j As Integer = 0 To gui_template.Group(i).Point.Count - 1
               If Strings.Left(gui_template.Group(i).Point(j).name, 4) = "#sh#" Then Continue For
               Select Case gui_template.Group(i).Point(j).Type
                  Case "SetEnum", "SetValue"
                     If gui_template.Group(i).Point(j).Address.index = CStr(param) Then
                        gui_template.Group(i).Point(j).presentValue = c
                     End If
               End Select
            Next j
         Next i
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Polling is stopped first so the read batch has comms to itself.
   ''' </summary>
   Private Sub UploadConfig()
      Stop_Polling()
      Read_Device_Config()
   End Sub

   Private Sub ButtonReadAllConfig_Click(sender As Object, e As EventArgs) Handles ButtonReadAllConfig.Click
      UploadConfig()
   End Sub
   ''' <summary>
   ''' Online, the registers are read first, blocking on the progress dialog, and only then is the
   ''' template serialized. The file therefore holds whatever presentValue texts gui_template has at
   ''' that point. A cancelled save dialog writes nothing, and errors are swallowed.
   ''' </summary>
   Private Sub SaveConfig()
      Try
         If CheckBoxOnline.Checked Then
            UploadConfig()
         End If
         Dim str As String
         str = JsonConvert.SerializeObject(gui_template)
         SaveFileDialog1.Filter = "Json files (*.json)|*.json"
         If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim data As New StreamWriter(SaveFileDialog1.FileName, False)
            data.WriteLine(str)
            data.Close()
         End If
      Catch ex As Exception
      End Try
   End Sub
   Private Sub ButtonSaveConfig_Click(sender As Object, e As EventArgs) Handles ButtonSaveConfig.Click
      SaveConfig()
   End Sub
   ''' <summary>
   ''' Works like the menu load but starts browsing in the templates folder beside the executable.
   ''' TimerConnect falls back to it when no matching template file is found.
   ''' </summary>
   Private Sub BrowseAndLoadTemplate()
      Try
         Stop_Polling()
         OpenFileDialog1.Title = "Load User Interface Template file"
         OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\templates\"
         OpenFileDialog1.Filter = "Json file{*.json)|*.json"
         OpenFileDialog1.FileName = ""
         OpenFileDialog1.ShowDialog()
         If OpenFileDialog1.FileName <> "" Then
            Load_json_config(OpenFileDialog1.FileName)
            ini.SetKeyValue("device", "configfile", OpenFileDialog1.FileName)
            ini.Save("ConfigToolModbus.ini")
         End If
      Catch ex As Exception
      End Try

   End Sub
   ''' <summary>
   ''' Loads a template and, when online, writes its stored values to the device straight away
   ''' through DownloadConfig.
   ''' </summary>
   Private Sub LoadConfig()
      Try
         Stop_Polling()
         OpenFileDialog1.Title = "Load User Interface Template file"
         OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\templates\"
         OpenFileDialog1.Filter = "Json file{*.json)|*.json"
         OpenFileDialog1.FileName = ""
         OpenFileDialog1.ShowDialog()
         If OpenFileDialog1.FileName <> "" Then
            Load_json_config(OpenFileDialog1.FileName)
            ini.SetKeyValue("device", "configfile", OpenFileDialog1.FileName)
            ini.Save("ConfigToolModbus.ini")
            If CheckBoxOnline.Checked Then
               DownloadConfig()
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Same as LoadConfig but browses from the application folder, with the dialog titled for an
   ''' application file.
   ''' </summary>
   Private Sub LoadApplicationFile()
      Try
         Stop_Polling()
         OpenFileDialog1.Title = "Load Application file"
         OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
         OpenFileDialog1.Filter = "Json file{*.json)|*.json"
         OpenFileDialog1.FileName = ""
         OpenFileDialog1.ShowDialog()
         If OpenFileDialog1.FileName <> "" Then
            Load_json_config(OpenFileDialog1.FileName)
            ini.SetKeyValue("device", "configfile", OpenFileDialog1.FileName)
            ini.Save("ConfigToolModbus.ini")
            If CheckBoxOnline.Checked Then
               DownloadConfig()
            End If
         End If
      Catch ex As Exception
      End Try

   End Sub
   ''' <summary>
   ''' After a possible download, the device is identified again, and polling resumes once the batch
   ''' has drained.
   ''' </summary>
   Private Sub ButtonLoadConfig_Click(sender As Object, e As EventArgs) Handles ButtonLoadConfig.Click
      LoadApplicationFile()
      WaitForTransactions()
      ConnectDevice()
      Start_Polling()
   End Sub
   ''' <summary>
   ''' Queues a write of 1 to register 811 and then a write of 1 to register 810 as one two-entry
   ''' batch. The batch is bracketed by WaitForTransactions calls. DownloadConfig calls this after a
   ''' download that was not aborted.
   ''' </summary>
   Private Sub PersistSettings()
      Stop_Polling()
      WaitForTransactions()
      transaction_queue(0) = Write_register(811, 1)
      transaction_queue(1) = Write_register(810, 1)
      transaction_queue(2) = ""
      noof_transactions = 2
      current_transaction = 0
      Start_transcations()
      WaitForTransactions()
   End Sub
   ''' <summary>
   ''' Same two-entry batch as PersistSettings, with register 812 in place of 811. It then fills the
   ''' progress bar and restarts polling.
   ''' </summary>
   Private Sub FactoryDefaults()
      Stop_Polling()
      WaitForTransactions()
      transaction_queue(0) = Write_register(812, 1)
      transaction_queue(1) = Write_register(810, 1)
      transaction_queue(2) = ""
      noof_transactions = 2
      current_transaction = 0
      Start_transcations()
      WaitForTransactions()
      ProgressBar1.Value = ProgressBar1.Maximum
      Start_Polling()
   End Sub

   ''' <summary>
   ''' Writes every stored template value to the device after checking that the template suits it. A
   ''' point is written only if it is SetEnum or SetValue, has a non-empty presentValue, has an
   ''' address below 900 or at 1200 and above, and is not in the status list. A completed batch is
   ''' followed by PersistSettings; an aborted one is cancelled in comms.
   ''' </summary>
   Private Sub DownloadConfig()
      Dim count As Integer = 0
      Try
         'If json file type matches device type then download data
         Dim dt() As String = gui_template.name.Split("_")
         Dim templatetype As String

         Dim bApplicationTooLarge As Boolean = False

         'the template type is compared to as many chars of the device type as the template type has.
         templatetype = Strings.Left(DeviceType, dt(0).Length)

         ' The template prefix is uppercased and compared with that many leading characters of
         ' DeviceType, so X12_a matches X1234. An empty DeviceType, as after a slave address
         ' change, fails against any non-empty prefix, and nothing is written.
         If UCase(dt(0)) <> templatetype Then
            MsgBox("Connected device type not compatible with selected application")
         Else
            For i As Integer = 0 To gui_template.Group.Count - 1
               If (Strings.Left(gui_template.Group(i).name, 3) = "###") Then Continue For
               For j As Integer = 0 To gui_template.Group(i).Point.Count - 1
                  If Strings.Left(gui_template.Group(i).Point(j).name, 4) = "#sh#" Then Continue For
                  If (gui_template.Group(i).Point(j).Address.index < 900 Or gui_template.Group(i).Point(j).Address.index >= 1200) Then
                     Select Case gui_template.Group(i).Point(j).Type
                        Case "SetEnum", "SetValue"
                           If gui_template.Group(i).Point(j).presentValue <> "" Then
                              Select Case gui_template.Group(i).Point(j).Address.index
                                 Case Is = 800, 801, 802, 803, 810, 811, 812, 813, 825, 840, 841, 842, 843, 844, 845, 846, 847, 848, 849, 850, 851, 852, 853, 854, 855, 856, 857, 858, 859
                                    'do nothing with these status params
                                 Case Else
                                    transaction_queue(count) = Write_register(gui_template.Group(i).Point(j).Address.index, Decode_Uint32(gui_template.Group(i).Point(j).presentValue))
                                    ' The same 490-entry cap as Read_Device_Config; the warning
                                    ' below does not stop the batch.
                                    If count < 490 Then
                                       count += 1
                                    Else
                                       bApplicationTooLarge = True
                                    End If
                              End Select
                           End If
                     End Select
                  End If
               Next
            Next i
            If bApplicationTooLarge = True Then
               MsgBox("Inufficient transaction queue size " & count)
            End If
            If count > 0 Then
               'store message for polling
               transaction_queue(count) = ""
               noof_transactions = count
               current_transaction = 0
               Start_transcations()
               FormProgress.strText = "Download Device Data"
               FormProgress.ShowDialog()
               If FormProgress.status = FormProgressStatus.Progress_Aborted Then
                  comms.AbortTransactions()
               Else
                  PersistSettings()
               End If
            End If
         End If
         ' On the normal path polling is left off. Callers such as ButtonWriteConfig_Click restart
         ' it.
         Stop_Polling()
         WaitForTransactions()
      Catch ex As Exception
      End Try
   End Sub
   Private Sub ButtonWriteConfig_Click(sender As Object, e As EventArgs) Handles ButtonWriteConfig.Click
      DownloadConfig()
      WaitForTransactions()
      Start_Polling()
   End Sub


   ''' <summary>
   ''' Going online enables the device buttons and starts identification through ConnectDevice.
   ''' Going offline disables them and tints the tree and panel MistyRose. While offline, parameter
   ''' edits go into the template instead of to the device.
   ''' </summary>
   Private Sub CheckBoxOnline_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnline.CheckedChanged
      If CheckBoxOnline.Checked Then
         ProgressBar1.Visible = True
         ButtonReadAllConfig.Enabled = True
         ButtonWriteConfig.Enabled = True
         ButtonPersist.Enabled = True
         ButtonPersist.BackColor = Color.LightGreen
         ButtonDefaults.Enabled = True
         ButtonConnect.Enabled = True
         CheckBoxOnline.ForeColor = Color.Green
         TreeView1.BackColor = SystemColors.Window
         Panel1.BackColor = SystemColors.Window
         ConnectDevice()
      Else
         ProgressBar1.Visible = False
         ButtonReadAllConfig.Enabled = False
         ButtonWriteConfig.Enabled = False
         ButtonPersist.Enabled = False
         ButtonPersist.BackColor = Color.Transparent
         ButtonDefaults.Enabled = False
         ButtonConnect.Enabled = False
         CheckBoxOnline.ForeColor = Color.Red
         TreeView1.BackColor = Color.MistyRose
         Panel1.BackColor = Color.MistyRose
      End If
   End Sub
   ''' <summary>
   ''' Turns off TimerPoll and aborts any batch in flight, so the caller can queue its own
   ''' transactions.
   ''' </summary>
   Private Sub Stop_Polling()
      TimerPoll.Enabled = False
      comms.AbortTransactions()
   End Sub
   ''' <summary>
   ''' Waits for the current batch before enabling TimerPoll, whose next tick queues PollList.
   ''' </summary>
   Private Sub Start_Polling()
      comms.WaitForTransactions()
      TimerPoll.Enabled = True
   End Sub
   ''' <summary>
   ''' PollList is copied into the queue only when noof_transactions is -1, so a tick never
   ''' interrupts a running batch. An empty PollList queues nothing.
   ''' </summary>
   Private Sub TimerPoll_Tick(sender As Object, e As EventArgs) Handles TimerPoll.Tick
      Dim count As Integer
      If comms.noof_transactions = -1 Then
         For i As Integer = 0 To PollList.Count - 1
            comms.transaction_queue(i) = PollList(i)
         Next
         count = PollList.Count
         If count > 0 Then
            'store message for polling
            comms.transaction_queue(count) = ""
            comms.noof_transactions = count
            comms.current_transaction = 0
            comms.Start_transcations()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Switching TopMost on and back off brings the trace window to the front without keeping it
   ''' above other windows.
   ''' </summary>
   Private Sub CommsTraceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CommsTraceToolStripMenuItem.Click
      FormTrace.Show()
      FormTrace.TopMost = True
      FormTrace.TopMost = False
   End Sub

   Private Sub AboutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem1.Click
      Stop_Polling()
      About.ShowDialog()
   End Sub
   ''' <summary>
   ''' Closes the port, saves the port name and the three combo indexes to the ini, and reopens the
   ''' port with the new settings. Polling is stopped here and not restarted.
   ''' </summary>
   Private Sub CommSettingsChanged()
      Stop_Polling()
      CloseComPort()
      strPort = ComboPortList.Text
      ini.SetKeyValue("comms", "port", strPort)
      ini.SetKeyValue("comms", "baud", ComboBoxBaud.SelectedIndex)
      ini.SetKeyValue("comms", "parity", ComboBoxParity.SelectedIndex)
      ini.SetKeyValue("comms", "stopbits", ComboBoxStopbits.SelectedIndex)
      ini.Save("ConfigToolModbus.ini")
      OpenComPort()
   End Sub
   Private Sub ComboPortList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboPortList.SelectedIndexChanged
      CommSettingsChanged()

   End Sub

   Private Sub ComboBoxBaud_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxBaud.SelectedIndexChanged
      If bStartup = False Then CommSettingsChanged()
   End Sub

   Private Sub ComboBoxParity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxParity.SelectedIndexChanged
      If bStartup = False Then CommSettingsChanged()
   End Sub

   Private Sub ComboBoxStopbits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStopbits.SelectedIndexChanged
      If bStartup = False Then CommSettingsChanged()
   End Sub



   ''' <summary>
   ''' Identifies the connected device over several ticks. State 0 queues reads of registers 832 to
   ''' 835 and 820, zeroes the four ID registers and moves to state 1. In state 1, each tick checks
   ''' the batch: -1 means it has finished, any other negative value ends the attempt, and anything
   ''' else keeps waiting. In state -1 or any other state, the tick does nothing.
   ''' </summary>
   Private Sub TimerConnect_Tick(sender As Object, e As EventArgs) Handles TimerConnect.Tick
      '0. state init
      '1.  state waiting for response from modbus request to read params
      Dim path As String
      Select Case connectState
         Case 0
            'clear the values
            transaction_queue(0) = Read_Register(832)
            transaction_queue(1) = Read_Register(833)
            transaction_queue(2) = Read_Register(834)
            transaction_queue(3) = Read_Register(835)
            transaction_queue(4) = Read_Register(820)
            transaction_queue(5) = ""
            noof_transactions = 5
            current_transaction = 0
            Start_transcations()
            params(832) = 0
            params(833) = 0
            params(834) = 0
            params(835) = 0
            connectState = 1
            Exit Sub
         Case 1

         Case -1
            Exit Sub
         Case Else
            Exit Sub
      End Select
      If noof_transactions = -1 Then
         'got the uid so we can now set up the json template
         Try
            TimerConnect.Enabled = False
            connectState = -1
            Dim transactionID As UInteger
            ' Two 16-bit registers form one 32-bit number, with 833 as the high half and 832 as
            ' the low half. BitConverter.GetBytes gives the low byte first on little-endian
            ' machines, so the characters from 832 come before those from 833. Registers 834 and
            ' 835 add four more, eight ASCII characters in all.
            transactionID = params(833) * &H10000 + params(832)
            ' If 832 and 833 are still both zero after the batch, no ID is taken and the tool goes
            ' offline.
            If transactionID <> 0 Then
               Dim data As Byte() = System.BitConverter.GetBytes(transactionID)
               Dim idstr As String = System.Text.Encoding.ASCII.GetString(data)
               transactionID = params(835) * &H10000 + params(834)
               data = System.BitConverter.GetBytes(transactionID)
               idstr = idstr & System.Text.Encoding.ASCII.GetString(data)
               LabelProductType.Text = idstr & " V" & params(820)
               ' Characters 2 to 5 of the ID form the type. For an ID abcdefgh, Left 5 is abcde,
               ' Right 4 is bcde, and DeviceType becomes Xbcde.
               idstr = Strings.Left(idstr, 5)
               idstr = Strings.Right(idstr, 4)
               DeviceType = "X" & idstr
               ' With no template loaded, it tries templates\x plus those four characters, then x
               ' plus their first three, and finally lets the user browse. A file it finds is
               ' loaded and its path saved in the ini.
               If gui_template Is Nothing Then
                  'load template 
                  TreeView1.Nodes.Clear()
                  path = My.Application.Info.DirectoryPath & "\templates\" & "x" & idstr & ".json"
                  If System.IO.File.Exists(path) Then ' if x1247 exists, then read it in
                     Load_json_config(path)
                     ini.SetKeyValue("device", "configfile", path)
                     ini.Save("ConfigToolModbus.ini")
                  Else
                     idstr = Strings.Left(idstr, 3)
                     path = My.Application.Info.DirectoryPath & "\templates\" & "x" & idstr & ".json"
                     If System.IO.File.Exists(path) Then ' if x12 exists, then read it in
                        Load_json_config(path)
                        ini.SetKeyValue("device", "configfile", path)
                        ini.Save("ConfigToolModbus.ini")
                     Else
                        BrowseAndLoadTemplate()
                     End If
                  End If
               ElseIf UCase(gui_template.name.Split("_")(0)) <> UCase(DeviceType) Then
                  'load appropriate template if different 
                  TreeView1.Nodes.Clear()
                  ' A loaded template whose prefix differs from DeviceType, ignoring case, is
                  ' replaced through the same lookup.
                  path = My.Application.Info.DirectoryPath & "\templates\" & "x" & idstr & ".json"
                  If System.IO.File.Exists(path) Then
                     Load_json_config(path)
                     ini.SetKeyValue("device", "configfile", path)
                     ini.Save("ConfigToolModbus.ini")
                  Else
                     idstr = Strings.Left(idstr, 3)
                     path = My.Application.Info.DirectoryPath & "\templates\" & "x" & idstr & ".json"
                     If System.IO.File.Exists(path) Then
                        Load_json_config(path)
                        ini.SetKeyValue("device", "configfile", path)
                        ini.Save("ConfigToolModbus.ini")
                     Else
                        BrowseAndLoadTemplate()
                     End If
                  End If
               End If
            Else
               ' Unticking Online runs CheckBoxOnline_CheckedChanged, which disables the device
               ' buttons.
               CheckBoxOnline.Checked = False
            End If
         Catch ex As Exception
            TimerConnect.Enabled = False
            connectState = -1
         End Try
      ElseIf noof_transactions < 0 Then
         TimerConnect.Enabled = False
         connectState = -1
      End If
   End Sub
   ''' <summary>
   ''' Aborts polling and any running batch, then hands identification to TimerConnect, starting at
   ''' state 0.
   ''' </summary>
   Private Sub ConnectDevice()
      Stop_Polling() 'abort any active transactions
      connectState = 0 'begin connect
      TimerConnect.Enabled = True 'start the timer handler
   End Sub
   Private Sub ButtonConnect_Click(sender As Object, e As EventArgs) Handles ButtonConnect.Click
      ConnectDevice()
   End Sub

   Private Sub ConnectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectToolStripMenuItem.Click
      ConnectDevice()
   End Sub

   Private Sub LoadTemplateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadTemplateToolStripMenuItem.Click
      BrowseAndLoadTemplate()
   End Sub

   Private Sub UploadToolStripMenuItem_Click(sender As Object, e As EventArgs)
      UploadConfig()
   End Sub

   Private Sub DownloadToolStripMenuItem_Click(sender As Object, e As EventArgs)
      DownloadConfig()
   End Sub

   ''' <summary>
   ''' Loads an application file, which is downloaded when online, and then identifies the device
   ''' again.
   ''' </summary>
   Private Sub LoadToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles LoadToolStripMenuItem2.Click
      LoadApplicationFile()
      ConnectDevice()
   End Sub

   Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
      SaveConfig()
   End Sub


   Private Sub ButtonPersist_Click(sender As Object, e As EventArgs) Handles ButtonPersist.Click
      PersistSettings()
   End Sub

   Private Sub ButtonDefaults_Click(sender As Object, e As EventArgs) Handles ButtonDefaults.Click
      FactoryDefaults()
   End Sub

   ''' <summary>
   ''' Changing the slave address clears DeviceType and goes offline. The next connect identifies
   ''' the device again, and DownloadConfig refuses to write until then.
   ''' </summary>
   Private Sub EditboxSlaveAddress_ValueChanged(sender As Object, e As EventArgs) Handles EditboxSlaveAddress.ValueChanged
      DeviceType = "" 'Force template to be reloaded
      CheckBoxOnline.Checked = False
   End Sub

   Private Sub DevelopmentToolsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DevelopmentToolsToolStripMenuItem.Click
      Form2.Show()
   End Sub

   ''' <summary>
   ''' Starts logging. It takes the register number from NumericUpDown3 and resets the minimum to
   ''' 10000 and the maximum to -10000, so the first sample between them replaces both. It clears
   ''' the counters and polls only that register.
   ''' </summary>
   Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
      Try
         logparam = NumericUpDown3.Value
         log_min = 10000
         log_max = -10000
         logerrcount = 0
         logcount = 0
         TextBox18.Text = "0"
         TextBox19.Text = "0"
         TextBox16.Text = log_min
         TextBox17.Text = log_max
         TextBox19.Text = logcount
         PollList.Clear()
         PollList.Add(Read_Register(logparam))
         Start_Polling()
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Takes one sample of params(logparam), updates the statistics and redraws Chart2, then queues
   ''' the same read again. A sample above NumericUpDown2 or below NumericUpDown1 counts as an
   ''' error. Points are plotted against their position in the list, so the newest is always at the
   ''' right edge.
   ''' </summary>
   Sub Build_log_Tab()
      Dim p As DataPointType
      Try
         logcount += 1
         ' The oldest sample is dropped only once the list has more than 500, so after the Add it
         ' holds at most 501.
         If LogDataList.Count > 500 Then LogDataList.Remove(LogDataList.Item(0))
         p.x = plotx
         p.y1 = params(logparam)
         If p.y1 < log_min Then log_min = p.y1
         If p.y1 > log_max Then log_max = p.y1
         If p.y1 > NumericUpDown2.Value Or p.y1 < NumericUpDown1.Value Then
            logerrcount += 1
            TextBox18.Text = logerrcount
         End If
         TextBox15.Text = p.y1
         TextBox16.Text = log_min
         TextBox17.Text = log_max
         TextBox19.Text = logcount
         'clip the data to the limit lines so they are always visible
         If p.y1 < Chart2.ChartAreas(0).AxisY.Minimum Then
            p.y1 = Chart2.ChartAreas(0).AxisY.Minimum
         ElseIf p.y1 > Chart2.ChartAreas(0).AxisY.Maximum Then
            p.y1 = Chart2.ChartAreas(0).AxisY.Maximum
         End If
         LogDataList.Add(p)

         Chart2.ChartAreas(0).AxisY.Minimum = NumericUpDown1.Value
         Chart2.ChartAreas(0).AxisY.Maximum = NumericUpDown2.Value
         Chart2.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Point
         Chart2.Series(0).Points.Clear()
         For i As Integer = 0 To LogDataList.Count - 1
            Chart2.Series(0).Points.AddXY(i, LogDataList.Item(i).y1)
         Next
         plotx += 1
         ' The next read is queued only after the current batch finishes.
         WaitForTransactions()
         PollList.Clear()
         PollList.Add(Read_Register(logparam))
         Start_Polling()
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Dispatches a refresh by tab index: 0 refreshes the parameter table, 1 the log. Other indexes
   ''' do nothing, and errors are swallowed.
   ''' </summary>
   Sub Build_Tab(ByVal selectedtab As Integer)

      Try
         Select Case selectedtab
            Case 0
               Build_Device_Tab()
            Case 1
               Build_log_Tab()
         End Select
      Catch ex As Exception
      End Try
   End Sub

End Class
