Imports System.Drawing
Imports System.IO.Ports
Imports System.Reflection
Imports Xunit.Abstractions
Imports Xunit.Sdk

''' <summary>Runs a class's tests in the order of their names, for tests that share one running program.</summary>
Public Class ByName
    Implements ITestCaseOrderer
    ''' <summary>
    ''' Tests run sorted by method name with the default string comparer, so step numbers must stay
    ''' two digits: Step10 sorts after Step09, while Step2 would sort after Step10. OrderBy is
    ''' stable, so the InlineData cases of one Theory keep the order xUnit enumerated them in.
    ''' </summary>
    Public Function OrderTestCases(Of TTestCase As ITestCase)(ByVal testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function
End Class

''' <summary>The jobs of the forms, in the order a user meets them, on one running program.</summary>
<TestCaseOrderer("IdentificationTag.ByName", "IdentificationTag.Tests")>
Public Class FormJobs
    Implements IClassFixture(Of RunningProgram)
    Private ReadOnly m_objProgram As RunningProgram
    ''' <summary>
    ''' Every step reaches the single form held by the class fixture, so whatever one step leaves
    ''' behind, such as a looked-up product, the amount or the printer port, is where the next step
    ''' starts.
    ''' </summary>
    Private ReadOnly m_objForm As frmMain

    Public Sub New(ByVal objProgram As RunningProgram)
        m_objProgram = objProgram
        m_objForm = objProgram.Form
    End Sub

    Private Function OnUi(Of T)(ByVal fn As Func(Of T)) As T
        Return m_objProgram.OnUi(fn)
    End Function

    Private Sub OnUi(ByVal act As Action)
        m_objProgram.OnUi(act)
    End Sub

    ''' <summary>Runs act on the UI thread, answering the boxes it opens; returns their texts.</summary>
    Private Function Ui(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' Both act and the answers run inside one UI-thread call, so any box that act opens can be
        ' answered before control returns to the test thread.
        Return OnUi(Function() Answering(act, answers))
    End Function

    ''' <summary>Types a barcode into an emptied box.</summary>
    Private Function Typed(ByVal strBarcode As String) As List(Of String)
        ' The box is emptied first so that typing a barcode is still a change when the same code
        ' is already there. Setting a TextBox to its current text raises no TextChanged. Only the
        ' boxes from the second call are returned.
        Ui(Sub() m_objForm.txtBarcodeRead.Text = "")
        Return Ui(Sub() m_objForm.txtBarcodeRead.Text = strBarcode)
    End Function

    Private Function Data() As clsData
        ' The form's field is found by its name string, so renaming m_objData, m_objPrintShinsei
        ' or m_objInputPanel in frmMain breaks these helpers and the checks in Step15.
        Return DirectCast(PrivateField(m_objForm, "m_objData"), clsData)
    End Function

    Private Function Printer() As clsPrintShinsei
        Return DirectCast(PrivateField(m_objForm, "m_objPrintShinsei"), clsPrintShinsei)
    End Function

    Private Function Keyboard() As Microsoft.WindowsCE.Forms.InputPanel
        Return DirectCast(PrivateField(m_objForm, "m_objInputPanel"), Microsoft.WindowsCE.Forms.InputPanel)
    End Function

    Private Function DoubleClickLogo(ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' OnDoubleClick is protected on Control, so it is reached through reflection and invoked
        ' on picNorlevel inside Ui, letting the answers reply to the dialogs that the double-click
        ' opens.
        Dim objRaise = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return Ui(Sub() objRaise.Invoke(m_objForm.picNorlevel, {EventArgs.Empty}), answers)
    End Function

    <Fact>
    Public Sub Step01_StartShowsWaitingThePrinterAndTheColours()
        Assert.Equal("待機中...", OnUi(Function() m_objForm.lblMsg.Text))
        Assert.Equal("新　盛", OnUi(Function() m_objForm.lblSelectedPrinter.Text))
        Assert.Equal(Color.FromArgb(224, 224, 224).ToArgb(), OnUi(Function() m_objForm.btnPrint.BackColor.ToArgb()))
        ' The port is already open after startup, before any print has run.
        Assert.True(Printer().Port.IsOpen)
    End Sub

    <Fact>
    Public Sub Step02_ScanLooksTheProductUp()
        m_objProgram.Scan("49012345670012")
        ' The scan goes through m_objProgram rather than the UI thread, so the step polls until
        ' lblProductCode fills before reading any control.
        m_objProgram.WaitFor(Function() m_objForm.lblProductCode.Text <> "")
        Assert.Equal("49012345670012", OnUi(Function() m_objForm.txtBarcodeRead.Text))
        ' The arrival date shown after a lookup is expected to be the current date in yyyy/MM/dd
        ' form.
        Assert.Equal({"A10001", "山田工業", "六角ボルト M8", "12", Format(Date.Now, "yyyy/MM/dd")},
                     OnUi(Function() {m_objForm.lblProductCode.Text, m_objForm.lblMaker.Text, m_objForm.lblProductName.Text,
                                      m_objForm.txtAmount.Text, m_objForm.lblArriveDate.Text}))
    End Sub

    <Fact>
    Public Sub Step03_TypedBarcodeIsLookedUp()
        ' A typed barcode that is found raises no box and leaves lblMsg empty.
        Assert.Empty(Typed("45100000110003"))
        Assert.Equal({"B20001", "川北製作所", "平座金 8mm", "3"},
                     OnUi(Function() {m_objForm.lblProductCode.Text, m_objForm.lblMaker.Text, m_objForm.lblProductName.Text, m_objForm.txtAmount.Text}))
        Assert.Equal("", OnUi(Function() m_objForm.lblMsg.Text))
    End Sub

    <Theory>
    <InlineData("4510000011000", "02001", "")>
    <InlineData("12345678900001", "02002", "")>
    <InlineData("45100000110000", "02005", "数量に1～9999")>
    Public Sub Step04_BadBarcodeIsRefusedAndClearsTheProduct(ByVal strBarcode As String, ByVal strMsgNo As String, ByVal strPrefix As String)
        ' A good code is looked up first so there is a product to clear. Each bad code must then
        ' raise exactly one box, the prefix followed by the text of that message number, and leave
        ' the product code empty with the waiting text back.
        Typed("45100000110003")
        Assert.Equal({strPrefix & MsgText(strMsgNo)}, Typed(strBarcode))
        Assert.Equal("", OnUi(Function() m_objForm.lblProductCode.Text))
        Assert.Equal("待機中...", OnUi(Function() m_objForm.lblMsg.Text))
    End Sub

    Private Function LeaveAmount(ByVal strAmount As String) As List(Of String)
        ' Focus enters the amount box, its text changes, and focus moves to the print button, all
        ' in one UI call. The amount box's leave handling therefore runs inside Ui, and its boxes
        ' are the ones returned.
        Return Ui(Sub()
                      m_objForm.txtAmount.Focus()
                      m_objForm.txtAmount.Text = strAmount
                      m_objForm.btnPrint.Focus()
                  End Sub)
    End Function

    <Fact>
    Public Sub Step05_QuantityChangeIsKeptForPrinting()
        Typed("49012345670012")
        Assert.Empty(LeaveAmount("25"))
        ' The accepted amount reaches the clsData the form prints from, not just the text box.
        Assert.Equal(25, Data().Amount)
    End Sub

    <Theory>
    <InlineData("", "", "02008")>
    <InlineData("abc", "数量", "02003")>
    <InlineData("0", "数量に1～9999", "02005")>
    Public Sub Step06_BadQuantityIsRefused(ByVal strAmount As String, ByVal strPrefix As String, ByVal strMsgNo As String)
        Typed("49012345670012")
        Assert.Equal({strPrefix & MsgText(strMsgNo)}, LeaveAmount(strAmount))
        ' After a refusal, Data keeps the 12 from the lookup.
        Assert.Equal(12, Data().Amount)
        ' Putting 12 back must raise no box, and it leaves a valid amount for the steps that
        ' follow on the shared form.
        Assert.Empty(LeaveAmount("12"))
    End Sub

    <Fact>
    Public Sub Step07_CommentShowsTheKeyboardAndIsKept()
        Typed("49012345670012")
        Ui(Sub() m_objForm.txtComment.Focus())
        ' Entering the comment box turns the keyboard on, and leaving it turns the keyboard off
        ' again.
        Assert.True(Keyboard().Enabled)
        OnUi(Sub() m_objForm.txtComment.Text = "至急")
        Ui(Sub() m_objForm.btnPrint.Focus())
        Assert.False(Keyboard().Enabled)
        Assert.Equal("至急", Data().Comment)
    End Sub

    <Fact>
    Public Sub Step08_PrintSendsTheTagToThePrinter()
        Typed("49876500010150")
        LeaveAmount("7")
        Ui(Sub() m_objForm.txtComment.Focus())
        OnUi(Sub() m_objForm.txtComment.Text = "棚A")
        Ui(Sub() m_objForm.btnPrint.Focus())
        ' The printer's record is cleared just before the click, so the bytes checked belong to
        ' this job only.
        m_objProgram.Printer.Clear()
        Assert.Empty(Ui(Sub() m_objForm.btnPrint.PerformClick()))
        Dim strLabel = Sjis(m_objProgram.Printer.Received("JOBE"))
        Assert.StartsWith("JOB" & vbCrLf, strLabel)
        ' The quantity is matched between CrLf pairs, so it counts only as a whole line of its own
        ' and not as a digit inside another command. The QR payload must follow the QRC line as
        ' CompanyNo, amount, current date and comment.
        For Each strPart In {"C30001", "東和化成", "結束バンド 200mm", vbCrLf & "7" & vbCrLf, "棚A",
                             "QRC X=43,Y=352" & vbCrLf & "C30001,7," & Format(Date.Now, "yyyy/MM/dd") & ",棚A" & vbCrLf}
            Assert.Contains(strPart, strLabel)
        Next
        ' The print button is enabled again once the job has been sent.
        Assert.True(OnUi(Function() m_objForm.btnPrint.Enabled))
    End Sub

    <Fact>
    Public Sub Step09_PrintWithNothingLookedUpIsRefused()
        ' A one-character code finds nothing, so the print that follows must raise only 02007 and
        ' send nothing to the printer.
        Typed("1")
        m_objProgram.Printer.Clear()
        Assert.Equal({MsgText("02007")}, Ui(Sub() m_objForm.btnPrint.PerformClick()))
        Assert.Empty(m_objProgram.Printer.Received(""))
    End Sub

    <Fact>
    Public Sub Step10_FailedPrintShowsItAndTheNextPrintOpensThePortAgain()
        Typed("49012345670012")
        Dim objOpen = Printer().Port
        ' The port is opened while a PrinterStandIn is listening on it, and that PrinterStandIn is
        ' disposed straight away, leaving an open port with nothing on the far end.
        Dim objUnplugged As New SerialPort(Path.Combine(BinFolder, "COM9"))
        Using objPrinter As New PrinterStandIn(objUnplugged.PortName)
            objUnplugged.Open()
        End Using
        Printer().Port = objUnplugged
        Try
            Dim lstTexts = Ui(Sub() m_objForm.btnPrint.PerformClick())
            Assert.Single(lstTexts)
            Assert.StartsWith(MsgText("03017"), lstTexts(0))
            ' After the failed print the port has been closed, and the next print must open it
            ' again.
            Assert.False(objUnplugged.IsOpen)
            Assert.True(OnUi(Function() m_objForm.btnPrint.Enabled))
            ' Plugged in again, the printer takes the next print.
            Using objPrinter As New PrinterStandIn(objUnplugged.PortName)
                Assert.Empty(Ui(Sub() m_objForm.btnPrint.PerformClick()))
                Assert.Contains("A10001", Sjis(objPrinter.Received("JOBE")))
            End Using
        Finally
            ' The fixture's original port is put back even on failure, so later steps print
            ' through it.
            Printer().Port = objOpen
        End Try
    End Sub

    <Fact>
    Public Sub Step11_LogoDoubleClickAnsweredNoOpensNoSettings()
        Assert.Equal({"プリンタを変更しますか？"}, DoubleClickLogo(Press(DialogResult.No)))
    End Sub

    <Fact>
    Public Sub Step12_SettingsRewriteThePrinterAndPortAndEndTheProgram()
        Dim strShown As String = ""
        Dim intExits = m_objProgram.ExitRequests
        Try
            ' The first answer replies Yes to the question, and the second drives frmSetting.
            Dim lstTexts = DoubleClickLogo(Press(DialogResult.Yes),
                Sub(objForm)
                    Dim objSetting = DirectCast(objForm, frmSetting)
                    strShown = objSetting.lblSelectedPrinter.Text & "/" & objSetting.lblCOMPortSetting.Text
                    objSetting.cmbSelectPrinter.SelectedIndex = 2
                    ' The port is chosen with the keyboard: a click into its box, two down arrows and Enter.
                    Dim objAt = objSetting.cmbCOMPortSelect.PointToScreen(New Point(20, 10))
                    ' The port combo box is driven by an external process that clicks into it and
                    ' presses Down twice and Enter, so COM1 becomes COM3.
                    Using objKeys = Process.Start("xdotool", String.Format("mousemove {0} {1} click 1 key Down Down Return", objAt.X, objAt.Y))
                        Dim dtmSettled = Date.Now.AddSeconds(1)
                        ' Messages keep being pumped until the process has exited and at least one
                        ' second has passed, so the combo box handles the keys before 設定 is
                        ' clicked.
                        While Not objKeys.HasExited OrElse Date.Now < dtmSettled
                            Application.DoEvents()
                        End While
                    End Using
                    ' The dialog is closed even when 設定 throws, so that a failure does not hang the run.
                    Try
                        objSetting.btnSet.PerformClick()
                    Finally
                        objSetting.Close()
                    End Try
                End Sub)
            Assert.Equal("DaVinci（新盛インダストリーズ）/COM1", strShown)
            Assert.Equal(2, lstTexts.Count)
            Assert.StartsWith("設定ファイルの変更が正常に終了しました。", lstTexts(1))
            ' A successful save asks the program to exit exactly once.
            Assert.Equal(intExits + 1, m_objProgram.ExitRequests)
            Dim objSetup As New clsSetupInfo
            objSetup.LoadSetupInfoData(AppFolder & "SetupInfo.xml", New clsMsg)
            ' The saved file is read back: printer index 2, COM3 after two steps down from COM1,
            ' and the baud rate left at 9600.
            Assert.Equal({"2", "COM3", "9600"}, {objSetup.PrintKind, objSetup.PortName, objSetup.BaudRate})
        Finally
            ' The data files are installed again so that later steps start from the original
            ' settings.
            InstallDataFiles()
        End Try
    End Sub

    <Fact>
    Public Sub Step13_SettingsCancelLeavesTheFile()
        Dim strBefore = File.ReadAllText(AppFolder & "SetupInfo.xml")
        DoubleClickLogo(Press(DialogResult.Yes),
            Sub(objForm)
                DirectCast(objForm, frmSetting).cmbSelectPrinter.SelectedIndex = 3
                DirectCast(objForm, frmSetting).btnCancel.PerformClick()
            End Sub)
        Assert.False(Application.OpenForms.OfType(Of frmSetting).Any())
        ' Cancel must close the dialog and leave SetupInfo.xml with exactly the same text.
        Assert.Equal(strBefore, File.ReadAllText(AppFolder & "SetupInfo.xml"))
    End Sub

    <Theory>
    <InlineData("4", "COM1")>
    <InlineData("0", "COM0")>
    <InlineData("0", "LPT1")>
    <InlineData("0", "COM10")>
    Public Sub Step14_SettingsRefuseAnUnusablePrinterOrPort(ByVal strPrinter As String, ByVal strPort As String)
        Dim intExits = m_objProgram.ExitRequests
        Dim lstTexts = Ui(Sub()
                              ' The printer and port values are set before Show, so the form
                              ' refuses them on loading. Each case raises one box and asks for
                              ' exit once.
                              Using objSetting As New frmSetting With {.strSetPrinter = strPrinter, .strSetPort = strPort}
                                  objSetting.Show()
                              End Using
                          End Sub)
        Assert.Single(lstTexts)
        Assert.StartsWith("設定ファイルが異常です。", lstTexts(0))
        Assert.Equal(intExits + 1, m_objProgram.ExitRequests)
    End Sub

    <Fact>
    Public Sub Step15_SecondCopyIsRefused()
        Dim intExits = m_objProgram.ExitRequests
        Dim objSecond As frmMain = Nothing
        Dim lstTexts = Ui(Sub()
                              objSecond = New frmMain
                              objSecond.Show()
                          End Sub)
        OnUi(Sub() objSecond.Dispose())
        ' A second frmMain raises only the already-running box and asks for exit once.
        Assert.Equal({"すでに起動しています。"}, lstTexts)
        Assert.Equal(intExits + 1, m_objProgram.ExitRequests)
        ' The refused copy leaves the printer port to the first.
        Assert.False(DirectCast(PrivateField(objSecond, "m_objPrintShinsei"), clsPrintShinsei).Port.IsOpen)
    End Sub

    <Fact>
    Public Sub Step16_CloseReleasesThePrinterScannerAndKeyboard()
        Ui(Sub() m_objForm.txtComment.Focus())
        Assert.True(Keyboard().Enabled)
        ' This step sorts last, so closing the shared form affects no later step.
        OnUi(Sub() m_objForm.Close())
        Assert.False(Printer().Port.IsOpen)
        Assert.False(Keyboard().Enabled)
        ' The event log file is named by the current date in yyyyMMdd form and is decoded from
        ' Shift_JIS before the search.
        Assert.Contains("フォームクローズイベント終了", Sjis(File.ReadAllBytes(AppFolder & "EventLog\" & Format(Date.Now, "yyyyMMdd") & "_Event.log")))
    End Sub
End Class
