' Drives a handheld label-printing screen. A scanned 14-character barcode is split into a
' 10-character maker number and a 4-digit quantity, and the maker number is looked up in a product
' master. The result is shown on the form and sent to one of four serial label printers, chosen by
' the setup file's PrintKind value 0 to 3. frmMain_Load creates every helper object, stops a
' second instance with a named mutex, then calls Initialize, which opens the barcode library,
' loads the message, setup and product XML files in that order, and opens the printer port. Scans
' travel from Scanner.Scanned to OnScan, which writes the barcode text box and so triggers
' txtBarcodeRead_TextChanged; that handler rebuilds m_objData, and btnPrint_Click later passes it
' to the printer. frmMain_Closed closes the printer port and the barcode library.
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports IdentificationTag.IdentificationTag

''' <summary>
''' Single main form. The m_obj fields are Nothing until frmMain_Load assigns them, so every handler
''' that touches them depends on Load having run first.
''' </summary>
Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' InitializeComponent creates the controls that every method here uses by name, so it has to
    ''' run before Load or any control event.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Shared Sub Main()
        ' My.Forms.frmMain is the form's default instance, so the message loop runs on that one
        ' object and ends when it closes.
        Application.Run(My.Forms.frmMain)
    End Sub

#End Region

    ''' <summary>
    ''' Declared WithEvents so that OnScan can attach through its Handles clause. It is created
    ''' together with the form, before Load runs.
    ''' </summary>
    Public WithEvents Scanner As ScanEvent = New ScanEvent()
    ''' <summary>
    ''' Its Hwnd is given to BcdSetHWND in Initialize as the window the barcode library reports to.
    ''' </summary>
    Dim HandleWindow As cHandleWindow = New cHandleWindow

    '================================================================================
    ' 定数定義
    '================================================================================
    Const ERROR_ALREADY_EXISTS As Integer = 183 '二重起動防止コード

    '================================================================================
    ' BCD(Barcode)関連 API 定数定義
    '================================================================================
    '
    Public Declare Function BcdOpen Lib "BCDCore" () As IntPtr

    ''' <summary>
    ''' Called once, in the Finally block of frmMain_Closed, to pair with the BcdOpen call in
    ''' Initialize.
    ''' </summary>
    Public Declare Sub BcdClose Lib "BCDCore" ()

    ''' <summary>
    ''' Initialize passes True here so that reads are delivered.
    ''' </summary>
    Public Declare Sub BcdIsEnabled Lib "BCDCore" (ByVal bEnable As Boolean)

    Public Declare Sub BcdSetResultType Lib "BCDCore" (ByVal dwType As Integer)

    ''' <summary>
    ''' Initialize passes HandleWindow.Hwnd, not the form's own handle.
    ''' </summary>
    Public Declare Sub BcdSetHWND Lib "BCDCore" (ByVal hWnd As IntPtr)

    ''' <summary>
    ''' OnScan reads the latest scan from this pointer, copying as many Char values as BcdGetLength
    ''' reports.
    ''' </summary>
    Public Declare Function BcdGetString Lib "BCDCore" () As IntPtr

    Public Declare Function BcdGetLength Lib "BCDCore" () As Integer

    Public Declare Sub BcdTrigTurnOn Lib "BCDCore" (ByVal bTrig As Boolean)

    '二重起動防止処理関連 Win API
    '
    <DllImport("CoreDll.Dll")> _
    Private Shared Function GetLastError() As Integer
    End Function

    ''' <summary>
    ''' Returns a handle as Integer. frmMain_Load only tests it against zero and then asks
    ''' GetLastError, because under Win32 an already existing named mutex still yields a nonzero
    ''' handle and sets ERROR_ALREADY_EXISTS.
    ''' </summary>
    <DllImport("CoreDll.Dll", EntryPoint:="CreateMutexW")> _
    Private Shared Function CreateMutex(ByVal lpMutexAttributes As IntPtr, ByVal InitialOwner As Boolean, ByVal MutexName As String) As Integer
    End Function

#Region "メイン処理専用クラスオブジェクト宣言"
    '================================================================================
    ' メイン処理関連
    '================================================================================
    Private m_objCommon As clsCommon '汎用クラス 
    ''' <summary>
    ''' Holds the values read from the setup file: colours, log flag, PrintKind and serial port
    ''' settings. Initialize, SetObjectColor, frmMain_Closed, btnPrint_Click and the printer-change
    ''' dialog read it.
    ''' </summary>
    Private m_objSetupInfo As clsSetupInfo 'セットアップ情報クラス
    ''' <summary>
    ''' The record for the current scan. txtBarcodeRead_TextChanged replaces it with a new instance
    ''' on every text change, the lookup and the handlers fill it, and btnPrint_Click passes it to
    ''' the printer as Data.
    ''' </summary>
    Private m_objData As clsData '印刷情報クラス
    ''' <summary>
    ''' Loaded from XML in Initialize. SearchData completes m_objData from its MakerNo.
    ''' </summary>
    Private m_objProductInfo As clsProductInfo '商品マスタクラス
    ''' <summary>
    ''' There is one printer object for each PrintKind value from 0 to 3. Load creates all four, but
    ''' only the one that matches PrintKind receives Common and the port settings and is opened.
    ''' </summary>
    Private m_objPrintShinsei As clsPrintShinsei '印刷(新盛)クラス
    Private m_objPrintTEC As clsPrintTEC '印刷(東芝TEC)クラス
    Private m_objPrintSanEi As clsPrintSanEi '
    Private m_objPrintSATO As clsPrintSATO '
    ''' <summary>
    ''' Software keyboard. It is enabled only while txtComment has focus and is disabled again on
    ''' close.
    ''' </summary>
    Private m_objInputPanel As InputPanel
    ''' <summary>
    ''' One message table shared by reference with the setup, product, printer and check objects, so
    ''' their errors come from the same loaded file.
    ''' </summary>
    Private m_objMsgInfo As clsMsgInfo 'システムメッセージ情報クラス
    Private m_objCheck As clsCheck 'チェッククラス
