<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'Form íŒË‚ğƒI[ƒo[ƒ‰ƒCƒh‚µ‚Äclean up‚ğ‚µ‚Ü‚·B
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ' KˆÂ‰‚ÌƒvƒƒoƒeƒBB
    ' ‚±‚ê‚ç‚ğg—p‚·‚é‚É‚Í¦•ô½ƒEƒBƒ“ƒhƒEFORM ƒfƒUƒCƒi‚ğg—p‚µ‚Ä‚­‚¾‚³‚¢B
    ' À– ™‰B
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSelectedPrinterTitle = New System.Windows.Forms.Label
        Me.lblSelectedPrinter = New System.Windows.Forms.Label
        Me.lblSelectPrinterTitle = New System.Windows.Forms.Label
        Me.cmbSelectPrinter = New System.Windows.Forms.ComboBox
        Me.btnSet = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblNotice = New System.Windows.Forms.Label
        Me.lblCOMPortSettingTitle = New System.Windows.Forms.Label
        Me.lblCOMPortSetting = New System.Windows.Forms.Label
        Me.lblCOMPortSelectTitle = New System.Windows.Forms.Label
        Me.cmbCOMPortSelect = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lblSelectedPrinterTitle
        '
        Me.lblSelectedPrinterTitle.Location = New System.Drawing.Point(1, 2)
        Me.lblSelectedPrinterTitle.Name = "lblSelectedPrinterTitle"
        Me.lblSelectedPrinterTitle.Size = New System.Drawing.Size(175, 18)
        Me.lblSelectedPrinterTitle.Text = "使用プリンタ現設定値"
        '
        'lblSelectedPrinter
        '
        Me.lblSelectedPrinter.BackColor = System.Drawing.Color.White
        Me.lblSelectedPrinter.Location = New System.Drawing.Point(4, 20)
        Me.lblSelectedPrinter.Name = "lblSelectedPrinter"
        Me.lblSelectedPrinter.Size = New System.Drawing.Size(230, 20)
        '
        'lblSelectPrinterTitle
        '
        Me.lblSelectPrinterTitle.Location = New System.Drawing.Point(4, 44)
        Me.lblSelectPrinterTitle.Name = "lblSelectPrinterTitle"
        Me.lblSelectPrinterTitle.Size = New System.Drawing.Size(93, 15)
        Me.lblSelectPrinterTitle.Text = "プリンタ選択"
        '
        'cmbSelectPrinter
        '
        Me.cmbSelectPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectPrinter.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmbSelectPrinter.Items.Add("DaVinci（新盛インダストリーズ）")
        Me.cmbSelectPrinter.Items.Add("B-EP2DL（東芝TEC）")
        Me.cmbSelectPrinter.Items.Add("（SATO）")
        Me.cmbSelectPrinter.Items.Add("BL-112ⅡBT（三栄電機）")
        Me.cmbSelectPrinter.Location = New System.Drawing.Point(0, 62)
        Me.cmbSelectPrinter.Name = "cmbSelectPrinter"
        Me.cmbSelectPrinter.Size = New System.Drawing.Size(237, 21)
        Me.cmbSelectPrinter.TabIndex = 4
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(23, 236)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(85, 27)
        Me.btnSet.TabIndex = 5
        Me.btnSet.Text = "設定"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(126, 236)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 27)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        '
        'lblNotice
        '
        Me.lblNotice.BackColor = System.Drawing.Color.Yellow
        Me.lblNotice.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblNotice.Location = New System.Drawing.Point(0, 153)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Size = New System.Drawing.Size(238, 80)
        Me.lblNotice.Text = "<注意>" & vbCrLf & "「設定」ボタンをクリックすると現設定値を" & vbCrLf & "選択されたプリンタに変更後、プログラムは" & vbCrLf & "終了します。" & vbCrLf & "プログラムを立ち上げ直して下さい。" & vbCrLf
        '
        'lblCOMPortSettingTitle
        '
        Me.lblCOMPortSettingTitle.Location = New System.Drawing.Point(0, 95)
        Me.lblCOMPortSettingTitle.Name = "lblCOMPortSettingTitle"
        Me.lblCOMPortSettingTitle.Size = New System.Drawing.Size(129, 18)
        Me.lblCOMPortSettingTitle.Text = "COMﾎﾟｰﾄ現設定値"
        Me.lblCOMPortSettingTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCOMPortSetting
        '
        Me.lblCOMPortSetting.BackColor = System.Drawing.Color.White
        Me.lblCOMPortSetting.Location = New System.Drawing.Point(133, 94)
        Me.lblCOMPortSetting.Name = "lblCOMPortSetting"
        Me.lblCOMPortSetting.Size = New System.Drawing.Size(99, 20)
        Me.lblCOMPortSetting.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCOMPortSelectTitle
        '
        Me.lblCOMPortSelectTitle.Location = New System.Drawing.Point(12, 122)
        Me.lblCOMPortSelectTitle.Name = "lblCOMPortSelectTitle"
        Me.lblCOMPortSelectTitle.Size = New System.Drawing.Size(117, 18)
        Me.lblCOMPortSelectTitle.Text = "COMﾎﾟｰﾄ選択"
        Me.lblCOMPortSelectTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbCOMPortSelect
        '
        Me.cmbCOMPortSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCOMPortSelect.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmbCOMPortSelect.Items.Add("COM1")
        Me.cmbCOMPortSelect.Items.Add("COM2")
        Me.cmbCOMPortSelect.Items.Add("COM3")
        Me.cmbCOMPortSelect.Items.Add("COM4")
        Me.cmbCOMPortSelect.Items.Add("COM5")
        Me.cmbCOMPortSelect.Items.Add("COM6")
        Me.cmbCOMPortSelect.Items.Add("COM7")
        Me.cmbCOMPortSelect.Items.Add("COM8")
        Me.cmbCOMPortSelect.Items.Add("COM9")
        Me.cmbCOMPortSelect.Location = New System.Drawing.Point(132, 119)
        Me.cmbCOMPortSelect.Name = "cmbCOMPortSelect"
        Me.cmbCOMPortSelect.Size = New System.Drawing.Size(103, 21)
        Me.cmbCOMPortSelect.TabIndex = 16
        '
        'frmSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 275)
        Me.Controls.Add(Me.cmbCOMPortSelect)
        Me.Controls.Add(Me.lblCOMPortSelectTitle)
        Me.Controls.Add(Me.lblCOMPortSetting)
        Me.Controls.Add(Me.lblCOMPortSettingTitle)
        Me.Controls.Add(Me.lblNotice)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.cmbSelectPrinter)
        Me.Controls.Add(Me.lblSelectPrinterTitle)
        Me.Controls.Add(Me.lblSelectedPrinter)
        Me.Controls.Add(Me.lblSelectedPrinterTitle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.Text = "現品票印刷－設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSelectedPrinterTitle As System.Windows.Forms.Label
    Friend WithEvents lblSelectedPrinter As System.Windows.Forms.Label
    Friend WithEvents lblSelectPrinterTitle As System.Windows.Forms.Label
    Friend WithEvents cmbSelectPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents lblCOMPortSettingTitle As System.Windows.Forms.Label
    Friend WithEvents lblCOMPortSetting As System.Windows.Forms.Label
    Friend WithEvents lblCOMPortSelectTitle As System.Windows.Forms.Label
    Friend WithEvents cmbCOMPortSelect As System.Windows.Forms.ComboBox
End Class
