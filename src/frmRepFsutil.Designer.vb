<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepFsutil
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepFsutil))
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.TxtFolderSerch = New System.Windows.Forms.TextBox()
        Me.lblFolderSerch = New System.Windows.Forms.Label()
        Me.CmdBat = New System.Windows.Forms.Button()
        Me.LstDrive = New System.Windows.Forms.CheckedListBox()
        Me.CmdCheckAll = New System.Windows.Forms.Button()
        Me.CmdUnCheckAll = New System.Windows.Forms.Button()
        Me.objStatus = New System.Windows.Forms.StatusStrip()
        Me.objProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmdDeskTop = New System.Windows.Forms.Button()
        Me.CmdRefPut = New System.Windows.Forms.Button()
        Me.TxtFolderPut = New System.Windows.Forms.TextBox()
        Me.lblFolderPut = New System.Windows.Forms.Label()
        Me.TxtFileExcel = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdAnalyze = New System.Windows.Forms.Button()
        Me.CmdExcel = New System.Windows.Forms.Button()
        Me.objStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdClose
        '
        Me.CmdClose.BackColor = System.Drawing.Color.Silver
        Me.CmdClose.Location = New System.Drawing.Point(426, 2)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(49, 38)
        Me.CmdClose.TabIndex = 0
        Me.CmdClose.TabStop = False
        Me.CmdClose.Text = "Close"
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'TxtFolderSerch
        '
        Me.TxtFolderSerch.BackColor = System.Drawing.Color.Navy
        Me.TxtFolderSerch.ForeColor = System.Drawing.Color.White
        Me.TxtFolderSerch.Location = New System.Drawing.Point(19, 42)
        Me.TxtFolderSerch.Multiline = True
        Me.TxtFolderSerch.Name = "TxtFolderSerch"
        Me.TxtFolderSerch.Size = New System.Drawing.Size(456, 39)
        Me.TxtFolderSerch.TabIndex = 2
        Me.TxtFolderSerch.TabStop = False
        Me.objToolTip.SetToolTip(Me.TxtFolderSerch, "ドラッグ&ドロップでフォルダを設定")
        '
        'lblFolderSerch
        '
        Me.lblFolderSerch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFolderSerch.Location = New System.Drawing.Point(8, 20)
        Me.lblFolderSerch.Name = "lblFolderSerch"
        Me.lblFolderSerch.Size = New System.Drawing.Size(82, 19)
        Me.lblFolderSerch.TabIndex = 3
        Me.lblFolderSerch.Text = "調査フォルダ"
        Me.lblFolderSerch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objToolTip.SetToolTip(Me.lblFolderSerch, "クリックで調査フォルダを開く")
        '
        'CmdBat
        '
        Me.CmdBat.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBat.Location = New System.Drawing.Point(366, 150)
        Me.CmdBat.Name = "CmdBat"
        Me.CmdBat.Size = New System.Drawing.Size(62, 38)
        Me.CmdBat.TabIndex = 4
        Me.CmdBat.TabStop = False
        Me.CmdBat.Text = "Sample"
        Me.objToolTip.SetToolTip(Me.CmdBat, "バッチファイル(サンプル)の作成")
        Me.CmdBat.UseVisualStyleBackColor = False
        '
        'LstDrive
        '
        Me.LstDrive.CheckOnClick = True
        Me.LstDrive.ColumnWidth = 80
        Me.LstDrive.FormattingEnabled = True
        Me.LstDrive.Location = New System.Drawing.Point(19, 190)
        Me.LstDrive.MultiColumn = True
        Me.LstDrive.Name = "LstDrive"
        Me.LstDrive.Size = New System.Drawing.Size(409, 88)
        Me.LstDrive.TabIndex = 5
        Me.LstDrive.TabStop = False
        '
        'CmdCheckAll
        '
        Me.CmdCheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCheckAll.Location = New System.Drawing.Point(19, 161)
        Me.CmdCheckAll.Name = "CmdCheckAll"
        Me.CmdCheckAll.Size = New System.Drawing.Size(88, 27)
        Me.CmdCheckAll.TabIndex = 6
        Me.CmdCheckAll.TabStop = False
        Me.CmdCheckAll.Text = "Check All"
        Me.CmdCheckAll.UseVisualStyleBackColor = False
        '
        'CmdUnCheckAll
        '
        Me.CmdUnCheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdUnCheckAll.Location = New System.Drawing.Point(113, 161)
        Me.CmdUnCheckAll.Name = "CmdUnCheckAll"
        Me.CmdUnCheckAll.Size = New System.Drawing.Size(88, 27)
        Me.CmdUnCheckAll.TabIndex = 7
        Me.CmdUnCheckAll.TabStop = False
        Me.CmdUnCheckAll.Text = "Un Check All"
        Me.CmdUnCheckAll.UseVisualStyleBackColor = False
        '
        'objStatus
        '
        Me.objStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objProgressBar, Me.lblMessageStatus})
        Me.objStatus.Location = New System.Drawing.Point(0, 281)
        Me.objStatus.Name = "objStatus"
        Me.objStatus.Size = New System.Drawing.Size(479, 22)
        Me.objStatus.TabIndex = 8
        Me.objStatus.Text = "StatusStrip1"
        '
        'objProgressBar
        '
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
        Me.lblMessageStatus.Text = "-"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(97, 214)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(227, 37)
        Me.lblMessage.TabIndex = 9
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 146)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "バッチファイル作成"
        '
        'CmdDeskTop
        '
        Me.CmdDeskTop.Location = New System.Drawing.Point(431, 121)
        Me.CmdDeskTop.Name = "CmdDeskTop"
        Me.CmdDeskTop.Size = New System.Drawing.Size(44, 23)
        Me.CmdDeskTop.TabIndex = 116
        Me.CmdDeskTop.TabStop = False
        Me.CmdDeskTop.Text = "Desk" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CmdDeskTop.UseVisualStyleBackColor = True
        '
        'CmdRefPut
        '
        Me.CmdRefPut.Location = New System.Drawing.Point(384, 121)
        Me.CmdRefPut.Name = "CmdRefPut"
        Me.CmdRefPut.Size = New System.Drawing.Size(44, 23)
        Me.CmdRefPut.TabIndex = 115
        Me.CmdRefPut.TabStop = False
        Me.CmdRefPut.Text = "参照"
        Me.CmdRefPut.UseVisualStyleBackColor = True
        '
        'TxtFolderPut
        '
        Me.TxtFolderPut.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtFolderPut.ForeColor = System.Drawing.Color.White
        Me.TxtFolderPut.Location = New System.Drawing.Point(19, 123)
        Me.TxtFolderPut.Name = "TxtFolderPut"
        Me.TxtFolderPut.ReadOnly = True
        Me.TxtFolderPut.Size = New System.Drawing.Size(362, 19)
        Me.TxtFolderPut.TabIndex = 114
        Me.TxtFolderPut.TabStop = False
        Me.objToolTip.SetToolTip(Me.TxtFolderPut, "ドラッグ&ドロップでフォルダを設定")
        '
        'lblFolderPut
        '
        Me.lblFolderPut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFolderPut.Location = New System.Drawing.Point(8, 102)
        Me.lblFolderPut.Name = "lblFolderPut"
        Me.lblFolderPut.Size = New System.Drawing.Size(82, 19)
        Me.lblFolderPut.TabIndex = 113
        Me.lblFolderPut.Text = "出力フォルダ"
        Me.lblFolderPut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objToolTip.SetToolTip(Me.lblFolderPut, "クリックで出力フォルダを開く")
        '
        'TxtFileExcel
        '
        Me.TxtFileExcel.Location = New System.Drawing.Point(108, 84)
        Me.TxtFileExcel.Name = "TxtFileExcel"
        Me.TxtFileExcel.Size = New System.Drawing.Size(207, 19)
        Me.TxtFileExcel.TabIndex = 111
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 87)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 12)
        Me.Label5.TabIndex = 110
        Me.Label5.Text = "レポートファイル名"
        '
        'CmdAnalyze
        '
        Me.CmdAnalyze.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CmdAnalyze.Image = Global.talneRex.My.Resources.Resources.accessibilitycpl_2
        Me.CmdAnalyze.Location = New System.Drawing.Point(290, 2)
        Me.CmdAnalyze.Name = "CmdAnalyze"
        Me.CmdAnalyze.Size = New System.Drawing.Size(62, 38)
        Me.CmdAnalyze.TabIndex = 1
        Me.CmdAnalyze.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdAnalyze, "フォルダ分析")
        Me.CmdAnalyze.UseVisualStyleBackColor = False
        '
        'CmdExcel
        '
        Me.CmdExcel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExcel.Image = Global.talneRex.My.Resources.Resources.EXCEL_0
        Me.CmdExcel.Location = New System.Drawing.Point(358, 2)
        Me.CmdExcel.Name = "CmdExcel"
        Me.CmdExcel.Size = New System.Drawing.Size(62, 38)
        Me.CmdExcel.TabIndex = 10
        Me.CmdExcel.TabStop = False
        Me.CmdExcel.UseVisualStyleBackColor = False
        '
        'frmRepFsutil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 303)
        Me.Controls.Add(Me.CmdDeskTop)
        Me.Controls.Add(Me.CmdRefPut)
        Me.Controls.Add(Me.TxtFolderPut)
        Me.Controls.Add(Me.lblFolderPut)
        Me.Controls.Add(Me.TxtFileExcel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmdExcel)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.objStatus)
        Me.Controls.Add(Me.CmdUnCheckAll)
        Me.Controls.Add(Me.CmdCheckAll)
        Me.Controls.Add(Me.LstDrive)
        Me.Controls.Add(Me.CmdBat)
        Me.Controls.Add(Me.lblFolderSerch)
        Me.Controls.Add(Me.TxtFolderSerch)
        Me.Controls.Add(Me.CmdAnalyze)
        Me.Controls.Add(Me.CmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRepFsutil"
        Me.Text = "talneRex"
        Me.objStatus.ResumeLayout(False)
        Me.objStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents CmdAnalyze As System.Windows.Forms.Button
    Friend WithEvents TxtFolderSerch As System.Windows.Forms.TextBox
    Friend WithEvents lblFolderSerch As System.Windows.Forms.Label
    Friend WithEvents CmdBat As System.Windows.Forms.Button
    Friend WithEvents LstDrive As System.Windows.Forms.CheckedListBox
    Friend WithEvents CmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents CmdUnCheckAll As System.Windows.Forms.Button
    Friend WithEvents objStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents objProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblMessageStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CmdExcel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmdDeskTop As System.Windows.Forms.Button
    Friend WithEvents CmdRefPut As System.Windows.Forms.Button
    Friend WithEvents TxtFolderPut As System.Windows.Forms.TextBox
    Friend WithEvents lblFolderPut As System.Windows.Forms.Label
    Friend WithEvents TxtFileExcel As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip

End Class
