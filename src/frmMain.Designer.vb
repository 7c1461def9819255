<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '必要なコンポーネント
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。 
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnPrint = New System.Windows.Forms.Button
        Me.pnlItem = New System.Windows.Forms.Panel
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.lblCommentTitle = New System.Windows.Forms.Label
        Me.lblArriveDate = New System.Windows.Forms.Label
        Me.lblArriveDateTitle = New System.Windows.Forms.Label
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me.lblAmountTitle = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
        Me.lblProductNameTitle = New System.Windows.Forms.Label
        Me.lblMaker = New System.Windows.Forms.Label
        Me.lblMakerTitle = New System.Windows.Forms.Label
        Me.lblProductCode = New System.Windows.Forms.Label
        Me.lblProductCodeTitle = New System.Windows.Forms.Label
        Me.txtBarcodeRead = New System.Windows.Forms.TextBox
        Me.picNorlevel = New System.Windows.Forms.PictureBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.lblSelectedPrinter = New System.Windows.Forms.Label
        Me.lblSelectedPrinterTitle = New System.Windows.Forms.Label
        Me.pnlItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.btnPrint.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnPrint.Location = New System.Drawing.Point(54, 247)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(135, 41)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "現品票印刷"
        '
        'pnlItem
        '
        Me.pnlItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pnlItem.Controls.Add(Me.txtComment)
        Me.pnlItem.Controls.Add(Me.lblCommentTitle)
        Me.pnlItem.Controls.Add(Me.lblArriveDate)
        Me.pnlItem.Controls.Add(Me.lblArriveDateTitle)
        Me.pnlItem.Controls.Add(Me.txtAmount)
        Me.pnlItem.Controls.Add(Me.lblAmountTitle)
        Me.pnlItem.Controls.Add(Me.lblProductName)
        Me.pnlItem.Controls.Add(Me.lblProductNameTitle)
        Me.pnlItem.Controls.Add(Me.lblMaker)
        Me.pnlItem.Controls.Add(Me.lblMakerTitle)
        Me.pnlItem.Controls.Add(Me.lblProductCode)
        Me.pnlItem.Controls.Add(Me.lblProductCodeTitle)
        Me.pnlItem.Location = New System.Drawing.Point(12, 88)
        Me.pnlItem.Name = "pnlItem"
        Me.pnlItem.Size = New System.Drawing.Size(214, 155)
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(77, 127)
        Me.txtComment.MaxLength = 100
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(134, 23)
        Me.txtComment.TabIndex = 2
        '
        'lblCommentTitle
        '
        Me.lblCommentTitle.Location = New System.Drawing.Point(5, 128)
        Me.lblCommentTitle.Name = "lblCommentTitle"
        Me.lblCommentTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblCommentTitle.Text = "コメント"
        '
        'lblArriveDate
        '
        Me.lblArriveDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblArriveDate.Location = New System.Drawing.Point(77, 107)
        Me.lblArriveDate.Name = "lblArriveDate"
        Me.lblArriveDate.Size = New System.Drawing.Size(134, 21)
        '
        'lblArriveDateTitle
        '
        Me.lblArriveDateTitle.Location = New System.Drawing.Point(5, 106)
        Me.lblArriveDateTitle.Name = "lblArriveDateTitle"
        Me.lblArriveDateTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblArriveDateTitle.Text = "入荷日"
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(77, 80)
        Me.txtAmount.MaxLength = 4
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(43, 23)
        Me.txtAmount.TabIndex = 1
        '
        'lblAmountTitle
        '
        Me.lblAmountTitle.Location = New System.Drawing.Point(5, 81)
        Me.lblAmountTitle.Name = "lblAmountTitle"
        Me.lblAmountTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblAmountTitle.Text = "数　量"
        '
        'lblProductName
        '
        Me.lblProductName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblProductName.Location = New System.Drawing.Point(77, 55)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(134, 21)
        '
        'lblProductNameTitle
        '
        Me.lblProductNameTitle.Location = New System.Drawing.Point(5, 55)
        Me.lblProductNameTitle.Name = "lblProductNameTitle"
        Me.lblProductNameTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblProductNameTitle.Text = "品　名"
        '
        'lblMaker
        '
        Me.lblMaker.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMaker.Location = New System.Drawing.Point(77, 32)
        Me.lblMaker.Name = "lblMaker"
        Me.lblMaker.Size = New System.Drawing.Size(134, 21)
        '
        'lblMakerTitle
        '
        Me.lblMakerTitle.Location = New System.Drawing.Point(5, 32)
        Me.lblMakerTitle.Name = "lblMakerTitle"
        Me.lblMakerTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblMakerTitle.Text = "メーカー"
        '
        'lblProductCode
        '
        Me.lblProductCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblProductCode.Location = New System.Drawing.Point(77, 9)
        Me.lblProductCode.Name = "lblProductCode"
        Me.lblProductCode.Size = New System.Drawing.Size(134, 21)
        '
        'lblProductCodeTitle
        '
        Me.lblProductCodeTitle.Location = New System.Drawing.Point(5, 9)
        Me.lblProductCodeTitle.Name = "lblProductCodeTitle"
        Me.lblProductCodeTitle.Size = New System.Drawing.Size(75, 22)
        Me.lblProductCodeTitle.Text = "商品コード"
        '
        'txtBarcodeRead
        '
        Me.txtBarcodeRead.Location = New System.Drawing.Point(11, 59)
        Me.txtBarcodeRead.MaxLength = 14
        Me.txtBarcodeRead.Name = "txtBarcodeRead"
        Me.txtBarcodeRead.Size = New System.Drawing.Size(215, 23)
        Me.txtBarcodeRead.TabIndex = 0
        '
        'picNorlevel
        '
        Me.picNorlevel.Image = CType(resources.GetObject("picNorlevel.Image"), System.Drawing.Image)
        Me.picNorlevel.Location = New System.Drawing.Point(3, 3)
        Me.picNorlevel.Name = "picNorlevel"
        Me.picNorlevel.Size = New System.Drawing.Size(165, 27)
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(11, 36)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(214, 22)
        '
        'lblSelectedPrinter
        '
        Me.lblSelectedPrinter.BackColor = System.Drawing.Color.Yellow
        Me.lblSelectedPrinter.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblSelectedPrinter.Location = New System.Drawing.Point(169, 15)
        Me.lblSelectedPrinter.Name = "lblSelectedPrinter"
        Me.lblSelectedPrinter.Size = New System.Drawing.Size(68, 15)
        Me.lblSelectedPrinter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSelectedPrinterTitle
        '
        Me.lblSelectedPrinterTitle.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblSelectedPrinterTitle.Location = New System.Drawing.Point(173, 0)
        Me.lblSelectedPrinterTitle.Name = "lblSelectedPrinterTitle"
        Me.lblSelectedPrinterTitle.Size = New System.Drawing.Size(63, 13)
        Me.lblSelectedPrinterTitle.Text = "使用プリンタ"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ClientSize = New System.Drawing.Size(238, 292)
        Me.Controls.Add(Me.lblSelectedPrinterTitle)
        Me.Controls.Add(Me.lblSelectedPrinter)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.pnlItem)
        Me.Controls.Add(Me.txtBarcodeRead)
        Me.Controls.Add(Me.picNorlevel)
        Me.Controls.Add(Me.lblMsg)
        Me.Name = "frmMain"
        Me.Text = "現品票印刷"
        Me.pnlItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlItem As System.Windows.Forms.Panel
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents lblCommentTitle As System.Windows.Forms.Label
    Friend WithEvents lblArriveDate As System.Windows.Forms.Label
    Friend WithEvents lblArriveDateTitle As System.Windows.Forms.Label
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblAmountTitle As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblProductNameTitle As System.Windows.Forms.Label
    Friend WithEvents lblMaker As System.Windows.Forms.Label
    Friend WithEvents lblMakerTitle As System.Windows.Forms.Label
    Friend WithEvents lblProductCode As System.Windows.Forms.Label
    Friend WithEvents lblProductCodeTitle As System.Windows.Forms.Label
    Friend WithEvents txtBarcodeRead As System.Windows.Forms.TextBox
    Friend WithEvents picNorlevel As System.Windows.Forms.PictureBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents lblSelectedPrinter As System.Windows.Forms.Label
    Friend WithEvents lblSelectedPrinterTitle As System.Windows.Forms.Label

End Class
