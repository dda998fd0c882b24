Imports System.Drawing
Imports ConfigToolModbus.Harness

''' <summary>
''' One test a job of the program, each run the way a user runs it, against the device stand-in.
''' </summary>
<TestFixture>
Public Class JobTests
   ''' <summary>
   ''' Holds the form under test; each test assigns it from StartProgram or RestartProgram, and the
   ''' teardown ends whichever instance is current at that point.
   ''' </summary>
   Private program As Form1

   ''' <summary>
   ''' NUnit runs a TearDown method after every test, whether it passed or failed. StopProgram is
   ''' therefore reached even when an assertion throws part-way through. Tests that already call
   ''' StopProgram before starting again still get a final call here for the second instance.
   ''' </summary>
   <TearDown>
   Public Sub StopIt()
      StopProgram()
   End Sub

   ''' <summary>
   ''' Ticking Online starts the connection. The wait returns only when the product label is
   ''' non-empty and comms.noof_transactions reads -1, so both must hold before a test continues.
   ''' </summary>
   Private Sub GoOnline()
      program.CheckBoxOnline.Checked = True
      Assert.True(WaitUntil(Function() program.LabelProductType.Text <> "" AndAlso comms.noof_transactions = -1), "no product label")
   End Sub

   ''' <summary>
   ''' Selecting a node makes the form build that group's editors. With no condition given, the wait
   ''' passes as soon as any editor control exists. Tests that need a particular value to have
   ''' arrived pass their own shown function.
   ''' </summary>
   Private Sub ShowGroup(node As TreeNode, Optional shown As Func(Of Boolean) = Nothing)
      program.TreeView1.SelectedNode = node
      Assert.True(WaitUntil(If(shown, Function() Editors(Of Control)(program).Count > 0)), "the group's editors did not fill")
   End Sub

   <Test>
   Public Sub StartRestoresCommSettingsOpensThePortAndLoadsTheSavedTemplate()
      ' Counting trace lines before the start lets TraceSince(first) see only lines produced by
      ' this start.
      Dim first As Integer = TraceCount()
      ' The [comms] section gives indices 2, 1 and 1, which must come back as the SelectedIndex of
      ' the baud, parity and stop-bit combos in that order.
      program = StartProgram(Ini(Template, $"[comms]{vbLf}baud=2{vbLf}parity=1{vbLf}stopbits=1"))

      Assert.AreEqual({2, 1, 1}, {program.ComboBoxBaud.SelectedIndex, program.ComboBoxParity.SelectedIndex, program.ComboBoxStopbits.SelectedIndex})
      Assert.That(TraceSince(first), Has.Member("[" & Port & " Opened]"))
      Assert.AreEqual("JSON:X1247_Controller_103", program.LabelJsconVersion.Text)
      Assert.AreEqual({"Status", "Settings"}, program.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
      Assert.AreEqual("Limits", program.TreeView1.Nodes(1).Nodes(0).Text)
      ' With no connection at all, register 500 already holds 250 in params, taken from the
      ' template's stored value.
      Assert.AreEqual(250, comms.params(500), "a settable point's stored value goes into params")
   End Sub

   <Test>
   Public Sub CommSettingsChangedInTheWindowSurviveARestart()
      program = StartProgram(Nothing)
      ' Starting without an ini still leaves a ConfigToolModbus.ini in the current directory,
      ' holding index 0 for baud and stop bits.
      Assert.That(File.ReadAllText("ConfigToolModbus.ini"), Does.Contain("baud=0").And.Contain("stopbits=0"))

      program.ComboPortList.SelectedItem = Port
      program.ComboBoxBaud.SelectedIndex = 5
      program.ComboBoxParity.SelectedIndex = 2
      ' The stop comes between the edits and the restart, so the port and indices seen afterwards
      ' are what the program kept across it.
      StopProgram()
      program = RestartProgram()

      Assert.AreEqual(Port, program.ComboPortList.Text)
      Assert.AreEqual(5, program.ComboBoxBaud.SelectedIndex)
      Assert.AreEqual(2, program.ComboBoxParity.SelectedIndex)
   End Sub

   <Test>
   Public Sub OnlyTheMasterUserLevelShowsTheLogTabAndDevelopmentTools()
      ' Ini(more:=...) adds a [system] section. Only the user level differs between the two
      ' starts, and it alone decides whether TabLog is a page and whether the tools menu is
      ' available.
      program = StartProgram(Ini(more:=$"[system]{vbLf}user=AccessLevelMaster"))
      Assert.That(program.TabControl1.TabPages.Contains(program.TabLog))
      Assert.True(program.DevelopmentToolsToolStripMenuItem.Available)
      StopProgram()

      program = StartProgram(Ini(more:=$"[system]{vbLf}user=AccessLevelUser"))
      Assert.False(program.TabControl1.TabPages.Contains(program.TabLog))
      Assert.False(program.DevelopmentToolsToolStripMenuItem.Available)
   End Sub

   <Test>
   Public Sub ConnectShowsTheProductLabelAndLoadsTheShippedTemplate()
      program = StartProgram(Ini())
      GoOnline()

      ' The device reports "R1247A01 V103", and DeviceType becomes "X1247", the same type the
      ' loaded template's name carries.
      Assert.AreEqual("R1247A01 V103", program.LabelProductType.Text)
      Assert.AreEqual("X1247", program.DeviceType)
      Assert.AreEqual("JSON:X1247_Controller_103", program.LabelJsconVersion.Text)
      Assert.AreEqual(2, program.TreeView1.Nodes.Count)
   End Sub

   <Test>
   Public Sub ConnectWithoutAnAnswerTimesOutAndGoesOffline()
      program = StartProgram(Ini(Template))
      ' No device answers at address 7. The first request still goes out: its frame begins 07 03
      ' 03 40, which is address 7, function 03, starting register 0x0340 (832).
      program.EditboxSlaveAddress.Value = 7
      Dim first As Integer = TraceCount()
      program.CheckBoxOnline.Checked = True

      ' The timeout itself clears Online; nothing in the test unticks it.
      Assert.True(WaitUntil(Function() Not program.CheckBoxOnline.Checked), "Online stayed on")
      Assert.That(TraceSince(first), Has.Member("[Rx] Timeout!"))
      Assert.That(TraceSince(first).First(Function(l) l.StartsWith("[Tx]")), Does.StartWith("[Tx] 07 03 03 40"))
   End Sub

   <Test>
   Public Sub AnOfflinePollThatTimesOutLogsAnError()
      program = StartProgram(Ini(Template))
      Dim first As Integer = TraceCount()
      ' Even while offline, showing the status group starts polling, and with no connection that
      ' poll times out.
      ShowGroup(program.TreeView1.Nodes(0))

      Assert.True(WaitUntil(Function() TraceSince(first).Contains("[Rx] Timeout!")))
      ' TraceSince starts at index first, so adding first to the position within that list gives
      ' the absolute index into FormTrace.levels. There, level 1 marks an error.
      Dim line As Integer = first + TraceSince(first).IndexOf("[Rx] Timeout!")
      Assert.AreEqual(1, My.MyProject.Forms.FormTrace.levels(line), "a timeout is logged as an error")
   End Sub

   <Test>
   Public Sub TheFirstGroupShowsLiveValuesInEditorsThatFitTheirType()
      ' Register 400 = -123 appears as "-12.3", so that point carries one decimal place. Register
      ' 402 = 40000 appears unscaled, and 401 = 2 selects combo item 2.
      DeviceSet("400=-123", "401=2", "402=40000")
      program = StartProgram(Ini(Template))
      GoOnline()
      Dim boxes As List(Of CustomTextBox) = Nothing
      ' The lambda fills boxes on each check, so the assertions after the wait use the list that
      ' satisfied it.
      ShowGroup(program.TreeView1.Nodes(0), Function()
                                               boxes = Editors(Of CustomTextBox)(program)
                                               Return boxes.Count = 2 AndAlso boxes(0).Text = "-12.3"
                                            End Function)

      Assert.AreEqual("40000", boxes(1).Text)
      Assert.AreEqual(CustomTextBox.CustomBorderStyles.CustomColor, boxes(0).BorderStyleCustom)
      Assert.AreEqual(2, Editors(Of CustomCombo)(program).Single().SelectedIndex)
      ' Changing the device value after the editors are filled, and then seeing "21.5", shows the
      ' group keeps polling rather than reading once.
      DeviceSet("400=215")
      Assert.True(WaitUntil(Function() boxes(0).Text = "21.5"), "the first group stopped polling")
   End Sub

   <Test>
   Public Sub OfflineEditsGoIntoTheTemplateAndParams()
      program = StartProgram(Ini(Template))
      ' Offline, the Settings group shows the template's 250 for register 500 as 25, one decimal
      ' place.
      ShowGroup(program.TreeView1.Nodes(1), Function() Editors(Of CustomUpDown)(program).Any(Function(c) c.Value = 25D))
      Dim setpoint As CustomUpDown = Editors(Of CustomUpDown)(program).Single()
      Dim mode As CustomCombo = Editors(Of CustomCombo)(program).Single()
      Dim points As List(Of JsonPoint) = program.gui_template.Group(1).Point

      setpoint.Focus()
      ' Changing the value turns the border red. Moving focus to another editor is what commits
      ' it: 12.3 with one decimal becomes 123, or 0x7B, stored as the eight hex digits "0000007B"
      ' in presentValue and as 123 in params(500).
      setpoint.Value = 12.3D
      Assert.AreEqual(Color.Red, setpoint.BorderColor)
      mode.Focus()
      Assert.True(WaitUntil(Function() points(0).presentValue = "0000007B"), "12.3 is stored as 123")
      Assert.AreEqual(123, comms.params(500))

      ' The value is committed only once focus moves to the tree. Item 2 plus the point's minimum
      ' of 1 stores 3.
      mode.SelectedIndex = 2
      program.TreeView1.Focus()
      Assert.True(WaitUntil(Function() points(1).presentValue = "00000003"), "item 2 with min 1 is stored as 3")
      Assert.AreEqual(3, comms.params(501))
   End Sub

   <Test>
   Public Sub AnOnlineEditIsWrittenToTheDevice()
      DeviceSet("502=800")
      program = StartProgram(Ini(Template))
      GoOnline()
      ' Online, the Limits subgroup shows 800 read from register 502. Leaving the editor sends the
      ' new value, which the device records as "502 = 321".
      ShowGroup(program.TreeView1.Nodes(1).Nodes(0), Function() Editors(Of CustomUpDown)(program).Any(Function(c) c.Value = 800D))
      Dim limit As CustomUpDown = Editors(Of CustomUpDown)(program).Single()

      limit.Focus()
      limit.Value = 321D
      program.TreeView1.Focus()

      Assert.True(WaitUntil(Function() DeviceWrites().Contains("502 = 321")), "no write reached the device")
   End Sub

   <Test>
   Public Sub SaveApplicationReadsTheDeviceAndLoadApplicationBringsTheValuesBack()
      ' After saving, the file holds 0x6F (111) for register 500 and 0x1BC (444) for register 502,
      ' taken from the device.
      DeviceSet("500=111", "501=3", "502=444", "50=0")
      program = StartProgram(Ini(Template))
      GoOnline()
      Dim saved As String = Path.Combine(Environment.CurrentDirectory, "saved.json")
      AnswerFile(saved)
      program.ButtonSaveConfig.PerformClick()
      Assert.That(File.ReadAllText(saved), Does.Contain("""presentValue"":""0000006F""").And.Contain("""presentValue"":""000001BC"""))
      ' Saving again and cancelling the file dialog leaves the saved file as it was.
      DeviceSet("500=222")
      ' The handler takes the next form whose type comes from the System.Windows.Forms assembly
      ' and clicks its Cancel button. The file still shows 0x6F, although the device now holds
      ' 222.
      Answer(Function(f) f.GetType().Assembly Is GetType(Form).Assembly,
             Sub(dialog) dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
      program.ButtonSaveConfig.PerformClick()
      Assert.That(File.ReadAllText(saved), Does.Contain("""presentValue"":""0000006F"""))
      StopProgram()

      program = StartProgram(Ini(Template))
      ' A fresh start shows the template's 250 again, so the 111 seen after loading can only come
      ' from the saved file.
      Assert.AreEqual(250, comms.params(500))
      AnswerFile(saved)
      program.ButtonLoadConfig.PerformClick()
      Assert.AreEqual({111UI, 3UI, 444UI, 0UI}, {comms.params(500), comms.params(501), comms.params(502), comms.params(50)})
   End Sub

   <Test>
   Public Sub LoadApplicationOnlineWritesEverySettingThenPersists()
      DeviceSet("500=1", "501=1", "502=1", "50=0")
      program = StartProgram(Ini(Template))
      GoOnline()
      Dim written As Integer = DeviceWrites().Count
      AnswerFile(Template)
      program.ButtonLoadConfig.PerformClick()

      Assert.True(WaitUntil(Function() DeviceWrites().Count >= written + 6))
      ' Loading online writes the four file values in file order. It then writes 811 and 810, the
      ' same pair Apply Changes writes below.
      Assert.AreEqual({"500 = 250", "501 = 2", "502 = 800", "50 = 1", "811 = 1", "810 = 1"}, DeviceWrites().Skip(written))
   End Sub

   <Test>
   Public Sub AnAbortedDownloadPersistsNothing()
      program = StartProgram(Ini(Template))
      GoOnline()
      Dim written As Integer = DeviceWrites().Count
      AnswerFile(Template)
      ' The progress dialog is answered by clicking Abort. The status then reads aborted, and
      ' neither 811 nor 810 is written.
      Answer(Function(f) TypeOf f Is FormProgress, Sub(dialog) CType(dialog, FormProgress).ButtonAbort.PerformClick())
      program.ButtonLoadConfig.PerformClick()

      Assert.AreEqual(FormProgressStatus.Progress_Aborted, My.MyProject.Forms.FormProgress.status)
      Assert.That(DeviceWrites().Skip(written), Has.No.Member("811 = 1").And.No.Member("810 = 1"))
   End Sub

   <Test>
   Public Sub ApplyChangesAndFactoryDefaultsWriteTheirRegistersInOrder()
      program = StartProgram(Ini(Template))
      GoOnline()
      Dim written As Integer = DeviceWrites().Count
      program.ButtonPersist.PerformClick()
      program.ButtonDefaults.PerformClick()
      Assert.True(WaitUntil(Function() DeviceWrites().Count >= written + 4))

      ' Apply Changes writes 811 then 810, and Factory Defaults writes 812 then 810, so each ends
      ' with 810. The progress bar is left full.
      Assert.AreEqual({"811 = 1", "810 = 1", "812 = 1", "810 = 1"}, DeviceWrites().Skip(written))
      Assert.AreEqual(program.ProgressBar1.Maximum, program.ProgressBar1.Value)
   End Sub

   <Test>
   Public Sub DevelopmentToolsExchangeOneReadWriteMultipleWhileOffline()
      DeviceSet("450=7", "451=8", "452=9", "453=10", "454=11", "455=12")
      program = StartProgram(Ini(Template, $"[system]{vbLf}user=AccessLevelMaster"))
      program.DevelopmentToolsToolStripMenuItem.PerformClick()
      Dim tools As Form2 = My.MyProject.Forms.Form2
      ' With CheckBox1 ticked, a single Send both reads six registers starting at 450 and writes
      ' 4660 to register 460, all while offline. The list shows the read addresses in hex: 0x01C2
      ' is 450 and 0x01C7 is 455.
      tools.CheckBox1.Checked = True
      tools.NumericUpDownValue.Value = 4660
      tools.ButtonSend.PerformClick()

      Assert.True(WaitUntil(Function() tools.ListBoxTDR.Items.Count = 6))
      Assert.AreEqual({"0x01C2 = 7", "0x01C3 = 8", "0x01C4 = 9", "0x01C5 = 10", "0x01C6 = 11", "0x01C7 = 12"}, tools.ListBoxTDR.Items)
      Assert.That(DeviceWrites(), Has.Member("460 = 4660"))
   End Sub

   <Test>
   Public Sub LoggingCountsPollsAndValuesOutsideTheLimits()
      DeviceSet("400=150")
      program = StartProgram(Ini(Template, $"[system]{vbLf}user=AccessLevelMaster"))
      GoOnline()
      program.TabControl1.SelectedTab = program.TabLog
      program.NumericUpDown1.Value = 0
      program.NumericUpDown2.Value = 100
      program.Button19.PerformClick()
      ' TextBox19 holds the poll count. Waiting for at least two polls at 150 before the device
      ' value drops guarantees above-limit samples exist.
      Assert.True(WaitUntil(Function() Val(program.TextBox19.Text) >= 2))
      DeviceSet("400=60")
      Dim polled As Integer = Val(program.TextBox19.Text)
      ' The wait asks for two more polls and for TextBox15 to show the latest value, 60.
      Assert.True(WaitUntil(Function() Val(program.TextBox19.Text) >= polled + 2 AndAlso program.TextBox15.Text = "60"))

      Dim points = program.Chart2.Series(0).Points
      ' Values above Max are drawn at exactly 100, so counting points with Y >= 100 gives the
      ' number of above-limit samples. TextBox18 must match that count.
      Assert.AreEqual(points.Where(Function(p) p.Y >= 100).Count(), Val(program.TextBox18.Text), "each value above Max is counted once")
      ' The first chart point is left out of the clamp check.
      Assert.AreEqual(100, points.Skip(1).Max(Function(p) p.Y), "values above Max are drawn on the limit line")

      ' TextBox17 keeps 150, the highest value read, even though the chart draws it at 100.
      Assert.AreEqual(150, Val(program.TextBox17.Text))
   End Sub

   <Test>
   Public Sub RequestsCarryTheFunctionOfTheirRegisterRangeAndAValidCrc()
      ' Each request string is turned into bytes and shown as space-separated hex for comparison.
      Dim frame = Function(request As String) String.Join(" ", System.Text.Encoding.Default.GetBytes(request).Select(Function(b) b.ToString("X2")))

      ' The register number chooses the function: 500 reads with 03, 400 with 04, 250 with 02 and
      ' 50 with 01. 500 is 0x01F4 in the address bytes, and the last two bytes of each frame are
      ' the CRC.
      Assert.AreEqual("01 03 01 F4 00 01 C4 04", frame(comms.Read_Register(500)))
      Assert.AreEqual("01 04 01 90 00 01 30 1B", frame(comms.Read_Register(400)))
      Assert.AreEqual("01 02 00 FA 00 01 99 FB", frame(comms.Read_Register(250)))
      Assert.AreEqual("01 01 00 32 00 01 5C 05", frame(comms.Read_Register(50)))
      ' Writes use 06 for register 500, where 123 appears as 00 7B, and 05 for register 50, where
      ' the value 1 is sent as FF 00.
      Assert.AreEqual("01 06 01 F4 00 7B 89 E7", frame(comms.Write_register(500, 123)))
      Assert.AreEqual("01 05 00 32 FF 00 2D F5", frame(comms.Write_register(50, 1)))
   End Sub

   <Test>
   Public Sub AboutShowsTheNameAndVersionAndClosesWithOK()
      program = StartProgram(Ini(Template))
      Dim shown As String = ""
      ' The handler collects every label's text before clicking the dialog's AcceptButton, so
      ' shown is filled by the time the menu click returns.
      Answer(Function(f) TypeOf f Is About,
             Sub(dialog)
                shown = String.Join(" ", dialog.Controls.OfType(Of Label)().Select(Function(l) l.Text))
                dialog.AcceptButton.PerformClick()
             End Sub)
      program.AboutToolStripMenuItem1.PerformClick()

      Assert.That(shown, Does.Contain("ConfigToolModbus").And.Contain("Version 1.0.0"))
   End Sub
End Class
