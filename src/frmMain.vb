' A Windows form that drives an LED sign controller over a serial port and keeps its settings in
' ".led" files. On load it fills the port list, reopens the port named in an ini file in the temp
' folder, and checks the device with a "Who()" handshake. Each message line is drawn into a shared
' 1024×16 bitmap, which GetLCode packs into "SetLCode(...)" strings. The display handlers then
' send Clear, SetLEDCnt, SetBright, SetScroll, the codes and Display, in that order, and check
' each reply with CheckAns. The repeat mode loops on the UI thread, and DoEvents lets
' btnStop_Click end it through DoDisplay2.
Imports System.IO.Ports
Imports System.Text
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' Replaced by each Open232C call. cmbCOM_SelectedIndexChanged closes the old port before the
    ''' new one is opened.
    ''' </summary>
    Dim port1 As SerialPort ' シリアルポート操作クラスを生成
    Dim Bitmap1 As Bitmap = Nothing
    ''' <summary>
    ''' True only while btnDisplay2_Click is looping. btnStop_Click and frmMain_FormClosed clear it,
    ''' and the loop sees the change after its DoEvents calls.
    ''' </summary>
    Dim DoDisplay2 As Boolean
    ''' <summary>
    ''' Stays False until frmMain_Load has finished, so that filling cmbCOM during load does not
    ''' reopen the port or rewrite the ini file.
    ''' </summary>
    Dim FormLoad As Boolean = False
    ''' <summary>
    ''' Path of the current .led file. It stays Nothing until a dialog sets it, and Nothing compares
    ''' equal to "" in VB.
    ''' </summary>
    Dim MyFileName As String

    ''' <summary>
    ''' Opens the port named in cmbCOM at 460800 baud, 8N1, then sends "Who()". The display buttons
    ''' are enabled only if the reply is exactly "OK:LEDSign". Any exception, such as a bad or busy
    ''' port name, disables them.
    ''' </summary>
    Private Sub Open232C()
        Try
            port1 = New SerialPort(cmbCOM.Text, 460800, Parity.None, 8, StopBits.One) ' ポート名／ボーレート／パリティ／データビット／ストップビットを設定
            port1.Open() ' ポートを開く
            port1.DiscardInBuffer() ' 受信バッファーをクリア
            ' These lines are raised only after the port has been opened and its input buffer
            ' discarded.
            port1.DtrEnable = True
            port1.RtsEnable = True

            Dim WhoCmd As String
            Dim i As Integer

            ' The command is written one character at a time, with a 7 ms sleep after each
            ' character.
            WhoCmd = "Who()"
            For i = 0 To WhoCmd.Length - 1
                port1.Write(WhoCmd.ToCharArray, i, 1)
                System.Threading.Thread.Sleep(7)
            Next i

            Dim Ans As String

            ' The expected reply "OK:LEDSign" is 10 characters long, so ReadCOM waits for at least
            ' 10 bytes. If they do not arrive, it returns "" and the controller is reported as
            ' missing.
            Ans = ReadCOM(port1, 10)
            If (Ans = "OK:LEDSign") Then
                RichTextBox1.AppendText("LEDコントローラが見つかりました。" & vbCrLf)
                btnDisplay1.Enabled = True
                btnDisplay2.Enabled = True
            Else
                RichTextBox1.AppendText("LEDコントローラがありません。" & vbCrLf)
                btnDisplay1.Enabled = False
                btnDisplay2.Enabled = False
            End If
        Catch ex As Exception
            ' The Catch also covers failures during the handshake, so a port that opened but then
            ' threw is reported in the same way.
            RichTextBox1.AppendText(cmbCOM.Text & "を開けません。" & vbCrLf)
            btnDisplay1.Enabled = False
            btnDisplay2.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Sets the default scroll and display values and the sample message, then creates the bitmap.
    ''' It then picks a port: the first one found, overridden by the one saved in the ini file.
    ''' Open232C runs only after that choice is made, and FormLoad is set last.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RichTextBox1.AppendText(".NET Framework = " & System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion() & vbCrLf)

        btnStop.Enabled = False

        cmbLEDCnt.Text = "4"
        cmbBright.Text = "8"
        chbScroll.Checked = True
        tboxScrlSpeed.Text = "20"
        tboxScrlDelay.Text = "1"
        tboxScrlInterval.Text = "1"
        ' The integer 1 is converted implicitly to the text "1".
        tboxScrlCnt.Text = 1
        cmbFont.Text = "ＭＳ Ｐゴシック"

        rboxLEDMsg.AppendText("■STM32搭載のマイコンボード【STBee】です。" & vbCrLf)
        rboxLEDMsg.AppendText("■今世界的に人気が高いARM社のCortex-M3コアを採用しております。")

        ' The bitmap is 1024 pixels wide, which gives 64 blocks of 16 columns in GetLCode. It is
        ' 16 pixels high, one bit per row.
        Bitmap1 = New Bitmap(1024, 16)

        'get the current port names to display
        Dim ports() As String = SerialPort.GetPortNames
        Dim port As String
        Dim i As Integer

        cmbCOM.Items.Clear()

        ' add the results to the UI
        For Each port In ports
            cmbCOM.Items.Add(port)
        Next

        ' If there are no ports, the combo box text stays empty and Open232C will fail and disable
        ' the display buttons.
        If ports.Length > 0 Then cmbCOM.Text = ports(0)

        '前回のCOM番号を読む
        Dim contents As ArrayList = New ArrayList
        Dim reader As System.IO.TextReader
        Try
            ' The ini file holds lines in "key line, then value line" form. IndexOf matches a
            ' whole line exactly, and the value is read from the line that follows.
            If File.Exists(Path.GetTempPath() & "LEDSign.ini") = True Then
                reader = My.Computer.FileSystem.OpenTextFileReader(Path.GetTempPath() & "LEDSign.ini", System.Text.Encoding.Default)
                While reader.Peek <> -1
                    contents.Add(reader.ReadLine())
                End While
                reader.Close()
                ' A missing key gives -1, which the i > 0 test skips. In a file written by
                ' cmbCOM_SelectedIndexChanged, the key never sits at index 0 because "[LEDSign]"
                ' is the first line.
                i = contents.IndexOf("(COM番号)")
                If (i > 0) Then
                    cmbCOM.Text = contents.Item(i + 1)
                End If
            End If
        Catch ex As Exception
            RichTextBox1.AppendText("LEDSign.iniを読み込めません。" & vbCrLf)
        End Try

        Open232C()

        FormLoad = True
    End Sub

    ''' <summary>
    ''' Clearing DoDisplay2 makes a running repeat loop leave at its next check. If the port is
    ''' open, a final "Clear()" blanks the sign.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Integer
        Dim ClearCmd As String

        DoDisplay2 = False

        If port1 IsNot Nothing AndAlso port1.IsOpen = True Then
            ClearCmd = "Clear()"
            For i = 0 To ClearCmd.Length - 1
                port1.Write(ClearCmd.ToCharArray, i, 1)
                System.Threading.Thread.Sleep(7)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Polls BytesToRead up to 101 times with 1 ms sleeps, which takes roughly 100 ms or more. It
    ''' returns "" if fewer than ExpCnt bytes ever arrive. The port is not changed, so ByRef has no
    ''' effect here.
    ''' </summary>
    Private Function ReadCOM(ByRef port As SerialPort, ByVal ExpCnt As Integer) As String
        Dim cnt As Integer
        Dim readbuf(1024) As Byte
        Dim readCnt As Integer
        Dim str As String = ""
        Dim retry As Integer

        retry = 0
        Do
            cnt = port.BytesToRead
            If cnt >= ExpCnt Then
                ' Once ExpCnt bytes are present, it reads everything buffered, up to 1024 bytes,
                ' so the result can be longer than ExpCnt. The bytes are decoded as Shift_JIS.
                readCnt = port.Read(readbuf, 0, 1024)
                str = Encoding.GetEncoding("Shift_JIS").GetString(readbuf, 0, readCnt)
                Exit Do
            End If
            System.Threading.Thread.Sleep(1)
            retry = retry + 1
        Loop While retry <= 100

        Return str
    End Function

    ''' <summary>
    ''' Waits for a reply of at least 2 bytes. A reply starting with "OK" is accepted silently, and
    ''' any other reply is written to the log.
    ''' </summary>
    Private Sub CheckAns(ByRef port As SerialPort)
        Dim Ans As String

        Ans = ReadCOM(port, 2)
        ' A timeout gives "", which fails this test, so a missing reply is not logged.
        If Ans.Length >= 2 Then
            If (Ans(0) = "O") And (Ans(1) = "K") Then
            Else
                RichTextBox1.AppendText(Ans & vbCrLf)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders one message line into Bitmap1 and returns its LED codes in LCode, one string per
    ''' 16-column block. The line's index into rboxLEDMsg.Lines must be valid. The bitmap is then
    ''' recoloured and the picture boxes are repainted to show the result.
    ''' </summary>
    Private Sub GetLCode(ByVal line As Integer, ByRef LCode As ArrayList)
        Dim g As Graphics
        Dim f As Font
        Dim x, i, j, k As Integer
        Dim sum(16) As Integer
        Dim a As Color
        Dim str As String

        'ビットマップファイル作成
        g = Graphics.FromImage(Bitmap1)
        f = New Font(cmbFont.Text, 12)
        ' The bitmap is blanked first, so nothing from the previous line is left over. Text wider
        ' than 1024 pixels is cut off.
        g.FillRectangle(Brushes.Black, 0, 0, 1024, 16)
        g.DrawString(rboxLEDMsg.Lines(line), f, Brushes.Red, 0, 0)

        'LEDコード作成
        LCode.Clear()
        ' Each row j of a block becomes a 16-bit number, with the leftmost pixel (i = 0) as the
        ' high bit. For example, if only the leftmost pixel is lit, the value is 1 << 15 = 32768.
        For x = 0 To 64 - 1
            For j = 0 To 16 - 1
                sum(j) = 0
                For i = 0 To 16 - 1
                    sum(j) = sum(j) << 1
                    a = Bitmap1.GetPixel(x * 16 + i, j)
                    k = a.R
                    ' Any red at all counts as lit, so the soft edges of the red text are lit as
                    ' well. Lit pixels are then painted black and unlit ones white, so the preview
                    ' shows black on white.
                    If k > 0 Then
                        Bitmap1.SetPixel(x * 16 + i, j, Color.Black)
                        sum(j) = sum(j) + 1
                    Else
                        Bitmap1.SetPixel(x * 16 + i, j, Color.White)
                    End If
                Next i
            Next j
            str = ""
            For j = 0 To 16 - 1
                ' D5 pads each row to five digits, and the largest value is 65535. A block is
                ' therefore 16 values joined by commas, 95 characters in all.
                str = str & sum(j).ToString("D5")
                If j <> 16 - 1 Then
                    str = str & ","
                End If
            Next j
            LCode.Add(str)
        Next x

        '後ろの空白部を削除
        For j = LCode.Count - 1 To 0 Step -1
            ' Only trailing blank blocks are removed, so blank blocks between characters are still
            ' sent. An empty line gives no blocks at all.
            If LCode(j) = "00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000,00000" Then
                LCode.RemoveAt(j)
            Else
                Exit For
            End If
        Next j

        ' DoEvents lets the picture boxes repaint right away, even while a display loop is
        ' running.
        PictureBox1.Invalidate()
        PictureBox2.Invalidate()
        Application.DoEvents()
        f.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Sends only the first line, once. SetScroll gets a fixed final value of "-0001" instead of
    ''' the scroll count. The display buttons stay disabled until btnStop_Click sends Clear and
    ''' enables them again.
    ''' </summary>
    Private Sub btnDisplay1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplay1.Click
        Dim i, j As Integer
        Dim contents As ArrayList = New ArrayList
        Dim str As String
        Dim Num As Integer
        Dim TNum As String
        Dim ScrlSpeed, Delay, Interval As String

        '行がない場合
        If rboxLEDMsg.Lines.Count() = 0 Then
            RichTextBox1.AppendText("表示メッセージがありません。" & vbCrLf)
            Exit Sub
        End If

        RichTextBox1.AppendText("1行目のみ表示します。" & vbCrLf)
        btnDisplay1.Enabled = False
        btnDisplay2.Enabled = False

        ' If the first line is empty, nothing is sent. btnStop is still enabled and is then the
        ' only way to re-enable the display buttons.
        If rboxLEDMsg.Lines(0) <> "" Then
            GetLCode(0, contents)

            str = "Clear()"
            For i = 0 To str.Length - 1
                port1.Write(str.ToCharArray, i, 1)
                System.Threading.Thread.Sleep(7)
            Next i
            CheckAns(port1)

            ' CInt throws if the combo box text is not numeric. Unlike the scroll settings, this
            ' conversion is not inside a Try.
            Num = CInt(cmbLEDCnt.Text) : TNum = Num.ToString("D2")
            str = "SetLEDCnt(" & TNum & ")"
            For i = 0 To str.Length - 1
                port1.Write(str.ToCharArray, i, 1)
            Next i
            CheckAns(port1)

            Num = CInt(cmbBright.Text) : TNum = Num.ToString("D2")
            str = "SetBright(" & TNum & ")"
            For i = 0 To str.Length - 1
                port1.Write(str.ToCharArray, i, 1)
            Next i
            CheckAns(port1)

            Try
                ' The speed box is multiplied by 10. For example, 20 gives 200, which is sent as
                ' "00200".
                Num = CInt(tboxScrlSpeed.Text) * 10 : ScrlSpeed = Num.ToString("D5")
                ' Delay and interval are sent as counts of scroll steps rather than seconds. For
                ' example, 1 s at speed 20 gives 1000 / 20 = 50, sent as "00050". A speed of 0, or
                ' text that is empty or not numeric, makes these conversions throw. The Catch says so
                ' and enables the display buttons again.
                Num = CInt(Double.Parse(tboxScrlDelay.Text) * 1000 / CInt(tboxScrlSpeed.Text)) : Delay = Num.ToString("D5")
                Num = CInt(Double.Parse(tboxScrlInterval.Text) * 1000 / CInt(tboxScrlSpeed.Text)) : Interval = Num.ToString("D5")
            Catch ex As Exception
                RichTextBox1.AppendText("スクロールの設定が正しくありません。" & vbCrLf)
                btnDisplay1.Enabled = True
                btnDisplay2.Enabled = True
                Exit Sub
            End Try

            If chbScroll.Checked = True Then
                ' The string "ON " includes a trailing space, so that ON and OFF have the same
                ' width.
                str = "SetScroll(ON ," & ScrlSpeed & "," & Delay & "," & Interval & ",-0001)"
            Else
                str = "SetScroll(OFF," & ScrlSpeed & "," & Delay & "," & Interval & ",-0001)"
            End If
            For i = 0 To str.Length - 1
                port1.Write(str.ToCharArray, i, 1)
            Next i
            CheckAns(port1)

            ' Each 16-column block is sent as its own command, and the reply is checked before the
            ' next block is sent.
            For j = 0 To contents.Count - 1
                str = "SetLCode(" & contents(j) & ")"
                For i = 0 To str.Length - 1
                    port1.Write(str.ToCharArray, i, 1)
                Next i
                CheckAns(port1)
            Next j

            str = "Display()"
            For i = 0 To str.Length - 1
                port1.Write(str.ToCharArray, i, 1)
            Next i
            CheckAns(port1)
        End If
        ' btnStop is the only control enabled after sending, so it must be used before the next
        ' display.
        btnStop.Enabled = True

        contents.Clear()
    End Sub

    ''' <summary>
    ''' Cycles through every non-empty line until DoDisplay2 is cleared. For each line it sends the
    ''' same sequence as btnDisplay1_Click, but with the scroll count from tboxScrlCnt. It then
    ''' waits for the line to finish before moving to the next one.
    ''' </summary>
    Private Sub btnDisplay2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplay2.Click
        Dim i, j, Row As Integer
        Dim contents As ArrayList = New ArrayList
        Dim str As String
        Dim Num As Integer
        Dim TNum As String
        Dim ScrlSpeed, Delay, Interval, Cnt As String

        '行がない場合
        If rboxLEDMsg.Lines.Count() = 0 Then
            RichTextBox1.AppendText("表示メッセージがありません。" & vbCrLf)
            Exit Sub
        End If

        RichTextBox1.AppendText("各行を繰り返し表示します。" & vbCrLf)
        btnDisplay1.Enabled = False
        btnDisplay2.Enabled = False
        btnStop.Enabled = True

        ' Everything from here on runs on the UI thread. Only the DoEvents calls inside the loop
        ' let btnStop_Click run.
        DoDisplay2 = True
        While DoDisplay2 = True
            For Row = 0 To (rboxLEDMsg.Lines.Count - 1)
                If rboxLEDMsg.Lines(Row) <> "" Then
                    ' Lines are read again on every pass, so edits made during the loop take
                    ' effect on the next line.
                    GetLCode(Row, contents)

                    str = "Clear()"
                    For i = 0 To str.Length - 1
                        port1.Write(str.ToCharArray, i, 1)
                        System.Threading.Thread.Sleep(7)
                    Next i
                    CheckAns(port1)

                    Num = CInt(cmbLEDCnt.Text) : TNum = Num.ToString("D2")
                    str = "SetLEDCnt(" & TNum & ")"
                    For i = 0 To str.Length - 1
                        port1.Write(str.ToCharArray, i, 1)
                    Next i
                    CheckAns(port1)

                    Num = CInt(cmbBright.Text) : TNum = Num.ToString("D2")
                    str = "SetBright(" & TNum & ")"
                    For i = 0 To str.Length - 1
                        port1.Write(str.ToCharArray, i, 1)
                    Next i
                    CheckAns(port1)

                    Try
                        Num = CInt(tboxScrlSpeed.Text) * 10 : ScrlSpeed = Num.ToString("D5")
                        Num = CInt(Double.Parse(tboxScrlDelay.Text) * 1000 / CInt(tboxScrlSpeed.Text)) : Delay = Num.ToString("D5")
                        Num = CInt(Double.Parse(tboxScrlInterval.Text) * 1000 / CInt(tboxScrlSpeed.Text)) : Interval = Num.ToString("D5")
                        ' For example, a count of 1 is sent as "00001". A bad value in any of
                        ' these boxes ends the loop through DispEnd.
                        Num = CInt(tboxScrlCnt.Text) : Cnt = Num.ToString("D5")
                    Catch ex As Exception
                        RichTextBox1.AppendText("スクロールの設定が正しくありません。" & vbCrLf)
                        btnStop.Enabled = False
                        DoDisplay2 = False
                        GoTo DispEnd
                    End Try

                    If chbScroll.Checked = True Then
                        str = "SetScroll(ON ," & ScrlSpeed & "," & Delay & "," & Interval & "," & Cnt & ")"
                    Else
                        str = "SetScroll(OFF," & ScrlSpeed & "," & Delay & "," & Interval & "," & Cnt & ")"
                    End If
                    For i = 0 To (str.Length - 1)
                        port1.Write(str.ToCharArray, i, 1)
                    Next i
                    CheckAns(port1)

                    For j = 0 To (contents.Count - 1)
                        str = "SetLCode(" & contents(j) & ")"
                        For i = 0 To str.Length - 1
                            port1.Write(str.ToCharArray, i, 1)
                        Next i
                        CheckAns(port1)
                        ' Stop is checked after each block, so a long line can be abandoned
                        ' partway through sending.
                        Application.DoEvents()
                        If DoDisplay2 = False Then
                            GoTo DispEnd
                        End If
                    Next j

                    str = "Display()"
                    For i = 0 To (str.Length - 1)
                        port1.Write(str.ToCharArray, i, 1)
                    Next i
                    CheckAns(port1)

                    If (chbScroll.Checked = True) Then
                        ' While scrolling, "ReadStatus()" is polled until a reply starts with
                        ' "Idle", for up to 10001 tries, each with at least a 4-byte read timeout.
                        For i = 0 To 10000
                            str = "ReadStatus()"
                            For j = 0 To str.Length - 1
                                port1.Write(str.ToCharArray, j, 1)
                                System.Threading.Thread.Sleep(7)
                            Next j
                            TNum = ReadCOM(port1, 4)
                            If TNum.Length >= 4 Then
                                If (TNum(0) = "I") And (TNum(1) = "d") And (TNum(2) = "l") And (TNum(3) = "e") Then
                                    Exit For
                                End If
                            End If
                            Application.DoEvents()
                            If DoDisplay2 = False Then
                                GoTo DispEnd
                            End If
                        Next i
                    Else
                        ' Without scrolling, each line is held for 30 × 100 ms, about 3 seconds.
                        For i = 0 To 30 - 1
                            System.Threading.Thread.Sleep(100)
                            Application.DoEvents()
                            If DoDisplay2 = False Then
                                GoTo DispEnd
                            End If
                        Next i
                    End If

                End If
            Next Row
            Application.DoEvents()
        End While

