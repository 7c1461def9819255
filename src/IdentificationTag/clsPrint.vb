' Drives label printers over a serial port: clsPrint keeps the port settings as strings, copies
' them onto a SerialPort in Setup, and supplies Open, Close and four write helpers, while each
' subclass adds a PrintExecute that streams one complete label built from the fields in Data. A
' caller sets the five settings, then calls Setup, Open, PrintExecute and Close in that order.
' Each of these returns 0 on success and 1 on failure; on failure it fills objMsg from MsgInfo and
' writes that text to the error log through Common. Every write helper sleeps 33 ms after sending,
' so a label made of many small writes takes seconds to send. Japanese text is encoded to
' Shift_JIS bytes before sending, because the string helpers leave encoding to the SerialPort,
' whose default encoding is ASCII.
Namespace IdentificationTag
''' <summary>
''' Declares no PrintExecute, so callers reach printing through the subclass type and not through a
''' clsPrint reference.
''' </summary>
Public Class clsPrint
    '印刷機毎に継承クラスを作成する
    '変数定義（シリアルポートの条件）
    Protected m_strPortName As String = ""
    ''' <summary>
    ''' The settings are stored as text and converted only in Setup. BaudRate and DataBits need
    ''' integer text such as "9600" and "8", and Parity and StopBits need text that converts to
    ''' their enum types. The defaults are empty strings, so Setup fails with 03014 until all of
    ''' them are set.
    ''' </summary>
    Protected m_strBaudRate As String = ""
    Protected m_strParity As String = ""
    Protected m_strDataBits As String = ""
    Protected m_strStopBits As String = ""
    Public Property PortName() As String
        Get
            PortName = m_strPortName
        End Get
        Set(ByVal Value As String)
            m_strPortName = Value
        End Set
    End Property
    Public Property BaudRate() As String
        Get
            BaudRate = m_strBaudRate
        End Get
        Set(ByVal Value As String)
            m_strBaudRate = Value
        End Set
    End Property
    Public Property Parity() As String
        Get
            Parity = m_strParity
        End Get
        Set(ByVal Value As String)
            m_strParity = Value
        End Set
    End Property
    Public Property DataBits() As String
        Get
            DataBits = m_strDataBits
        End Get
        Set(ByVal Value As String)
            m_strDataBits = Value
        End Set
    End Property
    Public Property StopBits() As String
        Get
            StopBits = m_strStopBits
        End Get
        Set(ByVal Value As String)
            m_strStopBits = Value
        End Set
    End Property
    '共通設定クラス
    Protected m_objCommon As New clsCommon
    ''' <summary>
    ''' Used only for WriteErrLog in the failure paths, so replacing it changes where errors are
    ''' logged.
    ''' </summary>
    Public Property Common() As clsCommon
        Get
            Common = m_objCommon
        End Get
        Set(ByVal Value As clsCommon)
            m_objCommon = Value
        End Set
    End Property

    'ポートオブジェクト
    Protected m_objPort As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' The same SerialPort that Setup configures and every helper writes to; Close disposes
    ''' whatever object is held here.
    ''' </summary>
    Public Property Port() As System.IO.Ports.SerialPort
        Get
            Port = m_objPort
        End Get
        Set(ByVal Value As System.IO.Ports.SerialPort)
            m_objPort = Value
        End Set
    End Property
    '受信データクラス
    Protected m_objData As New clsData
    ''' <summary>
    ''' Both PrintExecute methods read CompanyNo, MakerName, ProductName, Amount and Comment from
    ''' this object when they run, and the second subclass also reads ArrivalDate, so it must be
    ''' filled before printing.
    ''' </summary>
    Public Property Data() As clsData
        Get
            Data = m_objData
        End Get
        Set(ByVal Value As clsData)
            m_objData = Value
        End Set
    End Property
    Protected m_objMsgInfo As New clsMsgInfo
    ''' <summary>
    ''' SearchMsg looks up a message by code into objMsg; the codes used are 03014 for Setup, 03015
    ''' for Open, 03016 for Close and 03017 for PrintExecute.
    ''' </summary>
    Public Property MsgInfo() As clsMsgInfo
        Get
            MsgInfo = m_objMsgInfo
        End Get
        Set(ByVal Value As clsMsgInfo)
            m_objMsgInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the five string settings onto the SerialPort but does not open it, so Open must
    ''' follow. An already open port is closed first, because a SerialPort rejects a PortName change
    ''' while open. If that close fails, the message Close left in objMsg is logged again under
    ''' Setup and 1 is returned.
    ''' </summary>
    Public Function Setup(ByRef objMsg As clsMsg) As Integer
        Dim intRtn As Integer '戻り値
        ' Starts at 1 so that any early exit reports failure; only reaching the final assignment
        ' sets 0.
        Setup = 1
        Try
            '既に接続済であれば切断する
            If m_objPort.IsOpen = True Then
                intRtn = Close(objMsg)
                If intRtn <> 0 Then
                    m_objCommon.WriteErrLog("clsPrint", "Setup", objMsg.Msg)
                    Exit Function
                End If
            End If
            'ポート設定
            m_objPort.PortName = m_strPortName
            ' Each assignment converts the string implicitly to the property's type. An empty or
            ' non-numeric string throws here and is reported as 03014.
            m_objPort.BaudRate = m_strBaudRate
            m_objPort.Parity = m_strParity
            m_objPort.DataBits = m_strDataBits
            m_objPort.StopBits = m_strStopBits
            Setup = 0
        Catch ex As Exception
            ' Inside a Catch, the Err object reflects the caught exception, so Err.Number and
            ' Err.Description append its code and text after the looked-up message.
            m_objMsgInfo.SearchMsg("03014", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsPrint", "Setup", objMsg.Msg)
            Setup = 1
        End Try
    End Function
    ''' <summary>
    ''' Opens the port as Setup left it; any exception from Open yields 1 with message 03015.
    ''' </summary>
    Public Function Open(ByRef objMsg As clsMsg) As Integer
        Open = 1
        Try

            'ポートオープン
            m_objPort.Open()
            Open = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03015", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsPrint", "Open", objMsg.Msg)
            Open = 1
        End Try

    End Function
    ''' <summary>
    ''' Closes the port and then disposes it; a failure at either step returns 1 with message 03016.
    ''' </summary>
    Public Function Close(ByRef objMsg As clsMsg) As Integer
        Close = 1
        Try
            ''ポートクローズ
            m_objPort.Close()
            m_objPort.Dispose()

            Close = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03016", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsPrint", "Close", objMsg.Msg)
            Close = 1
        End Try
    End Function

    ''' <summary>
    ''' Sends the text followed by CR LF, using the port's own string encoding.
    ''' </summary>
    Protected Sub Command(ByVal strCommand As String)
        '文字列送信
        m_objPort.Write(strCommand & vbCrLf)
        ' Each helper follows its write with a fixed 33 ms pause, so no two writes are ever sent
        ' back to back.
        System.Threading.Thread.Sleep(33)
    End Sub
    ''' <summary>
    ''' Echoes the text to the debug output, then sends it as is. It carries the ASCII escape
    ''' commands in the second subclass and the bare CR line ends in the first.
    ''' </summary>
    Protected Sub CommandNoCrLf(ByVal strCommand As String)
        '文字列送信 CRLFなし
        Debug.WriteLine(strCommand)
        m_objPort.Write(strCommand)
        System.Threading.Thread.Sleep(33)
    End Sub

    ''' <summary>
    ''' Unlike Command, this encodes the text plus CR LF to Shift_JIS itself, so Japanese characters
    ''' reach the printer instead of going through the port's default encoding.
    ''' </summary>
    Protected Sub CommandText(ByVal strCommand As String)
        Dim enc = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim byteCommand() As Byte
        byteCommand = enc.GetBytes(strCommand & vbCrLf)
        m_objPort.Write(byteCommand, 0, byteCommand.Length)
        System.Threading.Thread.Sleep(33)
    End Sub
    ''' <summary>
    ''' Writes the whole array unchanged, since the array is only read and never replaced. Before
    ''' writing, it logs a hex dump: the bytes 1B 40, for example, give "1B,40,".
    ''' </summary>
    Protected Sub CommandByte(ByRef byteCommand() As Byte)
        'バイト列送信
        Dim i As Integer
        Dim Str As String = ""
        For i = 0 To byteCommand.Length - 1

            ' "X2" pads each byte to two uppercase hex digits, so 0C prints as 0C and not as C.
            Str = Str & Format(byteCommand(i), "X2") & ","
        Next
        Debug.WriteLine(Str)
        m_objPort.Write(byteCommand, 0, byteCommand.Length)
        System.Threading.Thread.Sleep(33)
    End Sub
