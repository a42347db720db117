Imports System.Reflection

''' <summary>
''' One test a job of frmMain (shared/JOBS.md), through a shown form and its own buttons and menu
''' items, with the LED controller stand-in (stubs/LEDController) on a pty linked in the temp folder.
''' </summary>
Public Class frmMainTests
    ''' <summary>
    ''' Every test starts a form through StartForm, which rewrites this file first, so each form
    ''' starts from the port that test names rather than from whatever a previous test chose.
    ''' </summary>
    ReadOnly IniPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "LEDSign.ini")
    ''' <summary>
    ''' The order of these names matches the order of the expected value arrays in the start, open
    ''' and save tests: LED count, brightness, scroll count, speed, delay, interval, font.
    ''' </summary>
    ReadOnly SettingNames As String() = {"cmbLEDCnt", "cmbBright", "tboxScrlCnt", "tboxScrlSpeed", "tboxScrlDelay", "tboxScrlInterval", "cmbFont"}

    <Fact>
    Sub Start_ShowsTheDefaultsAndFindsTheControllerOnTheIniPort()
        WithController("ttyStart", Sub(form, controller)
            ' These are the defaults when the ini file names only a port; the open test reads a
            ' file with different values, so both paths are compared against the same list of
            ' controls.
            Assert.Equal({"4", "8", "1", "20", "1", "1", "ＭＳ Ｐゴシック"}, SettingNames.Select(Function(name) ControlOf(form, name).Text))
            Assert.True(DirectCast(ControlOf(form, "chbScroll"), CheckBox).Checked)
            Assert.Equal(2, DirectCast(ControlOf(form, "rboxLEDMsg"), RichTextBox).Lines.Length)
            Assert.Equal(controller.Port, ControlOf(form, "cmbCOM").Text)
            Assert.Equal({"Who()"}, controller.Commands())
            Assert.Contains("LEDコントローラが見つかりました。", ControlOf(form, "RichTextBox1").Text)
            ' Display 1 and Display 2 are enabled, and Stop is disabled, while the sign is idle.
            Assert.Equal({True, True, False}, ButtonsEnabled(form))
        End Sub)
    End Sub

    <Fact>
    Sub ComPort_ChoosingAnotherPortMovesToItAndTheNextStartReadsIt()
        Using first As New Controller("ttyFirst"), second As New Controller("ttySecond")
            Dim form = StartForm(first.Port)
            Dim cmbCOM = DirectCast(ControlOf(form, "cmbCOM"), ComboBox)
            ' GetPortNames lists only real serial ports, so the pty link has to be added to the
            ' list by hand.
            cmbCOM.Items.Add(second.Port) ' the board plugged in, as GetPortNames would list it
            cmbCOM.SelectedItem = second.Port
            ' Closing must clear only the port now in use: first gets nothing after Who(), and
            ' second gets Who() when it is chosen and Clear() when the form closes.
            form.Close()
            Assert.Equal({"Who()"}, first.Commands())
            Assert.Equal({"Who()", "Clear()"}, second.Commands())

            ' This new form is shown directly, without StartForm, so the ini file is not
            ' rewritten; the port it shows must be the one the previous form stored.
            Dim nextForm As New frmMain
            nextForm.Show()
            Assert.Equal(second.Port, ControlOf(nextForm, "cmbCOM").Text)
            Assert.Equal({"Who()", "Clear()", "Who()"}, second.Commands())
            nextForm.Close()
        End Using
    End Sub

    <Fact>
    Sub Display1_SendsTheFirstLineWithTheSettingsAndPreviewsIt()
        WithController("ttyDisplay1", Sub(form, controller)
            ' The second line is long, but only the first line should be sent, so the picture
            ' width stays within one or two 16-column blocks.
            ControlOf(form, "rboxLEDMsg").Text = "12" & vbLf & "a second line, far longer than the first one"
            ControlOf(form, "cmbLEDCnt").Text = "6"
            ControlOf(form, "cmbBright").Text = "12"
            ControlOf(form, "tboxScrlSpeed").Text = "10"
            ControlOf(form, "tboxScrlDelay").Text = "2"
            ControlOf(form, "tboxScrlInterval").Text = "0.5"
            ClickOn(form, "btnDisplay1")

            Dim commands = controller.Commands()
            Dim picture = controller.Pictures().Single()
            Assert.Equal({"Who()", "Clear()", "SetLEDCnt(06)", "SetBright(12)", "SetScroll(ON ,00100,00200,00050,-0001)"}, commands.Take(5))
            Assert.Equal("Display()", commands.Last())
            ' Each SetLCode carries one 16-column block, so the number sent must equal the printed
            ' row width divided by 16.
            Assert.Equal(picture(0).Length \ 16, commands.Where(Function(c) c.StartsWith("SetLCode(")).Count)
            Assert.InRange(picture(0).Length, 16, 32)
            Assert.Contains(picture, Function(row) row.Contains("#"))

            ' The preview strip shows the same picture, black on white.
            Dim preview As New Bitmap(512, 16)
            ' Only the first 16 rows of the 512-pixel strip are compared; columns past the
            ' picture's width are not checked.
            ControlOf(form, "PictureBox1").DrawToBitmap(preview, New Rectangle(0, 0, 512, 16))
            For y = 0 To 15
                For x = 0 To picture(y).Length - 1
                    ' A lit cell ('#') must be a pixel whose red channel is 0, and a dark cell
                    ' must be a pixel whose red channel is not 0.
                    Assert.Equal(picture(y)(x) = "#"c, preview.GetPixel(x, y).R = 0)
                Next
            Next
            ' While Display 1 runs, only Stop is enabled.
            Assert.Equal({False, False, True}, ButtonsEnabled(form))
        End Sub)
    End Sub

    <Fact>
    Sub Display2_ShowsEachLineInTurnUntilStop()
        WithController("ttyDisplay2", Sub(form, controller)
            ' The empty middle line must be skipped: pictures 0 and 2 are equal, so the form wraps
            ' from CD back to AB with no blank picture between them.
            ControlOf(form, "rboxLEDMsg").Text = "AB" & vbLf & vbLf & "CD"
            ControlOf(form, "cmbLEDCnt").Text = "2"
            ControlOf(form, "tboxScrlSpeed").Text = "1"
            ControlOf(form, "tboxScrlDelay").Text = "0"
            ControlOf(form, "tboxScrlInterval").Text = "0"
            ControlOf(form, "tboxScrlCnt").Text = "2"
            ' Stop is clicked once the third line has gone up, i.e. the first line again.
            Dim started = Date.Now
            ' This timer ticks on the UI thread, so it can only click Stop while the Display 2
            ' click is letting window messages run. The 60-second limit ends the wait if three
            ' pictures never appear.
            Dim stopper As New Timer With {.Interval = 50}
            AddHandler stopper.Tick, Sub()
                                         If controller.Pictures().Count >= 3 OrElse (Date.Now - started).TotalSeconds > 60 Then
                                             stopper.Stop()
                                             ClickOn(form, "btnStop")
                                         End If
                                     End Sub
            stopper.Start()
            ClickOn(form, "btnDisplay2")

            Dim commands = controller.Commands()
            Dim pictures = controller.Pictures()
            ' A fourth picture may already be sent between the third Display() and the Stop click,
            ' so 3 or 4 pictures are accepted.
            Assert.InRange(pictures.Count, 3, 4)
            Assert.Equal(pictures(0), pictures(2))
            Assert.NotEqual(pictures(0), pictures(1))
            Assert.Contains("SetScroll(ON ,00010,00000,00000,00002)", commands)
            ' Each scroll runs (32 + 2 x 16) steps of 1 ms twice; ReadStatus is asked until Idle.
            Assert.InRange(commands.Where(Function(c) c = "ReadStatus()").Count, pictures.Count + 1, 1000)
            Assert.Equal("Clear()", commands.Last())
            Assert.Equal({True, True, False}, ButtonsEnabled(form))
        End Sub)
    End Sub

    <Fact>
    Sub Stop_AfterDisplay1ClearsTheSignAndEnablesTheButtons()
        WithController("ttyStop", Sub(form, controller)
            ClickOn(form, "btnDisplay1")
            ClickOn(form, "btnStop")
            Dim commands = controller.Commands()
            ' Only the last two commands are checked, because the SetLCode lines in between depend
            ' on the font.
            Assert.Equal({"Display()", "Clear()"}, commands.Skip(commands.Count - 2))
            Assert.Equal({True, True, False}, ButtonsEnabled(form))
        End Sub)
    End Sub

    <Fact>
    Sub Open_LoadsTheSettingsAndTheMessageLines()
        Dim ledFile = IO.Path.Combine(IO.Path.GetTempPath(), "open.led")
        ' The file pairs each parenthesised key with the value on the line after it; the message
        ' count line is followed by exactly that many message lines.
        IO.File.WriteAllLines(ledFile, {"[LEDSign]", "(Ver 0.1)", "(COM番号)", "/dev/ttyNone", "(LED数)", "16",
            "(明るさ)", "2", "(スクロール)", "OFF", "(スクロール回数)", "3", "(スクロール速度)", "40", "(Delay)", "2",
            "(Interval)", "4", "(フォント)", "ＭＳ 明朝", "(表示メッセージ行数)", "2", "(表示メッセージ)", "first", "second"})
        WithoutController(Sub(form)
            GiveFileName(form, ledFile)
            form.LoadFile()
            Assert.Equal({"16", "2", "3", "40", "2", "4", "ＭＳ 明朝"}, SettingNames.Select(Function(name) ControlOf(form, name).Text))
            Assert.False(DirectCast(ControlOf(form, "chbScroll"), CheckBox).Checked)
            Assert.Equal({"first", "second"}, DirectCast(ControlOf(form, "rboxLEDMsg"), RichTextBox).Lines)

            ' Cancelling a second 開く keeps the edits.
            ControlOf(form, "rboxLEDMsg").Text = "edited"
            ' ClickOn does not return while the open dialog is modal. This timer closes every form
            ' other than the main one, which stands for pressing Cancel.
            Dim canceller As New Timer With {.Interval = 200}
            AddHandler canceller.Tick, Sub()
                                           ' The list is copied before any dialog is closed,
                                           ' because closing a form changes Application.OpenForms.
                                           For Each dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot form).ToList()
                                               canceller.Stop()
                                               dialog.Close()
                                           Next
                                       End Sub
            canceller.Start()
            ClickOn(form, "menuOpen")
            Assert.Equal("edited", ControlOf(form, "rboxLEDMsg").Text)
        End Sub)
    End Sub

    <Fact>
    Sub Save_WritesTheSettingsAndTheMessageLines()
        Dim ledFile = IO.Path.Combine(IO.Path.GetTempPath(), "save.led")
        WithoutController(Sub(form)
            ControlOf(form, "rboxLEDMsg").Text = "first" & vbLf & "second"
            ControlOf(form, "cmbLEDCnt").Text = "8"
            ControlOf(form, "tboxScrlDelay").Text = "3"
            DirectCast(ControlOf(form, "chbScroll"), CheckBox).Checked = False
            GiveFileName(form, ledFile)
            ClickOn(form, "menuSave")
            ' Values the test did not change keep their defaults, and the port comes from the ini
            ' file that WithoutController wrote.
            Assert.Equal({"[LEDSign]", "(Ver 0.1)", "(COM番号)", "/dev/ttyNone", "(LED数)", "8", "(明るさ)", "8",
                "(スクロール)", "OFF", "(スクロール回数)", "1", "(スクロール速度)", "20", "(Delay)", "3", "(Interval)", "1",
                "(フォント)", "ＭＳ Ｐゴシック", "(表示メッセージ行数)", "2", "(表示メッセージ)", "first", "second"}, IO.File.ReadAllLines(ledFile))
        End Sub)
    End Sub

    <Fact>
    Sub Quit_ClosingTheWindowClearsTheSign()
        Using controller As New Controller("ttyQuit")
            ' Just starting and closing the form must send Clear() after Who().
            StartForm(controller.Port).Close()
            Assert.Equal({"Who()", "Clear()"}, controller.Commands())
        End Using
    End Sub

    <Fact>
    Sub Display_WithoutAMessageSaysSoAndSendsNothing()
        WithController("ttyEmpty", Sub(form, controller)
            ' Both buttons are clicked, and the log line is expected once for each click.
            ControlOf(form, "rboxLEDMsg").Text = ""
            ClickOn(form, "btnDisplay1")
            ClickOn(form, "btnDisplay2")
            Assert.Equal(2, ControlOf(form, "RichTextBox1").Text.Split(vbLf).Count(Function(line) line.StartsWith("表示メッセージがありません。")))
            Assert.Equal({"Who()"}, controller.Commands())
        End Sub)
    End Sub

    <Fact>
    Sub Display_WithScrollSettingsThatAreNotNumbersSaysSoAndEnablesTheButtons()
        WithController("ttyBadScroll", Sub(form, controller)
            ' An empty delay and, further down, a speed of 0 must both be refused before any
            ' SetScroll is sent. Clear() is still expected as the last command.
            ControlOf(form, "tboxScrlDelay").Text = ""
            ClickOn(form, "btnDisplay1")
            Assert.Equal({True, True, False}, ButtonsEnabled(form))
            ControlOf(form, "tboxScrlDelay").Text = "1"
            ControlOf(form, "tboxScrlSpeed").Text = "0"
            ClickOn(form, "btnDisplay2")
            Assert.Equal({True, True, False}, ButtonsEnabled(form))
            Assert.Equal(2, ControlOf(form, "RichTextBox1").Text.Split(vbLf).Count(Function(line) line.StartsWith("スクロールの設定が正しくありません。")))
            Dim commands = controller.Commands()
            Assert.DoesNotContain(commands, Function(c) c.StartsWith("SetScroll("))
            Assert.Equal("Clear()", commands.Last())
        End Sub)
    End Sub

    <Fact>
    Sub Display_ShowsAReplyThatIsNotOK()
        WithController("ttyRefuse", Sub(form, controller)
            ControlOf(form, "cmbLEDCnt").Text = "40"
            ClickOn(form, "btnDisplay1")
            Assert.Contains("SetLEDCnt(40)", controller.Commands())
            Assert.Contains("NG:SetLEDCnt", ControlOf(form, "RichTextBox1").Text)
            Assert.DoesNotContain("NG:SetBright", ControlOf(form, "RichTextBox1").Text)
        End Sub)
    End Sub

    <Fact>
    Sub Open_RefusesAFileThatIsNotLEDSignOrCannotBeRead()
        Dim otherFile = IO.Path.Combine(IO.Path.GetTempPath(), "other.led")
        IO.File.WriteAllLines(otherFile, {"[Other]", "(LED数)", "16"})
        WithoutController(Sub(form)
            GiveFileName(form, otherFile)
            form.LoadFile()
            Assert.Contains("LEDSignファイルではありません。", ControlOf(form, "RichTextBox1").Text)
            ' A refused file must leave the default LED count of 4 unchanged.
            Assert.Equal("4", ControlOf(form, "cmbLEDCnt").Text)
            GiveFileName(form, IO.Path.Combine(IO.Path.GetTempPath(), "missing.led"))
            form.LoadFile()
            Assert.Contains("ファイルを読み込めません。", ControlOf(form, "RichTextBox1").Text)
        End Sub)
    End Sub

    <Fact>
    Sub Start_WithoutAControllerDisablesTheDisplayButtons()
        WithoutController(Sub(form)
            Assert.Contains("/dev/ttyNoneを開けません。", ControlOf(form, "RichTextBox1").Text)
            Assert.Equal({False, False, False}, ButtonsEnabled(form))
        End Sub)
        Using controller As New Controller("ttySilent")
            ' The port opens, but nothing reads it.
            Process.Start("kill", "-STOP " & controller.ProcessId).WaitForExit()
            Dim form = StartForm(controller.Port)
            Assert.Contains("LEDコントローラがありません。", ControlOf(form, "RichTextBox1").Text)
            Assert.Equal({False, False, False}, ButtonsEnabled(form))
            form.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes LEDSign.ini naming the port, as the last COM番号 choice did, and shows a new frmMain.
    ''' </summary>
    Function StartForm(ByVal port As String) As frmMain
        ' The header lines come before the port value, so the form's ini reader sees the same
        ' layout the form itself writes.
        IO.File.WriteAllLines(IniPath, {"[LEDSign]", "(Ver 0.1)", "(設定ファイル)", "(COM番号)", port})
        Dim form As New frmMain
        form.Show()
        Return form
    End Function

    Private Sub WithController(ByVal portName As String, ByVal test As Action(Of frmMain, Controller))
        Using controller As New Controller(portName)
            Dim form = StartForm(controller.Port)
            Try
                test(form, controller)
            Finally
                form.Close()
            End Try
        End Using
    End Sub

    Private Sub WithoutController(ByVal test As Action(Of frmMain))
        Dim form = StartForm("/dev/ttyNone")
        Try
            test(form)
        Finally
            form.Close()
        End Try
    End Sub

    Shared Function ControlOf(ByVal form As frmMain, ByVal name As String) As Control
        ' The string indexer searches only the form's direct children and returns Nothing for a
        ' name it does not find.
        Return form.Controls(name)
    End Function

    ''' <summary>
    ''' Whether 表示１, 表示２ and Stop are enabled.
    ''' </summary>
    Shared Function ButtonsEnabled(ByVal form As frmMain) As Boolean()
        ' The result is always in the order Display 1, Display 2, Stop, which matches the expected
        ' arrays in the tests.
        Return {"btnDisplay1", "btnDisplay2", "btnStop"}.Select(Function(name) ControlOf(form, name).Enabled).ToArray()
    End Function

    ''' <summary>
    ''' Clicks a button, or a ファイル menu item, found by name.
    ''' </summary>
    Shared Sub ClickOn(ByVal form As frmMain, ByVal name As String)
        ' A name that is not a direct control is looked up in the first menu's drop-down list. A
        ' control found here that is not a Button makes the DirectCast throw.
        If form.Controls.ContainsKey(name) Then
            DirectCast(form.Controls(name), Button).PerformClick()
        Else
            DirectCast(form.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(name).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Stands for the file dialog's answer, which a test cannot give.
    ''' </summary>
    Shared Sub GiveFileName(ByVal form As frmMain, ByVal fileName As String)
        ' If the private field is renamed, GetField returns Nothing and SetValue throws, so the
        ' test fails instead of silently opening a dialog.
        GetType(frmMain).GetField("MyFileName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, fileName)
    End Sub
End Class

''' <summary>
''' Runs the LED controller stand-in on a pty linked at a name in the temp folder and keeps what it prints.
''' </summary>
Class Controller
    Implements IDisposable

    ''' <summary>
    ''' Port is the link path in the temp folder; the form opens this path as its serial port.
    ''' </summary>
    Public ReadOnly Port As String
    ReadOnly Output As New List(Of String)
    ReadOnly Proc As Process

    Sub New(ByVal name As String)
        Port = IO.Path.Combine(IO.Path.GetTempPath(), name)
        ' Both paths are quoted because the temp folder or the build folder may contain spaces.
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LEDController.exe") & """ """ & Port & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Proc = Process.Start(info)
        Dim reader As New Threading.Thread(Sub()
                                               Dim line = Proc.StandardOutput.ReadLine()
                                               While line IsNot Nothing
                                                   SyncLock Output
                                                       Output.Add(line)
                                                   End SyncLock
                                                   line = Proc.StandardOutput.ReadLine()
                                               End While
                                           End Sub)
        reader.IsBackground = True
        reader.Start()
        ' The stand-in's first line says that the link stands.
        For i = 1 To 100
            If Printed().Count > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    ReadOnly Property ProcessId As Integer
        Get
            Return Proc.Id
        End Get
    End Property

    ''' <summary>
    ''' Returns a copy, so callers can enumerate it while the reader thread keeps adding lines.
    ''' </summary>
    Function Printed() As List(Of String)
        SyncLock Output
            Return New List(Of String)(Output)
        End SyncLock
    End Function

    ''' <summary>
    ''' The commands the stand-in got, once it has printed all that came.
    ''' </summary>
    Function Commands() As List(Of String)
        ' The 200 ms pause gives the reader thread time to catch replies to the last command;
        ' Pictures pauses in the same way.
        Threading.Thread.Sleep(200)
        ' Only command echoes end with ')'. Picture rows contain only '#' and '.', and the
        ' start-up line ends with the pty name.
        Return Printed().Where(Function(line) line.EndsWith(")")).ToList()
    End Function

    ''' <summary>
    ''' The pictures it printed, 16 rows each, one for each Display().
    ''' </summary>
    Function Pictures() As List(Of String())
        Threading.Thread.Sleep(200)
        Dim lines = Printed()
        Return Enumerable.Range(0, lines.Count).Where(Function(i) lines(i) = "Display()" AndAlso i + 16 < lines.Count).
            Select(Function(i) lines.Skip(i + 1).Take(16).ToArray()).ToList()
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Proc.Kill()
        Proc.WaitForExit()
        IO.File.Delete(Port)
    End Sub
End Class
