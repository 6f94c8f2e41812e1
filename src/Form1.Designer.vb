<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnStartTranscribe = New System.Windows.Forms.Button()
        Me.btnLoadFile = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.txtSRTResult = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPlainResult = New System.Windows.Forms.TextBox()
        Me.btnSaveCurrentView = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbModel = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStartTranscribe
        '
        Me.btnStartTranscribe.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStartTranscribe.Location = New System.Drawing.Point(1010, 9)
        Me.btnStartTranscribe.Name = "btnStartTranscribe"
        Me.btnStartTranscribe.Size = New System.Drawing.Size(151, 87)
        Me.btnStartTranscribe.TabIndex = 0
        Me.btnStartTranscribe.Text = "文字起こし開始"
        Me.ToolTip1.SetToolTip(Me.btnStartTranscribe, "文字起こしを開始します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "テキストファイルに判太ふちどりんの一括テロップ化形式で保存されます")
        Me.btnStartTranscribe.UseVisualStyleBackColor = True
        '
        'btnLoadFile
        '
        Me.btnLoadFile.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLoadFile.Location = New System.Drawing.Point(806, 44)
        Me.btnLoadFile.Name = "btnLoadFile"
        Me.btnLoadFile.Size = New System.Drawing.Size(198, 52)
        Me.btnLoadFile.TabIndex = 1
        Me.btnLoadFile.Text = "音声/動画ファイル選択"
        Me.ToolTip1.SetToolTip(Me.btnLoadFile, "オンセイファイルもしくは動画ファイルを選択します")
        Me.btnLoadFile.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.AllowDrop = True
        Me.txtResult.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResult.Location = New System.Drawing.Point(0, 0)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResult.Size = New System.Drawing.Size(1141, 390)
        Me.txtResult.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtResult, "文字起こしを開始すると、結果をタイムスタンプ付きで表示します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "音声ファイルもしくは動画" &
        "ファイルをドロップすると追加されます")
        Me.txtResult.WordWrap = False
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.AliceBlue
        Me.lblStatus.Font = New System.Drawing.Font("メイリオ", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(10, 9)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(609, 47)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "音声/動画ファイルを選択してください "
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblStatus, "各種メッセージを表示します")
        '
        'Timer1
        '
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(208, 522)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(355, 24)
        Me.CheckBox1.TabIndex = 4
        Me.CheckBox1.Text = "保存したらフォルダを開く"
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "チェックを入れておくと、文字起こしが終わった後、出力されたテキストファイルのフォルダをテキストファイルが選択された状態で開きます")
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(802, 522)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(355, 24)
        Me.CheckBox2.TabIndex = 5
        Me.CheckBox2.Text = "文字起こしが終わったらバルーンで知らせる"
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "チェックを入れておくと、文字起こしが終わった後、画面右下にバルーンでお知らせします(風船じゃないよ)")
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'txtSRTResult
        '
        Me.txtSRTResult.AllowDrop = True
        Me.txtSRTResult.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSRTResult.Location = New System.Drawing.Point(0, 0)
        Me.txtSRTResult.Multiline = True
        Me.txtSRTResult.Name = "txtSRTResult"
        Me.txtSRTResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSRTResult.Size = New System.Drawing.Size(1141, 390)
        Me.txtSRTResult.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtSRTResult, "文字起こし結果をSrt形式で表示します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ファイルはドロップできません" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タイムスタンプ表示に切" &
        "り替えてください")
        Me.txtSRTResult.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(625, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(175, 25)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Whisperモデル選択"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.Label1, "ドロップダウンリストから文字起こしエンジンを選択します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "tin" &
        "y 軽いが精度が低い" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "base" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "small 【推奨】" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "medium" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "large 重いが精度が高い" &
        Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "それぞれ初回使用時のみモデルファイルのダウンロードをします")
        '
        'txtPlainResult
        '
        Me.txtPlainResult.AllowDrop = True
        Me.txtPlainResult.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPlainResult.Location = New System.Drawing.Point(0, 0)
        Me.txtPlainResult.Multiline = True
        Me.txtPlainResult.Name = "txtPlainResult"
        Me.txtPlainResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPlainResult.Size = New System.Drawing.Size(1141, 390)
        Me.txtPlainResult.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtPlainResult, "文字起こし結果をテキスト＋空行で表示します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "判太ふちどりんの一括テロップ化準拠です" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ファイルはドロップできませ" &
        "ん" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タイムスタンプ表示に切り替えてください")
        Me.txtPlainResult.WordWrap = False
        '
        'btnSaveCurrentView
        '
        Me.btnSaveCurrentView.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSaveCurrentView.Location = New System.Drawing.Point(12, 507)
        Me.btnSaveCurrentView.Name = "btnSaveCurrentView"
        Me.btnSaveCurrentView.Size = New System.Drawing.Size(190, 52)
        Me.btnSaveCurrentView.TabIndex = 10
        Me.btnSaveCurrentView.Text = "選択タブの形式で保存"
        Me.ToolTip1.SetToolTip(Me.btnSaveCurrentView, "選択中のタブの内容でファイルに保存します")
        Me.btnSaveCurrentView.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(277, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(523, 24)
        Me.Label2.TabIndex = 13
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label2, "各種メッセージを表示します")
        '
        'cmbModel
        '
        Me.cmbModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbModel.FormattingEnabled = True
        Me.cmbModel.Items.AddRange(New Object() {"tiny", "base", "small", "medium", "large"})
        Me.cmbModel.Location = New System.Drawing.Point(625, 41)
        Me.cmbModel.Name = "cmbModel"
        Me.cmbModel.Size = New System.Drawing.Size(175, 20)
        Me.cmbModel.TabIndex = 9
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.Location = New System.Drawing.Point(12, 85)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1149, 416)
        Me.TabControl1.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Gray
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1141, 390)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "タイムスタンプ表示"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Gray
        Me.TabPage2.Controls.Add(Me.txtPlainResult)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1141, 390)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "テキスト表示"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.Gray
        Me.TabPage3.Controls.Add(Me.txtSRTResult)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1141, 390)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Srt形式表示"
        '
        'CheckBox3
        '
        Me.CheckBox3.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(806, 9)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(198, 24)
        Me.CheckBox3.TabIndex = 14
        Me.CheckBox3.Text = "音声ノイズを除去する"
        Me.ToolTip1.SetToolTip(Me.CheckBox3, "チェックを入れておくと、文字起こしが終わった後、出力されたテキストファイルのフォルダをテキストファイルが選択された状態で開きます")
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1173, 562)
        Me.Controls.Add(Me.btnLoadFile)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnStartTranscribe)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnSaveCurrentView)
        Me.Controls.Add(Me.cmbModel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "判太もじおこしん"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnStartTranscribe As Button
    Friend WithEvents btnLoadFile As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents lblStatus As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents txtSRTResult As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbModel As ComboBox
    Friend WithEvents btnSaveCurrentView As Button
    Friend WithEvents txtPlainResult As TextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents CheckBox3 As CheckBox
End Class