End Class


''' <summary>
''' 三栄
''' </summary>
''' <remarks></remarks>
Public Class clsPrintSanEi
    Inherits clsPrint

    ''' <summary>
    ''' Streams one label as raw byte commands. The fixed sequences are built once and several are
    ''' sent many times. Two of them, byteCommandD and byteVerticalPosition, are edited in place
    ''' between sends, so each send depends on every earlier edit. Text goes through
    ''' ChangeSJIS_ByteCode and CommandByte, lines end with a single CR, and the label ends with a
    ''' barcode of CompanyNo and a paper feed. Any exception stops the rest of the label and returns
    ''' 1 with 03017, but the bytes already sent stay sent.
    ''' </summary>
    Public Function PrintExecute(ByRef objMsg As clsMsg) As Integer
        Dim byteLine() As Byte
        PrintExecute = 1
        Try
            'Commandテキスト
            System.Threading.Thread.Sleep(10)
            Dim byteInit() As Byte
            Dim byteReset() As Byte
            Dim byteFont() As Byte
            Dim byteSizeDouble() As Byte
            Dim byteSizeNormal() As Byte
            Dim bytePaperFeed() As Byte
            Dim byteHorizontalfeed() As Byte
            Dim byteHorizontalMove() As Byte
            Dim bytePlusMove() As Byte
            Dim byteMinus() As Byte
            Dim byteCommandC() As Byte
            Dim byteCommandD() As Byte
            Dim byteVerticalfeed() As Byte
            Dim byteVerticalPosition() As Byte
            Dim byteBarcodeMargin() As Byte
            Dim byteBarcodeHri() As Byte
            Dim byteBarcodeWidth() As Byte
            Dim byteBarcodeHeight() As Byte
            Dim byteBarcode() As Byte
            ReDim byteInit(1)
            byteInit(0) = &H1B '(H)
            byteInit(1) = &H40 '(H)
            CommandByte(byteInit)

            ReDim byteReset(2)
            byteReset(0) = &H1B 'PC対応モード
            byteReset(1) = &H6A 'PC対応モード
            byteReset(2) = &H51 'Q
            CommandByte(byteReset)

            ReDim byteFont(2)
            byteFont(0) = &H1C 'フォント
            byteFont(1) = &H43 'C
            byteFont(2) = &H1 'カプラン
            CommandByte(byteFont)

            ReDim byteSizeDouble(2)
            byteSizeDouble(0) = &H1C 'サイズ 幅

            byteSizeDouble(1) = &H57 'W
            byteSizeDouble(2) = &H1 '2倍角

            CommandByte(byteSizeDouble)

            Dim strLine As String
            strLine = "　　　　　　現品票"
            ' This ReDim is replaced inside ChangeSJIS_ByteCode. The bytes sent are the Shift_JIS
            ' encoding of strLine.
            ReDim byteLine(strLine.Length)
            ' strLine has 9 characters, so the ReDim made 10 bytes. All nine are full-width, and
            ' each takes 2 bytes in Shift_JIS, so 18 bytes are sent.
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)


            ReDim byteSizeNormal(2)
            byteSizeNormal(0) = &H1C 'サイズ 幅

            byteSizeNormal(1) = &H57 'W
            byteSizeNormal(2) = &H0 '標準


            CommandByte(byteSizeNormal)

            '改行
            CommandNoCrLf(vbCr)
            CommandNoCrLf(vbCr)

            ReDim byteHorizontalfeed(1)
            byteHorizontalfeed(0) = &H13
            byteHorizontalfeed(1) = &H41 'A X絶対移動
            CommandByte(byteHorizontalfeed)

            ReDim byteCommandC(1)
            byteCommandC(0) = &H13
            byteCommandC(1) = &H43 'C
            CommandByte(byteCommandC)

            ' Bytes 2 to 5 are rewritten later in the barcode section. This first send uses 00 00
            ' 0C 03, the same values that are restored before the closing text.
            ReDim byteVerticalPosition(5)
            byteVerticalPosition(0) = &H13
            byteVerticalPosition(1) = &H4C 'L
            byteVerticalPosition(2) = &H0
            byteVerticalPosition(3) = &H0
            byteVerticalPosition(4) = &HC
            byteVerticalPosition(5) = &H3
            CommandByte(byteVerticalPosition)

            ReDim byteHorizontalMove(1)
            byteHorizontalMove(0) = &H13
            byteHorizontalMove(1) = &H42 'B X 移動
            CommandByte(byteHorizontalMove)

            ' byteCommandC is sent again unchanged. The arrays built once in this part are reused
            ' to the end, so each one must be created before its first send in this sequence.
            CommandByte(byteCommandC)

            ReDim byteCommandD(3)
            byteCommandD(0) = &H13
            byteCommandD(1) = &H44 'D
            byteCommandD(2) = &H0
            byteCommandD(3) = &H0
            CommandByte(byteCommandD)

            ' byteCommandD is reused, and each send transmits whatever bytes 2 and 3 hold at that
            ' moment. When only byte 2 changes, byte 3 keeps its last value. At the last send below,
            ' the bytes sent are 13 44 0C 03 because byte 3 is still 03. Reordering these
            ' assignments changes what is printed.
            byteCommandD(2) = &H1
            CommandByte(byteCommandD)

            byteCommandD(2) = &HFE
            CommandByte(byteCommandD)

            byteCommandD(2) = &HFF
            CommandByte(byteCommandD)

            byteCommandD(2) = &HB
            byteCommandD(3) = &H3
            CommandByte(byteCommandD)

            byteCommandD(2) = &HC
            CommandByte(byteCommandD)

            ReDim bytePlusMove(1)
            bytePlusMove(0) = &H13
            bytePlusMove(1) = &H2B '+ X フォントサイズ加算移動
            CommandByte(bytePlusMove)

            CommandByte(byteHorizontalfeed)

            ReDim byteVerticalfeed(1)
            byteVerticalfeed(0) = &H13
            byteVerticalfeed(1) = &H50 'P フォントサイズ加算改行
            CommandByte(byteVerticalfeed)

            CommandByte(byteVerticalfeed)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)

            ' A Nothing CompanyNo becomes empty text under &, but the barcode section later reads
            ' CompanyNo.Length, which would throw.
            strLine = "　商品コード　　　　　　" & m_objData.CompanyNo
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            ' Rows are separated by runs of byteVerticalfeed sends, not by absolute positions, so
            ' changing one run moves everything printed after it.
            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            strLine = "　メーカー　　　　　　　" & m_objData.MakerName
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)
            CommandByte(byteCommandC)

            ' Both bytes are reset because the previous send left 0C 03. This block sends 00 00,
            ' 01 00, 0B 03 and 0C 03, which is the first such block without its FE and FF sends.
            byteCommandD(2) = &H0
            byteCommandD(3) = &H0
            CommandByte(byteCommandD)
            byteCommandD(2) = &H1
            CommandByte(byteCommandD)
            byteCommandD(2) = &HB
            byteCommandD(3) = &H3
            CommandByte(byteCommandD)
            byteCommandD(2) = &HC
            CommandByte(byteCommandD)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            strLine = "　品　名　　　　　　　　"
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            ' The product name goes on its own row, four full-width spaces in, below the row that
            ' holds only its heading.
            strLine = "　　　　" & m_objData.ProductName
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)
            'ボールド
            byteCommandD(2) = &HFE
            ' Byte 3 must be cleared here because the previous send left it at 03; both sends then
            ' carry 00 in byte 3.
            byteCommandD(3) = &H0
            CommandByte(byteCommandD)
            byteCommandD(2) = &HFF
            CommandByte(byteCommandD)

            CommandByte(byteHorizontalMove)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)

            strLine = "　数　量　　　　　　　　" & m_objData.Amount.ToString
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)
            CommandByte(byteCommandC)
            byteCommandD(2) = &H0
            byteCommandD(3) = &H0
            CommandByte(byteCommandD)
            byteCommandD(2) = &H1
            CommandByte(byteCommandD)
            byteCommandD(2) = &HB
            byteCommandD(3) = &H3
            CommandByte(byteCommandD)
            byteCommandD(2) = &HC
            CommandByte(byteCommandD)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            strLine = "　コメント　　　　　　　"
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            strLine = "　　　　" & m_objData.Comment
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)
            CommandByte(byteCommandC)
            byteCommandD(2) = &H0
            byteCommandD(3) = &H0
            CommandByte(byteCommandD)
            byteCommandD(2) = &H1
            CommandByte(byteCommandD)
            ' These two sends carry 8F 01 and 90 01, and the same 8F 01 pair appears later in
            ' byteVerticalPosition. Byte 3 is set back to 03 before the 0B and 0C sends.
            byteCommandD(2) = &H8F
            byteCommandD(3) = &H1
            CommandByte(byteCommandD)
            byteCommandD(2) = &H90
            CommandByte(byteCommandD)

            byteCommandD(2) = &HB
            byteCommandD(3) = &H3
            CommandByte(byteCommandD)
            byteCommandD(2) = &HC
            CommandByte(byteCommandD)

            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            strLine = "　　　　　　　　　　　　　　　　　　　　　　　検品印"
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)
            CommandByte(byteHorizontalMove)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)

            CommandByte(byteHorizontalfeed)
            CommandByte(byteCommandC)

            ' Bytes 2 and 3 still hold 00 00 from the first send, so this sends 13 4C 00 00 01 00.
            ' The block after it sends 13 4C 8F 01 0C 03.
            byteVerticalPosition(4) = &H1
            byteVerticalPosition(5) = &H0
            CommandByte(byteVerticalPosition)

            byteVerticalPosition(2) = &H8F
            byteVerticalPosition(3) = &H1
            byteVerticalPosition(4) = &HC
            byteVerticalPosition(5) = &H3
            CommandByte(byteVerticalPosition)

            CommandByte(byteHorizontalfeed)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)
            CommandByte(byteHorizontalMove)

            ' Sends 13 44 4C 02 and then 13 44 4D 02.
            byteCommandD(2) = &H4C
            byteCommandD(3) = &H2
            CommandByte(byteCommandD)

            byteCommandD(2) = &H4D
            byteCommandD(3) = &H2
            CommandByte(byteCommandD)

            'バーコード設定
            ReDim byteBarcodeMargin(3)
            ' The four barcode settings are sent before the barcode data below so that they apply
            ' to it.
            byteBarcodeMargin(0) = &H1D
            byteBarcodeMargin(1) = &H4C
            byteBarcodeMargin(2) = &H14
            byteBarcodeMargin(3) = &H0
            CommandByte(byteBarcodeMargin)

            ReDim byteBarcodeHri(2)
            byteBarcodeHri(0) = &H1D
            byteBarcodeHri(1) = &H48
            byteBarcodeHri(2) = &H2
            CommandByte(byteBarcodeHri)

            ReDim byteBarcodeWidth(2)
            byteBarcodeWidth(0) = &H1D
            byteBarcodeWidth(1) = &H77
            byteBarcodeWidth(2) = &H2
            CommandByte(byteBarcodeWidth)

            ReDim byteBarcodeHeight(2)
            byteBarcodeHeight(0) = &H1D
            byteBarcodeHeight(1) = &H68
            byteBarcodeHeight(2) = &H78
            CommandByte(byteBarcodeHeight)

            Dim i As Integer
            ' The array size is CompanyNo.Length + 4: three header bytes, one byte per character,
            ' and a trailing 00. For CompanyNo "1234" that is 8 bytes: 1D 6B 04 31 32 33 34 00.
            ReDim byteBarcode(m_objData.CompanyNo.Length + 3)
            byteBarcode(0) = &H1D
            byteBarcode(1) = &H6B
            byteBarcode(2) = &H4
            For i = 0 To m_objData.CompanyNo.Length - 1
                ' Asc returns the character's code in the system ANSI code page. A code outside 0
                ' to 255, such as a full-width character's, cannot be stored in a Byte, so the
                ' label ends with 03017.
                byteBarcode(i + 3) = Asc(m_objData.CompanyNo.Substring(i, 1))
            Next
            byteBarcode(m_objData.CompanyNo.Length + 3) = &H0
            CommandByte(byteBarcode)

            CommandByte(byteHorizontalfeed)
            CommandByte(byteCommandC)

            ' Restores the first values, 00 00 0C 03, after the barcode edits.
            byteVerticalPosition(2) = &H0
            byteVerticalPosition(3) = &H0
            byteVerticalPosition(4) = &HC
            byteVerticalPosition(5) = &H3
            CommandByte(byteVerticalPosition)

            CommandByte(byteHorizontalfeed)

            CommandByte(byteVerticalfeed)
            CommandByte(byteVerticalfeed)

            ReDim byteMinus(1)
            byteMinus(0) = &H13
            byteMinus(1) = &H2D
            CommandByte(byteMinus)

            strLine = "　　　　　　　　　　　サンプル商会"
            ReDim byteLine(strLine.Length)
            ChangeSJIS_ByteCode(strLine, byteLine)
            CommandByte(byteLine)
            CommandNoCrLf(vbCr)

            '用紙送り
            ReDim bytePaperFeed(2)
            bytePaperFeed(0) = &H1B
            bytePaperFeed(1) = &H4A
            bytePaperFeed(2) = &H87
            CommandByte(bytePaperFeed)

            ' After the last send's own 33 ms pause, the method waits a further 500 ms before
            ' returning, so a Close that follows does not come right after the final bytes.
            System.Threading.Thread.Sleep(500)

            PrintExecute = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03017", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsPrintSanEi", "PrintExecute", objMsg.Msg)
            PrintExecute = 1
        End Try
    End Function

    ''' <summary>
    ''' Replaces the caller's array with the Shift_JIS bytes of strCommand, so its length is the
    ''' byte count and not the character count. Characters that Shift_JIS cannot represent go
    ''' through the encoding's replacement fallback instead of raising. The method returns 1 only if
    ''' the encoding step throws, and in that case the array is left as passed.
    ''' </summary>
    Private Function ChangeSJIS_ByteCode(ByVal strCommand As String, ByRef byteCommand() As Byte) As Integer
        Dim enc As System.Text.Encoding
        Try
            enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            byteCommand = enc.GetBytes(strCommand)
            ChangeSJIS_ByteCode = 0
        Catch ex As Exception
            ChangeSJIS_ByteCode = 1
        End Try
    End Function
