<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnDisplay1 = New System.Windows.Forms.Button()
        Me.cmbCOM = New System.Windows.Forms.ComboBox()
        Me.rboxLEDMsg = New System.Windows.Forms.RichTextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmbBright = New System.Windows.Forms.ComboBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.cmbLEDCnt = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.tboxScrlSpeed = New System.Windows.Forms.TextBox()
        Me.tboxScrlDelay = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbFont = New System.Windows.Forms.ComboBox()
        Me.tboxScrlInterval = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tboxScrlCnt = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.chbScroll = New System.Windows.Forms.CheckBox()
        Me.btnDisplay2 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDisplay1
        '
        Me.btnDisplay1.Location = New System.Drawing.Point(16, 38)
        Me.btnDisplay1.Name = "btnDisplay1"
        Me.btnDisplay1.Size = New System.Drawing.Size(65, 25)
        Me.btnDisplay1.TabIndex = 0
        Me.btnDisplay1.Text = "表示１"
        Me.btnDisplay1.UseVisualStyleBackColor = True
        '
        'cmbCOM
        '
        Me.cmbCOM.FormattingEnabled = True
        Me.cmbCOM.Location = New System.Drawing.Point(173, 41)
        Me.cmbCOM.Name = "cmbCOM"
        Me.cmbCOM.Size = New System.Drawing.Size(68, 20)
        Me.cmbCOM.TabIndex = 1
        '
        'rboxLEDMsg
        '
        Me.rboxLEDMsg.Location = New System.Drawing.Point(13, 183)
        Me.rboxLEDMsg.Name = "rboxLEDMsg"
        Me.rboxLEDMsg.Size = New System.Drawing.Size(512, 89)
        Me.rboxLEDMsg.TabIndex = 2
        Me.rboxLEDMsg.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(13, 301)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(512, 16)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'cmbBright
        '
        Me.cmbBright.FormattingEnabled = True
        Me.cmbBright.Items.AddRange(New Object() {"1", "2", "4", "6", "8", "12", "15"})
        Me.cmbBright.Location = New System.Drawing.Point(412, 41)
        Me.cmbBright.Name = "cmbBright"
        Me.cmbBright.Size = New System.Drawing.Size(50, 20)
        Me.cmbBright.TabIndex = 4
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(13, 373)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(512, 58)
        Me.RichTextBox1.TabIndex = 5
        Me.RichTextBox1.Text = ""
        '
        'cmbLEDCnt
        '
        Me.cmbLEDCnt.FormattingEnabled = True
        Me.cmbLEDCnt.Items.AddRange(New Object() {"2", "4", "6", "8", "10", "12", "14", "16", "18", "20", "22", "24", "26", "28", "30", "32"})
        Me.cmbLEDCnt.Location = New System.Drawing.Point(302, 41)
        Me.cmbLEDCnt.Name = "cmbLEDCnt"
        Me.cmbLEDCnt.Size = New System.Drawing.Size(50, 20)
        Me.cmbLEDCnt.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(113, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "COM番号"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(258, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "LED数"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(372, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "明るさ"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.Location = New System.Drawing.Point(13, 325)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(512, 16)
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'tboxScrlSpeed
        '
        Me.tboxScrlSpeed.Location = New System.Drawing.Point(210, 124)
        Me.tboxScrlSpeed.Name = "tboxScrlSpeed"
        Me.tboxScrlSpeed.Size = New System.Drawing.Size(48, 19)
        Me.tboxScrlSpeed.TabIndex = 12
        '
        'tboxScrlDelay
        '
        Me.tboxScrlDelay.Location = New System.Drawing.Point(322, 124)
        Me.tboxScrlDelay.Name = "tboxScrlDelay"
        Me.tboxScrlDelay.Size = New System.Drawing.Size(48, 19)
        Me.tboxScrlDelay.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(114, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Scroll Speed(mS)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(270, 127)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 12)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Delay(S)"
        '
        'cmbFont
        '
        Me.cmbFont.FormattingEnabled = True
        Me.cmbFont.Items.AddRange(New Object() {"ＭＳ Ｐゴシック", "ＭＳ Ｐ明朝", "ＭＳ ゴシック", "ＭＳ 明朝"})
        Me.cmbFont.Location = New System.Drawing.Point(341, 83)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(100, 20)
        Me.cmbFont.TabIndex = 16
        '
        'tboxScrlInterval
        '
        Me.tboxScrlInterval.Location = New System.Drawing.Point(446, 124)
        Me.tboxScrlInterval.Name = "tboxScrlInterval"
        Me.tboxScrlInterval.Size = New System.Drawing.Size(46, 19)
        Me.tboxScrlInterval.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(384, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 12)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Interval(S)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(297, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 12)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "フォント"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 166)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 12)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "表示メッセージ"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 283)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 12)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "表示イメージ"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 355)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 12)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "システムメッセージ"
        '
        'tboxScrlCnt
        '
        Me.tboxScrlCnt.Location = New System.Drawing.Point(231, 83)
        Me.tboxScrlCnt.Name = "tboxScrlCnt"
        Me.tboxScrlCnt.Size = New System.Drawing.Size(44, 19)
        Me.tboxScrlCnt.TabIndex = 24
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(196, 86)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 12)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "回数"
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(16, 121)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(65, 25)
        Me.btnStop.TabIndex = 26
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'chbScroll
        '
        Me.chbScroll.AutoSize = True
        Me.chbScroll.Location = New System.Drawing.Point(115, 85)
        Me.chbScroll.Name = "chbScroll"
        Me.chbScroll.Size = New System.Drawing.Size(70, 16)
        Me.chbScroll.TabIndex = 27
        Me.chbScroll.Text = "スクロール"
        Me.chbScroll.UseVisualStyleBackColor = True
        '
        'btnDisplay2
        '
        Me.btnDisplay2.Location = New System.Drawing.Point(16, 80)
        Me.btnDisplay2.Name = "btnDisplay2"
        Me.btnDisplay2.Size = New System.Drawing.Size(65, 25)
        Me.btnDisplay2.TabIndex = 28
        Me.btnDisplay2.Text = "表示２"
        Me.btnDisplay2.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(537, 24)
        Me.MenuStrip1.TabIndex = 29
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuOpen, Me.menuSave, Me.menuSaveAs, Me.menuEnd})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        'menuOpen
        '
        Me.menuOpen.Name = "menuOpen"
        Me.menuOpen.Size = New System.Drawing.Size(184, 22)
        Me.menuOpen.Text = "開く"
        '
        'menuSave
        '
        Me.menuSave.Name = "menuSave"
        Me.menuSave.Size = New System.Drawing.Size(184, 22)
        Me.menuSave.Text = "上書き保存"
        '
        'menuSaveAs
        '
        Me.menuSaveAs.Name = "menuSaveAs"
        Me.menuSaveAs.Size = New System.Drawing.Size(184, 22)
        Me.menuSaveAs.Text = "名前を付けて保存"
        '
        'menuEnd
        '
        Me.menuEnd.Name = "menuEnd"
        Me.menuEnd.Size = New System.Drawing.Size(184, 22)
        Me.menuEnd.Text = "終了"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 443)
        Me.Controls.Add(Me.btnDisplay2)
        Me.Controls.Add(Me.chbScroll)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.tboxScrlCnt)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tboxScrlInterval)
        Me.Controls.Add(Me.cmbFont)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tboxScrlDelay)
        Me.Controls.Add(Me.tboxScrlSpeed)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbLEDCnt)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.cmbBright)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.rboxLEDMsg)
        Me.Controls.Add(Me.cmbCOM)
        Me.Controls.Add(Me.btnDisplay1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "LEDSign"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDisplay1 As System.Windows.Forms.Button
    Friend WithEvents cmbCOM As System.Windows.Forms.ComboBox
    Friend WithEvents rboxLEDMsg As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmbBright As System.Windows.Forms.ComboBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents cmbLEDCnt As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents tboxScrlSpeed As System.Windows.Forms.TextBox
    Friend WithEvents tboxScrlDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbFont As System.Windows.Forms.ComboBox
    Friend WithEvents tboxScrlInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tboxScrlCnt As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents chbScroll As System.Windows.Forms.CheckBox
    Friend WithEvents btnDisplay2 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ファイルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuEnd As System.Windows.Forms.ToolStripMenuItem

End Class