' Every exit path from the loop comes here. It blanks the sign and re-enables the display buttons.
DispEnd:
        str = "Clear()"
        For i = 0 To str.Length - 1
            port1.Write(str.ToCharArray, i, 1)
            System.Threading.Thread.Sleep(7)
        Next i
        CheckAns(port1)

        btnDisplay1.Enabled = True
        btnDisplay2.Enabled = True

        contents.Clear()

    End Sub

    ''' <summary>
    ''' During the repeat loop, it only clears DoDisplay2, and the loop's DispEnd does the Clear and
    ''' re-enabling. Otherwise it sends "Clear()" itself, which ends a btnDisplay1_Click display.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Dim i As Integer
        Dim Str As String

        btnStop.Enabled = False
        If DoDisplay2 = True Then
            DoDisplay2 = False
        Else
            Str = "Clear()"
            For i = 0 To Str.Length - 1
                port1.Write(Str.ToCharArray, i, 1)
                System.Threading.Thread.Sleep(7)
            Next i
            CheckAns(port1)

            btnDisplay1.Enabled = True
            btnDisplay2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows pixels 0 to 511 of the shared bitmap, at its full size.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If Bitmap1 IsNot Nothing Then
            e.Graphics.DrawImage(Bitmap1, 0, 0, Bitmap1.Width, Bitmap1.Height)
        End If
    End Sub

    ''' <summary>
    ''' The offset of -512 shifts the image so that this box shows the second half, pixels 512 to
    ''' 1023.
    ''' </summary>
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        If Bitmap1 IsNot Nothing Then
            e.Graphics.DrawImage(Bitmap1, -512, 0, Bitmap1.Width, Bitmap1.Height)
        End If
    End Sub

    ''' <summary>
    ''' Reads MyFileName in the key/value layout written by SaveFile. Each key that is present sets
    ''' its control, and absent keys leave their controls unchanged. The message box is always
    ''' cleared. An empty file makes Item(0) throw, which is reported by the Catch.
    ''' </summary>
    Public Sub LoadFile()
        Dim contents As ArrayList = New ArrayList
        Dim reader As System.IO.TextReader
        Dim i As Integer
        Dim num, line As Integer
        Try
            reader = My.Computer.FileSystem.OpenTextFileReader(MyFileName, System.Text.Encoding.Default)
            While reader.Peek <> -1
                contents.Add(reader.ReadLine())
            End While
            reader.Close()
            ' A file whose first line is not "[LEDSign]" is rejected before any control is
            ' changed.
            If contents.Item(0) <> "[LEDSign]" Then
                RichTextBox1.AppendText("LEDSignファイルではありません。" & vbCrLf)
                Exit Sub
            End If

            'COM番号
            i = contents.IndexOf("(COM番号)")
            ' The value of each key is the line that follows it. For example, "(LED数)" followed by
            ' "4" sets cmbLEDCnt to "4".
            If (i > 0) Then
                cmbCOM.Text = contents.Item(i + 1)
            End If

            'LED数
            i = contents.IndexOf("(LED数)")
            If (i > 0) Then
                cmbLEDCnt.Text = contents.Item(i + 1)
            End If

            '明るさ
            i = contents.IndexOf("(明るさ)")
            If (i > 0) Then
                cmbBright.Text = contents.Item(i + 1)
            End If

            'スクロール
            i = contents.IndexOf("(スクロール)")
            If (i > 0) Then
                If contents.Item(i + 1) = "ON" Then
                    chbScroll.Checked = True
                Else
                    chbScroll.Checked = False
                End If
            End If

            'スクロール回数
            i = contents.IndexOf("(スクロール回数)")
            If (i > 0) Then
                tboxScrlCnt.Text = contents.Item(i + 1)
            End If

            'スクロール速度
            i = contents.IndexOf("(スクロール速度)")
            If (i > 0) Then
                tboxScrlSpeed.Text = contents.Item(i + 1)
            End If

            'Delay
            i = contents.IndexOf("(Delay)")
            If (i > 0) Then
                tboxScrlDelay.Text = contents.Item(i + 1)
            End If

            'Interval
            i = contents.IndexOf("(Interval)")
            If (i > 0) Then
                tboxScrlInterval.Text = contents.Item(i + 1)
            End If

            'フォント
            i = contents.IndexOf("(フォント)")
            If (i > 0) Then
                cmbFont.Text = contents.Item(i + 1)
            End If

            '行数
            rboxLEDMsg.Clear()
            i = contents.IndexOf("(表示メッセージ行数)")
            If (i > 0) Then
                ' The count text is converted implicitly to an Integer. If the key is missing, num
                ' stays 0 and no lines are loaded.
                num = contents.Item(i + 1)
            End If

            '行
            If (num > 0) Then
                i = contents.IndexOf("(表示メッセージ)")
                If (i > 0) Then
                    For line = 0 To (num - 1)
                        ' The last line gets no vbCrLf, so the box does not end with an extra
                        ' empty line and the count is kept on the next save.
                        If (line = (num - 1)) Then
                            rboxLEDMsg.AppendText(contents.Item(i + 1 + line))
                        Else
                            rboxLEDMsg.AppendText(contents.Item(i + 1 + line) & vbCrLf)
                        End If
                    Next line
                End If
            End If

            contents.Clear()
        Catch ex As Exception
            RichTextBox1.AppendText("ファイルを読み込めません。" & vbCrLf)
        End Try
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' The dialog only offers .led files. A chosen name becomes MyFileName and the form title, and
    ''' is then loaded.
    ''' </summary>
    Private Sub menuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOpen.Click
        OpenFileDialog1.Filter = "ledファイル(*.led)|*.led"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyFileName = OpenFileDialog1.FileName
            Me.Text = MyFileName
        Else
            ' If the dialog is cancelled, nothing is loaded and any edits stay.
            Exit Sub
        End If

        If MyFileName <> "" Then
            LoadFile()
        End If

    End Sub

    ''' <summary>
    ''' Overwrites MyFileName with every setting as a key line followed by a value line, in the
    ''' order LoadFile searches for them. The file is written in the system default encoding, which
    ''' LoadFile also uses.
    ''' </summary>
    Public Sub SaveFile()
        Dim writer As System.IO.TextWriter
        Dim i As Integer
        Try
            writer = My.Computer.FileSystem.OpenTextFileWriter(MyFileName, False, System.Text.Encoding.Default)
            writer.WriteLine("[LEDSign]")
            writer.WriteLine("(Ver 0.1)")
            writer.WriteLine("(COM番号)")
            writer.WriteLine(cmbCOM.Text)
            writer.WriteLine("(LED数)")
            writer.WriteLine(cmbLEDCnt.Text)
            writer.WriteLine("(明るさ)")
            writer.WriteLine(cmbBright.Text)
            writer.WriteLine("(スクロール)")
            If (chbScroll.Checked = True) Then
                writer.WriteLine("ON")
            Else
                writer.WriteLine("OFF")
            End If
            writer.WriteLine("(スクロール回数)")
            writer.WriteLine(tboxScrlCnt.Text)
            writer.WriteLine("(スクロール速度)")
            writer.WriteLine(tboxScrlSpeed.Text)
            writer.WriteLine("(Delay)")
            writer.WriteLine(tboxScrlDelay.Text)
            writer.WriteLine("(Interval)")
            writer.WriteLine(tboxScrlInterval.Text)
            writer.WriteLine("(フォント)")
            writer.WriteLine(cmbFont.Text)
            writer.WriteLine("(表示メッセージ行数)")
            ' The message section is written only when there is at least one line. A count of 0
            ' makes LoadFile skip it.
            writer.WriteLine(CStr(rboxLEDMsg.Lines.Count()))
            If rboxLEDMsg.Lines.Count() > 0 Then
                writer.WriteLine("(表示メッセージ)")
                For i = 0 To (rboxLEDMsg.Lines.Count() - 1)
                    writer.WriteLine(rboxLEDMsg.Lines(i))
                Next i
            End If
            writer.Close()
        Catch ex As Exception
            RichTextBox1.AppendText("ファイルを保存できません。" & vbCrLf)
        End Try
    End Sub

    ''' <summary>
    ''' Without a file name, this falls through to Save As, so the first save always asks where to
    ''' save.
    ''' </summary>
    Private Sub menuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSave.Click
        If MyFileName = "" Then
            menuSaveAs_Click(sender, e)
        Else
            SaveFile()
        End If
    End Sub

    Private Sub menuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSaveAs.Click
        SaveFileDialog1.Filter = "ledファイル(*.led)|*.led"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            MyFileName = SaveFileDialog1.FileName
            Me.Text = MyFileName
        Else
            ' If the dialog is cancelled, nothing is saved.
            Exit Sub
        End If

        If MyFileName <> "" Then
            SaveFile()
        End If
    End Sub

    ''' <summary>
    ''' The End statement stops the program at once, so frmMain_FormClosed and its final "Clear()"
    ''' do not run here.
    ''' </summary>
    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click
        End
    End Sub

    ''' <summary>
    ''' After load has finished, choosing a port closes the old one, retries the handshake on the
    ''' new one, and saves the choice. That saved ini file is what frmMain_Load reads at the next
    ''' start.
    ''' </summary>
    Private Sub cmbCOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCOM.SelectedIndexChanged
        Dim writer As System.IO.TextWriter

        If FormLoad = True Then
            If port1.IsOpen = True Then
                port1.Close()
                port1.Dispose()
            End If
            Open232C()

            '設定を保存
            Try
                ' Only the port name is saved, under the same "(COM番号)" key that frmMain_Load
                ' looks for.
                writer = My.Computer.FileSystem.OpenTextFileWriter(Path.GetTempPath() & "LEDSign.ini", False, System.Text.Encoding.Default)
                writer.WriteLine("[LEDSign]")
                writer.WriteLine("(Ver 0.1)")
                writer.WriteLine("(設定ファイル)")
                writer.WriteLine("(COM番号)")
                writer.WriteLine(cmbCOM.Text)
                writer.Close()
            Catch ex As Exception
                RichTextBox1.AppendText("設定ファイルを保存できません。" & vbCrLf)
            End Try
        End If

    End Sub

End Class