#End Region


    '================================================================================
    '
    '   ユーザー定義関数
    '
    '================================================================================
    '================================================================================
    ' Function    : Initialize
    ' Overview    : 初期化処理
    ' Arguments   : objMsg - (O)メッセージオブジェクト
    ' Return      : Integer - 0:正常, 1:異常
    '================================================================================
    Private Function Initialize(ByRef objMsg As clsMsg) As Integer
        ' Order matters. The message file loads first because every later failure fills objMsg
        ' from it. Setup loads next because it supplies the log flag, the colours and PrintKind.
        ' The product master and the colours follow, and the printer is configured last.
        Dim intRtn As Integer = 0
        Dim strMsgXml As String
        Dim strSetupInfoXml As String
        Dim strProductInfoXml As String

        ' Starts at failure, so each GoTo EXIT_FUNCTION exit returns 1 with no further assignment.
        Initialize = 1
        Try
            'バーコードライブラリ使用開始処理
            BcdOpen()
            BcdIsEnabled(True)
            BcdSetResultType(0)
            ' Reads are posted to HandleWindow's window. The library is open before any file is
            ' read, so it stays open even when a later step fails.
            BcdSetHWND(HandleWindow.Hwnd)

            'システムメッセージ情報読込処理
            strMsgXml = clsCommon.DEF_APP_FOLDER & "\" & clsCommon.DEF_MSG_FILE_NAME
            ' The path is the application folder joined to a fixed file name from clsCommon. On a
            ' nonzero result the loader has already filled objMsg, and the function returns 1.
            intRtn = m_objMsgInfo.LoadMsgInfoData(strMsgXml, objMsg)
            If intRtn <> 0 Then
                GoTo EXIT_FUNCTION
            End If
            ' The same clsMsgInfo reference goes to each consumer. It must be loaded first,
            ' because any of these objects may use it to build an error message.
            m_objSetupInfo.MsgInfo = m_objMsgInfo
            m_objProductInfo.MsgInfo = m_objMsgInfo
            '新盛
            m_objPrintShinsei.MsgInfo = m_objMsgInfo
            'TEC
            m_objPrintTEC.MsgInfo = m_objMsgInfo
            '三栄電機
            m_objPrintSanEi.MsgInfo = m_objMsgInfo
            'SATO
            m_objPrintSATO.MsgInfo = m_objMsgInfo

            m_objCheck.MsgInfo = m_objMsgInfo

            'セットアップ情報ファイル読込処理
            strSetupInfoXml = clsCommon.DEF_APP_FOLDER & "\" & clsCommon.DEF_SETUP_FILE_NAME
            ' A failure here skips copying LogWriteFlag to m_objCommon and leaves PrintKind
            ' unread, so nothing after it can run.
            intRtn = m_objSetupInfo.LoadSetupInfoData(strSetupInfoXml, objMsg)
            If intRtn <> 0 Then
                GoTo EXIT_FUNCTION
            End If
            'ログ出力有/無設定
            m_objCommon.LogWriteFlag = m_objSetupInfo.LogWriteFlag

            '商品マスタファイル読込
            strProductInfoXml = clsCommon.DEF_APP_FOLDER & "\" & clsCommon.DEF_PRODUCTINFO_FILE_NAME
            intRtn = m_objProductInfo.LoadProductInfoData(strProductInfoXml, objMsg)
            If intRtn <> 0 Then
                GoTo EXIT_FUNCTION
            End If

            '各コントロール色設定
            intRtn = SetObjectColor(objMsg)
            ' SetObjectColor reads the colours from m_objSetupInfo, so it can only run after the
            ' setup load has succeeded.
            If intRtn <> 0 Then
                GoTo EXIT_FUNCTION
            End If

            ' From here on the result stays 0. Each printer branch shows and logs its own Setup or
            ' Open error, so frmMain_Load does not show the same message a second time.
            Initialize = 0

            'プリントクラス　初期化処理
            Select Case m_objSetupInfo.PrintKind
                ' Each case copies Common and the serial settings from setup into one printer
                ' object, calls Setup to apply them, and only if Setup returns 0 calls Open.
                Case 0
                    '新盛
                    m_objPrintShinsei.Common = m_objCommon
                    m_objPrintShinsei.PortName = m_objSetupInfo.PortName
                    m_objPrintShinsei.BaudRate = m_objSetupInfo.BaudRate
                    m_objPrintShinsei.Parity = m_objSetupInfo.Parity
                    m_objPrintShinsei.DataBits = m_objSetupInfo.DataBits
                    m_objPrintShinsei.StopBits = m_objSetupInfo.StopBits
                    intRtn = m_objPrintShinsei.Setup(objMsg)
                    If intRtn <> 0 Then
                        ' The dialog is shown here, inside Initialize, because the return value is
                        ' already 0 and the caller will not show this message.
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                    intRtn = m_objPrintShinsei.Open(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                Case 1
                    'TEC
                    m_objPrintTEC.Common = m_objCommon
                    m_objPrintTEC.PortName = m_objSetupInfo.PortName
                    m_objPrintTEC.BaudRate = m_objSetupInfo.BaudRate
                    m_objPrintTEC.Parity = m_objSetupInfo.Parity
                    m_objPrintTEC.DataBits = m_objSetupInfo.DataBits
                    m_objPrintTEC.StopBits = m_objSetupInfo.StopBits
                    intRtn = m_objPrintTEC.Setup(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                    intRtn = m_objPrintTEC.Open(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                Case 2
                    'SATO
                    m_objPrintSATO.Common = m_objCommon
                    m_objPrintSATO.PortName = m_objSetupInfo.PortName
                    m_objPrintSATO.BaudRate = m_objSetupInfo.BaudRate
                    m_objPrintSATO.Parity = m_objSetupInfo.Parity
                    m_objPrintSATO.DataBits = m_objSetupInfo.DataBits
                    m_objPrintSATO.StopBits = m_objSetupInfo.StopBits
                    intRtn = m_objPrintSATO.Setup(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                    intRtn = m_objPrintSATO.Open(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                Case 3
                    '三栄電機
                    m_objPrintSanEi.Common = m_objCommon
                    m_objPrintSanEi.PortName = m_objSetupInfo.PortName
                    m_objPrintSanEi.BaudRate = m_objSetupInfo.BaudRate
                    m_objPrintSanEi.Parity = m_objSetupInfo.Parity
                    m_objPrintSanEi.DataBits = m_objSetupInfo.DataBits
                    m_objPrintSanEi.StopBits = m_objSetupInfo.StopBits
                    intRtn = m_objPrintSanEi.Setup(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                    intRtn = m_objPrintSanEi.Open(objMsg)
                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
                        GoTo EXIT_FUNCTION
                    End If
                ' Any other PrintKind leaves every printer unopened. dspSelectedPrinter then shows
                ' the settings-error label.
                Case Else

            End Select

        Catch ex As Exception
            ' In VB, Err.Number and Err.Description describe the caught exception. Initialize is
            ' set back to 1 because the exception may occur after the value was set to 0.
            objMsg.Msg = "メインフォーム初期化処理例外発生：" & Err.Number & "：" & Err.Description
            objMsg.Caption = "Exception"
            objMsg.Buttons = vbOKOnly
            objMsg.Icon = vbCritical
            objMsg.DefBtn = vbDefaultButton1
            m_objCommon.WriteErrLog(Me.Name, "Initialize", objMsg.Msg)
            Initialize = 1
        End Try

' Every early failure jumps here with the return value already decided.
EXIT_FUNCTION:

    End Function

    '================================================================================
    ' Function    : SetObjectColor 
    ' Overview    : 各オブジェクトの配色処理を行う
    ' Arguments   : objMsg - (O)メッセージオブジェクト
    ' Return      : Integer - 0:正常 , 1:異常
    '================================================================================
    Private Function SetObjectColor(ByRef objMsg As clsMsg) As Integer
        ' Each colour is built from the separate Red, Green and Blue values in setup. FromArgb
        ' with three arguments gives an opaque colour and throws for a component outside 0 to 255,
        ' which the Catch turns into a return of 1.
        SetObjectColor = 1

        ' The labels inside pnlItem take the panel colour so they match the panel. The message
        ' label takes the form colour, and the three text boxes share the text colour.
        Try
            'フォーム背景色
            Me.BackColor = Color.FromArgb(m_objSetupInfo.FormBackColor.Red, m_objSetupInfo.FormBackColor.Green, _
                                                                m_objSetupInfo.FormBackColor.Blue)
            'テキストボックス（バーコード読込）背景色
            Me.txtBarcodeRead.BackColor = Color.FromArgb(m_objSetupInfo.TextBackColor.Red, m_objSetupInfo.TextBackColor.Green, _
                                                     m_objSetupInfo.TextBackColor.Blue)
            'テキストボックス（数量）背景色
            Me.txtAmount.BackColor = Color.FromArgb(m_objSetupInfo.TextBackColor.Red, m_objSetupInfo.TextBackColor.Green, _
                                                     m_objSetupInfo.TextBackColor.Blue)
            'テキストボックス（コメント）背景色
            Me.txtComment.BackColor = Color.FromArgb(m_objSetupInfo.TextBackColor.Red, m_objSetupInfo.TextBackColor.Green, _
                                                     m_objSetupInfo.TextBackColor.Blue)
            'メッセージラベル
            Me.lblMsg.BackColor = Color.FromArgb(m_objSetupInfo.FormBackColor.Red, m_objSetupInfo.FormBackColor.Green, _
                                                     m_objSetupInfo.FormBackColor.Blue)
            'パネル背景色
            pnlItem.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                                m_objSetupInfo.PanelBackColor.Blue)
            '商品コード（タイトル）ラベル
            Me.lblProductCodeTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '商品コードラベル
            Me.lblProductCode.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            'メーカー（タイトル）ラベル
            Me.lblMakerTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            'メーカーラベル
            Me.lblMaker.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '品名（タイトル）ラベル
            Me.lblProductNameTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '品名ラベル
            Me.lblProductName.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '数量（タイトル）ラベル
            Me.lblAmountTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '入荷日（タイトル）ラベル
            Me.lblArriveDateTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '入荷日ラベル
            Me.lblArriveDate.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            'コメント（タイトル）ラベル
            Me.lblCommentTitle.BackColor = Color.FromArgb(m_objSetupInfo.PanelBackColor.Red, m_objSetupInfo.PanelBackColor.Green, _
                                                        m_objSetupInfo.PanelBackColor.Blue)
            '現品票印刷ボタン
            Me.btnPrint.BackColor = Color.FromArgb(m_objSetupInfo.ButtonBackColor.Red, m_objSetupInfo.ButtonBackColor.Green, _
                                                        m_objSetupInfo.ButtonBackColor.Blue)
            SetObjectColor = 0

        Catch ex As Exception
            ' The looked-up message text has the error number and description appended, so the
            ' caller's dialog and the log both show the exception.
            m_objMsgInfo.SearchMsg("03006", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog(Me.Name, "SetObjectColor", objMsg.Msg)
            SetObjectColor = 1
        End Try

    End Function

    '================================================================================
    ' Function    : SetDispData 
    ' Overview    : データ表示処理
    ' Arguments   : objMsg - (O)メッセージオブジェクト
    ' Return      : Integer - 0:正常 , 1:異常
    '================================================================================
    Private Function SetDispData(ByRef objMsg As clsMsg) As Integer
        SetDispData = 1
        Try
            ' Copies the record built in txtBarcodeRead_TextChanged onto the panel. The
            ' product-code label shows CompanyNo, and btnPrint_Click treats an empty product-code
            ' label as meaning no product is loaded.
            Me.lblProductCode.Text = m_objData.CompanyNo
            Me.lblMaker.Text = m_objData.MakerName
            Me.lblProductName.Text = m_objData.ProductName
            ' The Amount value becomes text through VB's implicit conversion; for example, 25
            ' shows as "25".
            Me.txtAmount.Text = m_objData.Amount
            Me.lblArriveDate.Text = m_objData.ArrivalDate
            Me.txtComment.Text = m_objData.Comment
            SetDispData = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03007", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog(Me.Name, "SetDispData", objMsg.Msg)
            SetDispData = 1
        End Try
    End Function

    '================================================================================
    ' Function    : ClearDispData
    ' Overview    : 入力データ表示クリア処理
    ' Arguments   : objMsg - (I/O)Msg（エラー）オブジェクト  
    ' Return      : Integer - 0:正常, 1:異常
    '================================================================================
    Private Function ClearDispData(ByRef objMsg As clsMsg) As Integer
        ClearDispData = 1
        Try
            ' Empties exactly the fields that SetDispData fills, so a rejected scan leaves nothing
            ' from the previous product, and the empty product-code label blocks printing.
            Me.lblProductCode.Text = ""
            Me.lblMaker.Text = ""
            Me.lblProductName.Text = ""
            Me.txtAmount.Text = ""
            Me.lblArriveDate.Text = ""
            Me.txtComment.Text = ""
            ClearDispData = 0
        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03022", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog(Me.Name, "ClearDispData", objMsg.Msg)
            ClearDispData = 1
        End Try
    End Function


    '================================================================================
    '
    '   イベントハンドラー
    '
    '================================================================================

    '================================================================================
    ' Function    : frmMain_Load
    ' Overview    : フォームロードイベント処理
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim intRtn As Integer
        Dim objMsg As New clsMsg

        Try
            '各専用オブジェクト生成処理
            m_objSetupInfo = New clsSetupInfo
            ' All objects are created before the mutex check and before Initialize, because the
            ' error paths and frmMain_Closed call m_objCommon and m_objMsgInfo.
            m_objCommon = New clsCommon
            m_objData = New clsData
            m_objProductInfo = New clsProductInfo
            m_objPrintShinsei = New clsPrintShinsei
            m_objPrintTEC = New clsPrintTEC
            m_objPrintSanEi = New clsPrintSanEi
            m_objPrintSATO = New clsPrintSATO
            m_objInputPanel = New InputPanel
            'システムメッセージオブジェクト生成処理
            m_objMsgInfo = New clsMsgInfo
            m_objCheck = New clsCheck

            ' Written before the single-instance check, so a second launch also logs an
            ' application start.
            m_objCommon.WriteEventLog(Me.Name, "frmMain_Load", "アプリケーション開始", clsCommon.E_LogWriteFlag.DEF_APP)

            '他に起動していないかのチェック
            If CreateMutex(IntPtr.Zero, True, Reflection.Assembly.GetExecutingAssembly().GetName().Name) <> 0 Then
                ' The mutex name is the assembly name, so any second copy of the same program
                ' finds the existing mutex. Only GetLastError tells a new mutex apart from an
                ' existing one.
                If GetLastError() = ERROR_ALREADY_EXISTS Then
                    '既に起動していればメッセージを表示し終了
                    objMsg.Msg = "すでに起動しています。"
                    objMsg.Caption = "Error"
                    objMsg.Buttons = vbOKOnly
                    objMsg.Icon = vbExclamation
                    objMsg.DefBtn = vbDefaultButton1
                    MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                    ' Application.Exit returns to this handler, so Load ends here, before
                    ' Initialize opens the scanner and the printer port.
                    Application.Exit()
                    Exit Sub
                End If
            End If
            m_objCommon.WriteEventLog(Me.Name, "frmMain_Load", "フォームロードイベント開始", clsCommon.E_LogWriteFlag.DEF_FORM)

            '初期化処理
            intRtn = Initialize(objMsg)
            ' A failed Initialize does not stop Load. The status text and the printer label below
            ' are still set, and the form stays open.
            If intRtn <> 0 Then
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
            End If

            'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
            m_objMsgInfo.SearchMsg("00000", objMsg)
            ' Reusing objMsg overwrites any Initialize error, which has already been shown, with
            ' the waiting-status text.
            lblMsg.Text = objMsg.Msg

            '現在使用設定されているプリンタ表示
            dspSelectedPrinter(m_objSetupInfo.PrintKind)

            m_objCommon.WriteEventLog(Me.Name, "frmMain_Load", "フォームロードイベント終了", clsCommon.E_LogWriteFlag.DEF_FORM)

        Catch ex As Exception
            ' The appended error number and description identify the exception in the dialog and
            ' in the error log.
            m_objMsgInfo.SearchMsg("03000", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
            m_objCommon.WriteErrLog(Me.Name, "frmMain_Load", objMsg.Msg)
        End Try

    End Sub


    '================================================================================
    ' Function    : frmMain_Closed
    ' Overview    : フォームクローズドイベント処理
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub frmMain_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim intRtn As Integer
        Dim objMsg As New clsMsg
        Try
            ' Logged before the printer is closed, so the log shows the start of shutdown even
            ' when closing fails.
            m_objCommon.WriteEventLog(Me.Name, "frmMain_Closed", "フォームクローズイベント開始", clsCommon.E_LogWriteFlag.DEF_FORM)

            ' Closes only the printer object chosen by PrintKind, the same one Initialize
            ' configured. A close failure is logged without a dialog.
            Select Case m_objSetupInfo.PrintKind
                Case 0
                    '新盛
                    intRtn = m_objPrintShinsei.Close(objMsg)
                    If intRtn <> 0 Then
                        m_objCommon.WriteErrLog(Me.Name, "frmMain_Closed", objMsg.Msg)
                    End If
                Case 1
                    'TEC
                    intRtn = m_objPrintTEC.Close(objMsg)
                    If intRtn <> 0 Then
                        m_objCommon.WriteErrLog(Me.Name, "frmMain_Closed", objMsg.Msg)
                    End If
                Case 2
                    'SATO
                    intRtn = m_objPrintSATO.Close(objMsg)
                    If intRtn <> 0 Then
                        m_objCommon.WriteErrLog(Me.Name, "frmMain_Closed", objMsg.Msg)
                    End If
                Case 3
                    '三栄電機
                    intRtn = m_objPrintSanEi.Close(objMsg)
                    If intRtn <> 0 Then
                        m_objCommon.WriteErrLog(Me.Name, "frmMain_Closed", objMsg.Msg)
                    End If
                Case Else

            End Select

        Catch ex As Exception
            ' Exceptions are only logged here, and the Finally block below still runs.
            m_objMsgInfo.SearchMsg("03001", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog(Me.Name, "frmMain_Closed", objMsg.Msg)
        Finally
            'バーコードライブラリ使用終了処理
            BcdClose()
            'キーボード閉じる
            m_objInputPanel.Enabled = False
            ' The Finally block runs after a printer-close error or an exception, so BcdClose and
            ' hiding the input panel happen on every exit from this handler.
            m_objCommon.WriteEventLog(Me.Name, "frmMain_Closed", "フォームクローズイベント終了", clsCommon.E_LogWriteFlag.DEF_FORM)
        End Try

    End Sub


    '================================================================================
    ' Function    : btnPrint_Click
    ' Overview    : 現品票印刷ボタン押下イベント処理
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim intRtn As Integer
        Dim objMsg As New clsMsg
        Try
            ' Logged at entry, before the product check, so even a rejected press appears in the
            ' event log.
            m_objCommon.WriteEventLog(Me.Name, "btnPrint_Click", "現品票印刷ボタン押下イベント開始", clsCommon.E_LogWriteFlag.DEF_EVENT)

            '商品コードが未設定の場合、処理を終了し商品コード未設定を知らせるメッセージを表示

            If Me.lblProductCode.Text = "" Then
                ' An empty product-code label means no scan has passed the lookup since the last
                ' clear, so there is no valid record to print.
                m_objMsgInfo.SearchMsg("02007", objMsg)
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
                Exit Sub

            End If
        
            Threading.Thread.Sleep(100)
            
            ' The button is disabled while printing, and each exit after this point sets it back
            ' to True: the failure exits, the normal end and the Catch.
            btnPrint.Enabled = False
            ' Focus goes back to the barcode box with its text selected, so the next scan replaces
            ' the old text.
            txtBarcodeRead.Focus()
            txtBarcodeRead.SelectAll()

            ' The current m_objData goes to the printer chosen by PrintKind. If an earlier failed
            ' print closed the port, it is opened again before sending.
            Select Case m_objSetupInfo.PrintKind
                Case 0

                    '新盛
                    m_objPrintShinsei.Data = m_objData
                    If Not m_objPrintShinsei.Port.IsOpen Then m_objPrintShinsei.Open(objMsg)
                    intRtn = m_objPrintShinsei.PrintExecute(objMsg)

                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)

                        ' A failed print closes the port here. The next print opens it again
                        ' before sending.
                        intRtn = m_objPrintShinsei.Close(objMsg)
                        ' If closing also fails, its message replaces the print error in objMsg
                        ' and is shown as well. Either way the button is re-enabled and the
                        ' handler ends.
                        If intRtn <> 0 Then
                            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                            m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
                            btnPrint.Enabled = True
                            Exit Sub
                        End If

                        btnPrint.Enabled = True
                        Exit Sub
                    End If

                Case 1
                    'TEC
                    m_objPrintTEC.Data = m_objData
                    If Not m_objPrintTEC.Port.IsOpen Then m_objPrintTEC.Open(objMsg)
                    intRtn = m_objPrintTEC.PrintExecute(objMsg)

                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)

                        ' The same close-after-failure sequence as the PrintKind 0 branch.
                        intRtn = m_objPrintTEC.Close(objMsg)
                        If intRtn <> 0 Then
                            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                            m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
                            btnPrint.Enabled = True
                            Exit Sub
                        End If

                        btnPrint.Enabled = True
                        Exit Sub
                    End If
                Case 2
                    'SATO
                    m_objPrintSATO.Data = m_objData
                    If Not m_objPrintSATO.Port.IsOpen Then m_objPrintSATO.Open(objMsg)
                    intRtn = m_objPrintSATO.PrintExecute(objMsg)

                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)

                        ' The same close-after-failure sequence as the PrintKind 0 branch.
                        intRtn = m_objPrintSATO.Close(objMsg)
                        If intRtn <> 0 Then
                            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                            m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
                            btnPrint.Enabled = True
                            Exit Sub
                        End If

                        btnPrint.Enabled = True
                        Exit Sub
                    End If
                Case 3
                    '三栄電機
                    m_objPrintSanEi.Data = m_objData
                    If Not m_objPrintSanEi.Port.IsOpen Then m_objPrintSanEi.Open(objMsg)
                    intRtn = m_objPrintSanEi.PrintExecute(objMsg)

                    If intRtn <> 0 Then
                        MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                        m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)

                        ' The same close-after-failure sequence as the PrintKind 0 branch.
                        intRtn = m_objPrintSanEi.Close(objMsg)
                        If intRtn <> 0 Then
                            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                            m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
                            btnPrint.Enabled = True
                            Exit Sub
                        End If

                        btnPrint.Enabled = True
                        Exit Sub
                    End If
                Case Else

            End Select

            ' Reached after a successful print, and also for a PrintKind outside 0 to 3, where
            ' nothing is sent.
            btnPrint.Enabled = True
            m_objCommon.WriteEventLog(Me.Name, "btnPrint_Click", "現品票印刷ボタン押下イベント終了", clsCommon.E_LogWriteFlag.DEF_EVENT)

        Catch ex As Exception
            ' Restoring the button in the Catch keeps it usable after an unexpected exception.
            m_objMsgInfo.SearchMsg("03002", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
            m_objCommon.WriteErrLog(Me.Name, "btnPrint_Click", objMsg.Msg)
            btnPrint.Enabled = True
        End Try
    End Sub

    '================================================================================
    ' Function    : txtBarcodeRead_TextChanged
    ' Overview    : テキストボックス（バーコード読込）テキスト変更イベント処理
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub txtBarcodeRead_TextChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles txtBarcodeRead.TextChanged
        ' Runs on every change to the barcode text, whether from OnScan or from typing, and checks
        ' each value on its own. Every failure path below shows a dialog, reselects the box and
        ' exits.
        Dim intRtn As Integer = 0
        Dim objMsg As New clsMsg
        Dim strAmount As String

        Try
            'txtBarcodeRead.Textから１４バイトのメーカーナンバーと数量を切り出し"txtBarcodeRead_TextChanged"の関数内でm_objData.MakerNo、m_objData.Amount(数量)にセット

            m_objCommon.WriteEventLog(Me.Name, "txtBarcodeRead_TextChanged", "バーコード読み込みテキストボックステキスト変更イベント開始", clsCommon.E_LogWriteFlag.DEF_EVENT)

            '商品情報クラス実体生成
            m_objData = New clsData

            '入力データ表示クリア処理
            intRtn = ClearDispData(objMsg)
            ' A new clsData has already replaced the old record at this point, so after any
            ' failure below m_objData holds no product, and the cleared label blocks printing.
            If intRtn <> 0 Then
                'Err表示
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                txtBarcodeRead.Focus()
                txtBarcodeRead.SelectAll()
                lblMsg.Text = objMsg.Msg
                'ステータスを'待機中...'に変更し、キー入力待ち
                m_objMsgInfo.SearchMsg("00000", objMsg)
                m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
                Exit Sub
            End If

            '入力データ表示クリア後、入力データ数チェック
            If Me.txtBarcodeRead.Text.Length <> 14 Then
                '入力データ数が異なれば、メッセージ「０２００１」を表示
                m_objMsgInfo.SearchMsg("02001", objMsg)
                ' The accepted layout is exactly 14 characters. Characters 1 to 10 are the maker
                ' number and 11 to 14 are the quantity; for example, "ABCDEFGHIJ0025" gives
                ' MakerNo "ABCDEFGHIJ" and quantity text "0025".
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                txtBarcodeRead.Focus()
                txtBarcodeRead.SelectAll()
                'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
                m_objMsgInfo.SearchMsg("00000", objMsg)
                lblMsg.Text = objMsg.Msg
                m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
                Exit Sub

            Else
                'ステータス表示消去
                lblMsg.Text = ""
                'バーコード読み込みデータから製品Noに該当する部分を切り出し
                m_objData.MakerNo = Mid(Me.txtBarcodeRead.Text, 1, 10)

                '入荷日以外のデータをセットする為、商品情報クラスの検索処理を行う
                intRtn = m_objProductInfo.SearchData(m_objData, objMsg)
                ' SearchData uses MakerNo to fill the other product fields that SetDispData later
                ' shows, such as code, maker and name. A nonzero result means it has set objMsg.
                If intRtn <> 0 Then
                    'Err表示
                    MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                    txtBarcodeRead.Focus()
                    txtBarcodeRead.SelectAll()
                    'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
                    m_objMsgInfo.SearchMsg("00000", objMsg)
                    lblMsg.Text = objMsg.Msg
                    m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
                    Exit Sub
                End If

                '数量写し
                strAmount = Mid(Me.txtBarcodeRead.Text, 11, 4)
                '入力数値項目チェック
                intRtn = m_objCheck.InputCheckNumericRange(1, 9999, strAmount, 0, "数量", objMsg)
                ' The four quantity characters are checked against the bounds 1 and 9999 before
                ' conversion. For example, "0025" passes and CInt turns it into 25.
                If intRtn <> 0 Then
                    MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                    txtBarcodeRead.Focus()
                    txtBarcodeRead.SelectAll()
                    'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
                    m_objMsgInfo.SearchMsg("00000", objMsg)
                    lblMsg.Text = objMsg.Msg
                    m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
                    Exit Sub
                End If

                'OK
                m_objData.Amount = CInt(strAmount)

                '入荷日写し
                m_objData.ArrivalDate = Format(System.DateTime.Now, "yyyy/MM/dd")

                '入力データを表示
                intRtn = SetDispData(objMsg)
                ' Display comes last, after Amount and ArrivalDate are set. ArrivalDate is today's
                ' date formatted yyyy/MM/dd when the scan is taken, not a value from the barcode.
                If intRtn <> 0 Then
                    'Err表示
                    MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                    txtBarcodeRead.Focus()
                    txtBarcodeRead.SelectAll()
                    'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
                    m_objMsgInfo.SearchMsg("00000", objMsg)
                    lblMsg.Text = objMsg.Msg
                    m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
                    Exit Sub
                End If
            End If

            m_objCommon.WriteEventLog(Me.Name, "txtBarcodeRead_TextChanged", "バーコード読み込みテキストボックステキスト変更イベント終了", clsCommon.E_LogWriteFlag.DEF_EVENT)

        Catch ex As Exception
            ' Any exception, including one from a conversion, shows the message, reselects the box
            ' and sets the waiting status, like the other failure paths.
            m_objMsgInfo.SearchMsg("03003", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
            txtBarcodeRead.Focus()
            txtBarcodeRead.SelectAll()
            'ステータスを'待機中...'に変更し、キー入力（バーコードリーダ読込）待ち
            m_objMsgInfo.SearchMsg("00000", objMsg)
            lblMsg.Text = objMsg.Msg
            m_objCommon.WriteErrLog(Me.Name, "txtBarcodeRead_TextChanged", objMsg.Msg)
        End Try
    End Sub


    '================================================================================
    ' Function    : txtBarcodeRead_GotFocus
    ' Overview    : テキストボックス（バーコード読込）フォーカス取得イベント処理
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub txtBarcodeRead_GotFocus(ByVal sender As System.Object, _
        ByVal e As System.EventArgs)
        'ステータス表示消去
        lblMsg.Text = ""
    End Sub


    '================================================================================
    ' Function    : txtAmount_LostFocus
    ' Overview    : テキストボックス（数量）フォーカス喪失イベント
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub txtAmount_LostFocus(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles txtAmount.LostFocus

        Dim objMsg As New clsMsg

        Try
            m_objCommon.WriteEventLog(Me.Name, "txtAmount_LostFocus", "数量テキストボックスフォーカス喪失イベント開始", clsCommon.E_LogWriteFlag.DEF_EVENT)

            ' Lets the operator correct the quantity. Only a value that passes is written to
            ' m_objData.Amount, and the printer reads that value, not the text box.
            If Me.txtAmount.Text = "" Then
                m_objMsgInfo.SearchMsg("02008", objMsg)
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                m_objCommon.WriteErrLog(Me.Name, "txtAmount_LostFocus", objMsg.Msg)
                Me.txtAmount.Focus()
                Exit Sub
            End If

            '入力数値項目チェック
            If m_objCheck.InputCheckNumericRange(1, 9999, Me.txtAmount.Text, 0, "数量", objMsg) <> 0 Then
                ' Focus goes back to the box with its text selected, so the operator can retype an
                ' out-of-range or non-numeric quantity.
                MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
                m_objCommon.WriteErrLog(Me.Name, "txtAmount_LostFocus", objMsg.Msg)
                Me.txtAmount.Focus()
                Me.txtAmount.SelectAll()
                Exit Sub
            End If

            'OK
            m_objData.Amount = CInt(Me.txtAmount.Text)

            m_objCommon.WriteEventLog(Me.Name, "txtAmount_LostFocus", "数量テキストボックスフォーカス喪失イベント終了", clsCommon.E_LogWriteFlag.DEF_EVENT)

        Catch ex As Exception
            m_objMsgInfo.SearchMsg("03004", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            MessageBox.Show(objMsg.Msg, objMsg.Caption, objMsg.Buttons, objMsg.Icon, objMsg.DefBtn)
            m_objCommon.WriteErrLog(Me.Name, "txtAmount_LostFocus", objMsg.Msg)
        End Try
    End Sub

    '================================================================================
    ' Function    : txtComment_GotFocus
    ' Overview    : テキストボックス（コメント）フォーカス獲得イベント
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub txtComment_GotFocus(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles txtComment.GotFocus
        'キーボード表示
        m_objInputPanel.Enabled = True
    End Sub

    '================================================================================
    ' Function    : txtComment_LostFocus
    ' Overview    : テキストボックス（コメント）フォーカス喪失イベント
    ' Arguments   : sender - (I)送り側オブジェクト
    '             : e - (I)イベント引数
    ' Return      : なし
    '================================================================================
    Private Sub txtComment_LostFocus(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) Handles txtComment.LostFocus

        '入力データ抽出処理
        Me.m_objData.Comment = Me.txtComment.Text
        'キーボード閉じる
        m_objInputPanel.Enabled = False
        ' The comment reaches m_objData only here, when the box loses focus. Refresh repaints the
        ' form after the input panel is hidden.
        Me.Refresh()
    End Sub


#Region "バーコード読込イベント"

    ' --------------------------------------------------------------------------------
    ' Function    : OnScan
    ' Overview    : スキャンイベント（ScanEventクラスから呼ばれる）
    ' Arguments   : e - (I)Scanされたデータを含むScannedParamオブジェクト
    ' Return      : なし
    ' --------------------------------------------------------------------------------
    Private Sub OnScan(ByVal sender As Object, ByVal e As ScannedParam) Handles Scanner.Scanned
        ' An ErrCode of 0 means a good read. Any other code leaves the barcode box unchanged.
        If e.ErrCode = 0 Then
            Dim buf() As Char
            Dim ptr As IntPtr
            Dim i, len As Integer
            Dim str As String = ""

            ' リーダーから送られてきた読み込みデータを取得する
            ptr = BcdGetString()

            '読み込みデータのバイト数を取得する
            len = BcdGetLength()
            ' BcdGetLength gives the number of values to copy. Marshal.Copy into a Char array
            ' reads that many Char values from the library's pointer.
            ReDim buf(len)

            'ASCII形式に変換
            Runtime.InteropServices.Marshal.Copy(ptr, buf, 0, len)

            ' Only the first len elements are joined; for example, a len of 14 gives a
            ' 14-character string, the length txtBarcodeRead_TextChanged accepts. Setting the Text
            ' property then raises TextChanged, which does the parsing and the lookup.
            For i = 0 To len - 1
                str = str + buf(i)
            Next

            '読み込みバーコード表示
            txtBarcodeRead.Text = str
        Else
            ' 原因を内部情報から調査
        End If
    End Sub

#End Region

    '================================================================================
    ' Function    : dspSelectedPrinter
    ' Overview    : 設定されたプリンタ表示処理
    ' Arguments   : strPrinter - (I)プリンタMake
    ' Return      : なし
    '================================================================================
    Private Sub dspSelectedPrinter(ByVal strPrinter As String)
        ''現在使用設定されているプリンタ表示
        Select Case strPrinter
            ' PrintKind is compared as the text "0" to "3", the same four values that choose the
            ' printer object in Initialize and the other handlers.
            Case "0"
                lblSelectedPrinter.Text = "新　盛"
            Case "1"
                lblSelectedPrinter.Text = "東芝TEC"
            Case "2"
                lblSelectedPrinter.Text = "　SATO　"
            Case "3"
                lblSelectedPrinter.Text = "三栄電機"
            Case Else
                ' Any other value, including an empty one, is shown as a settings error.
                lblSelectedPrinter.Text = "設定異常！"
        End Select
        ' Repaints at once so the label is visible right after Load.
        Me.Refresh()
    End Sub

#Region "プリンター選択"
    ' --------------------------------------------------------------------------------
    ' Overview    : プリンター選択：ペータンダブルクリックイベント
    ' --------------------------------------------------------------------------------
    Private Sub picNorlevel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNorlevel.DoubleClick
        ' The default button is No, so pressing Enter in the confirmation does not open the
        ' settings form.
        Dim result As DialogResult

        '確認メッセージダイアログ　「はい、いいえ」　はい選択で設定画面に遷移
        result = MessageBox.Show("プリンタを変更しますか？", "Printer Change", MessageBoxButtons.YesNo, _
        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If result = DialogResult.Yes Then
            ' --------------------------------------------------
            ' プリンタ設定画面オープン
            ' --------------------------------------------------
            Dim objSettingForm As New frmSetting
            ' The settings form receives the current PrintKind and port name. This handler reads
            ' nothing back from it and does not reload setup or reopen a printer.
            objSettingForm.strSetPrinter = Me.m_objSetupInfo.PrintKind
            objSettingForm.strSetPort = Me.m_objSetupInfo.PortName
            objSettingForm.ShowDialog()
            ' ShowDialog does not dispose the form when it closes, so it is disposed here after it
            ' returns.
            objSettingForm.Dispose()
        End If
    End Sub

#End Region


End Class