End Class

''' <summary>
''' SATO
''' </summary>
''' <remarks></remarks>
Public Class clsPrintSATO
    Inherits clsPrint


    ''' <summary>
    ''' Builds the label with ESC-prefixed text commands. Positions are sent as H and V values, then
    ''' the box lines, fixed labels, field values, a 2D code of strPrintData, and finally Q1 and Z.
    ''' </summary>
    Public Function PrintExecute(ByRef objMsg As clsMsg) As Integer
        ' Every escape command is built as text and sent through CommandNoCrLf, so numbers are
        ' appended as decimal digits: Chr(27) & "H" & 120 sends ESC followed by H120. Only the
        ' Japanese text and the field values go through CommandByte as Shift_JIS bytes.
        PrintExecute = 1
        Dim byteCommand() As Byte
        Dim strCommand As String = ""


        ' The payload for the 2D code is built before any byte is sent. It joins four Data fields
        ' with commas; for example, CompanyNo "A100", Amount 5 and Comment "ok" give "A100,5," &
        ' ArrivalDate & ",ok".
        Try
            '印刷データにはCRを使わない
            Dim strPrintData As String = m_objData.CompanyNo & "," & m_objData.Amount.ToString & "," & m_objData.ArrivalDate & "," & m_objData.Comment
            'Commandテキスト

            System.Threading.Thread.Sleep(10)

            '初期化
            CommandNoCrLf(Chr(27) & "A")
            ' The first H and V place the heading at 120 and 0.
            CommandNoCrLf(Chr(27) & "H" & 120)
            CommandNoCrLf(Chr(27) & "V" & 0)

            'ラベル設定
            CommandNoCrLf(Chr(27) & "L0202")

            CommandNoCrLf(Chr(27) & "K2B")

            '見出し
            strCommand = "現品票"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            'コマンドエリア設定
            CommandNoCrLf(Chr(27) & "L0101")
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 48)
            ' Sends ESC FW0404V320H352 starting from H16 V48. Each FW line below likewise needs
            ' its own H and V sent first.
            CommandNoCrLf(Chr(27) & "FW0404V" & 320 & "H" & 352)

            '基本設定
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 80)
            CommandNoCrLf(Chr(27) & "FW04H" & 352)
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 112)
            CommandNoCrLf(Chr(27) & "FW04H" & 352)
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 176)
            CommandNoCrLf(Chr(27) & "FW04H" & 352)
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 208)
            CommandNoCrLf(Chr(27) & "FW04H" & 352)
            CommandNoCrLf(Chr(27) & "H" & 16)
            CommandNoCrLf(Chr(27) & "V" & 264)
            CommandNoCrLf(Chr(27) & "FW04H" & 352)

            ' Vertical rules use FW02V followed by the V value and are placed at H120, H176 and
            ' H272, with one more horizontal rule at H176 V288.
            CommandNoCrLf(Chr(27) & "H" & 120)
            CommandNoCrLf(Chr(27) & "V" & 48)
            CommandNoCrLf(Chr(27) & "FW02V" & 64)
            CommandNoCrLf(Chr(27) & "H" & 120)
            CommandNoCrLf(Chr(27) & "V" & 176)
            CommandNoCrLf(Chr(27) & "FW02V" & 32)
            CommandNoCrLf(Chr(27) & "H" & 176)
            CommandNoCrLf(Chr(27) & "V" & 264)
            CommandNoCrLf(Chr(27) & "FW02V" & 104)
            CommandNoCrLf(Chr(27) & "H" & 176)
            CommandNoCrLf(Chr(27) & "V" & 288)
            CommandNoCrLf(Chr(27) & "FW04H" & 192)


            CommandNoCrLf(Chr(27) & "H" & 272)
            CommandNoCrLf(Chr(27) & "V" & 288)
            CommandNoCrLf(Chr(27) & "FW02V" & 80)

            ' The fixed labels start at H24 with K1D before the text. Each label's V is 8 more
            ' than the rule above its row: 56 against 48, 88 against 80, 120 against 112, 184
            ' against 176 and 216 against 208.
            CommandNoCrLf(Chr(27) & "H" & 24)
            CommandNoCrLf(Chr(27) & "V" & 56)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "商品コード"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 24)
            CommandNoCrLf(Chr(27) & "V" & 88)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "メーカー"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 24)
            CommandNoCrLf(Chr(27) & "V" & 120)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "品名"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 24)
            CommandNoCrLf(Chr(27) & "V" & 184)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "数　量"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)


            CommandNoCrLf(Chr(27) & "H" & 24)
            CommandNoCrLf(Chr(27) & "V" & 216)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "コメント"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 248)
            CommandNoCrLf(Chr(27) & "V" & 272)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "検品印"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 104)
            CommandNoCrLf(Chr(27) & "V" & 368)
            CommandNoCrLf(Chr(27) & "K1D")
            strCommand = "サンプル商会"
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            ' Field values use K8D and start at H128 beside their labels. ProductName and Comment
            ' are the exceptions: they start at H80 on the row below, at V136 and V240.
            CommandNoCrLf(Chr(27) & "H" & 128)
            CommandNoCrLf(Chr(27) & "V" & 56)
            CommandNoCrLf(Chr(27) & "K8D")
            ' If the field is Nothing, strCommand.Length in the next ReDim throws, and the label
            ' ends with 03017 after the boxes and labels have already been sent.
            strCommand = m_objData.CompanyNo
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 128)
            CommandNoCrLf(Chr(27) & "V" & 88)
            CommandNoCrLf(Chr(27) & "K8D")
            strCommand = m_objData.MakerName
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 80)
            CommandNoCrLf(Chr(27) & "V" & 136)
            CommandNoCrLf(Chr(27) & "K8D")
            strCommand = m_objData.ProductName
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            CommandNoCrLf(Chr(27) & "H" & 128)
            CommandNoCrLf(Chr(27) & "V" & 184)
            CommandNoCrLf(Chr(27) & "K8D")
            strCommand = m_objData.Amount.ToString
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)


            CommandNoCrLf(Chr(27) & "H" & 80)
            CommandNoCrLf(Chr(27) & "V" & 240)
            CommandNoCrLf(Chr(27) & "K8D")
            strCommand = m_objData.Comment
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            CommandByte(byteCommand)

            'バーコード設定
            CommandNoCrLf(Chr(27) & "H" & 48)
            CommandNoCrLf(Chr(27) & "V" & 272)
            CommandNoCrLf(Chr(27) & "2D30,H,02,0,0")
            strCommand = strPrintData
            ReDim byteCommand(strCommand.Length)
            ChangeSJIS_ByteCode(strCommand, byteCommand)
            ' The DN count is the Shift_JIS byte count, taken after encoding. Ten ASCII characters
            ' plus one full-width character make 11 characters but 12 bytes, so ESC DN12, is sent;
            ' strCommand.Length would give 11.
            CommandNoCrLf(Chr(27) & "DN" & byteCommand.Length & ",")
            ' The data bytes follow straight after the count with no CR, so the count must match
            ' them exactly.
            CommandByte(byteCommand)
            CommandNoCrLf(Chr(27) & "Q1")
            CommandNoCrLf(Chr(27) & "Z")

            ' As in the other subclass, the method waits 500 ms after the last command before
            ' returning 0.
            System.Threading.Thread.Sleep(500)

            PrintExecute = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03017", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsPrintSATO", "PrintExecute", objMsg.Msg)
            PrintExecute = 1
        End Try
    End Function

    ''' <summary>
    ''' Works like the other subclass's helper: it replaces the array with the Shift_JIS bytes and
    ''' returns 1 only if encoding throws, leaving the array unchanged in that case.
    ''' </summary>
    Private Function ChangeSJIS_ByteCode(ByVal strCommand As String, ByRef byteCommand() As Byte) As Integer
        Dim enc As System.Text.Encoding
        Try
            enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            byteCommand = enc.GetBytes(strCommand)
            ChangeSJIS_ByteCode = 0
        Catch ex As Exception
            ChangeSJIS_ByteCode = 1
        End Try
    End Function

End Class
End Namespace
