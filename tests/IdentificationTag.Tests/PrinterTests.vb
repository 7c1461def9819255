Imports System.Text

''' <summary>Each printer class sends its label, with the data given, to a real port on the printer stand-in.</summary>
Public Class PrinterTests
    ''' <summary>
    ''' PAYLOAD is s_objData joined with commas as CompanyNo, Amount, ArrivalDate and Comment, the
    ''' order the print classes build it in, so change the two together.
    ''' </summary>
    Private Shared ReadOnly s_objData As New clsData With {.CompanyNo = "A10001", .MakerName = "山田工業", .ProductName = "六角ボルト M8",
                                                          .Amount = 12, .ArrivalDate = "2026/12/16", .Comment = "至急"}
    Private Const PAYLOAD As String = "A10001,12,2026/12/16,至急"

    ''' <summary>Sets the printer up as Initialize does, prints and closes; returns what the printer got.</summary>
    Private Shared Function Printed(ByVal objPrint As clsPrint, ByVal print As Func(Of clsMsg, Integer)) As Byte()
        Dim objMsg As New clsMsg
        ' PrinterStandIn takes a path under BinFolder, and its Link is the port name the print
        ' class opens.
        Using objPrinter As New PrinterStandIn(Path.Combine(BinFolder, "COM8"))
            objPrint.MsgInfo = LoadedMsgInfo()
            objPrint.PortName = objPrinter.Link
            objPrint.BaudRate = "9600"
            objPrint.Parity = "0"
            objPrint.DataBits = "8"
            objPrint.StopBits = "1"
            objPrint.Data = s_objData
            ' Setup, Open, the print and Close must each return 0, in this order. What was
            ' received is read after Close and before the PrinterStandIn is disposed.
            Assert.Equal(0, objPrint.Setup(objMsg))
            Assert.Equal(0, objPrint.Open(objMsg))
            Assert.Equal(0, print(objMsg))
            Assert.Equal(0, objPrint.Close(objMsg))
            Return objPrinter.Received()
        End Using
    End Function

    Private Shared Function Bytes(ByVal strText As String) As Byte()
        Return Encoding.GetEncoding("Shift_JIS").GetBytes(strText)
    End Function

    Private Shared Sub AssertHolds(ByVal bytesAll() As Byte, ByVal bytesPart() As Byte)
        ' Each byte becomes two hex digits followed by a dash, so a match can only line up on byte
        ' boundaries. For example, 1B-40 cannot be found across the end of one byte and the start
        ' of the next.
        Dim strAll = BitConverter.ToString(bytesAll)
        Assert.Contains(BitConverter.ToString(bytesPart), strAll)
    End Sub

    <Fact>
    Public Sub ShinseiSendsTextCommandsWithTheQrPayload()
        Dim objPrint As New clsPrintShinsei
        Dim strLabel = Sjis(Printed(objPrint, Function(objMsg) objPrint.PrintExecute(objMsg)))
        Assert.StartsWith("JOB" & vbCrLf & "DEF DK=14,MD=1,PW=384,PH=608,HI=13" & vbCrLf, strLabel)
        Assert.EndsWith("END" & vbCrLf & "JOBE" & vbCrLf, strLabel)
        For Each strPart In {"TEXT X=160,Y=58,L=1" & vbCrLf & "A10001", "山田工業", "TEXT X=40,Y=175,L=1" & vbCrLf & "六角ボルト M8",
                             "TEXT X=160,Y=218,L=1" & vbCrLf & "12", "TEXT X=40,Y=295,L=1" & vbCrLf & "至急",
                             "QRC X=43,Y=352" & vbCrLf & PAYLOAD}
            ' A CrLf is appended to both sides, so each part must end at a line end, the label's
            ' last line included.
            Assert.Contains(strPart & vbCrLf, strLabel & vbCrLf)
        Next
    End Sub

    <Fact>
    Public Sub TecFramesEveryCommandAndSendsTheQrPayload()
        Dim objPrint As New clsPrintTEC
        Dim strLabel = Sjis(Printed(objPrint, Function(objMsg) objPrint.PrintExecute(objMsg)))
        ' Splitting on NUL gives one entry per command. The pattern then requires each one to open
        ' with ESC, hold no other ESC and end in LF, which covers both the literal commands and
        ' the Shift_JIS-encoded records.
        Dim strCommands = strLabel.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries)
        Assert.All(strCommands, Sub(strCommand) Assert.Matches("^\x1B[^\x1B]*\n$", strCommand))
        Assert.Equal(ChrW(&H1B) & "M;A" & vbLf, strCommands(0))
        Assert.Equal(ChrW(&H1B) & "XS;I,0001,0002C1010" & vbLf, strCommands.Last())
        For Each strPart In {"RC009;A10001", "RC010;山田工業", "RC011;六角ボルト M8", "RC012;12", "RC013;至急", "RB01;" & PAYLOAD}
            Assert.Contains(ChrW(&H1B) & strPart & vbLf, strCommands)
        Next
    End Sub

    <Fact>
    Public Sub SatoCountsThe2dCodeInShiftJisBytes()
        Dim objPrint As New clsPrintSATO
        Dim strLabel = Sjis(Printed(objPrint, Function(objMsg) objPrint.PrintExecute(objMsg)))
        Assert.StartsWith(ChrW(27) & "A" & ChrW(27) & "H120" & ChrW(27) & "V0", strLabel)
        Assert.EndsWith(ChrW(27) & "Q1" & ChrW(27) & "Z", strLabel)
        ' The 2D code length counts Shift_JIS bytes: PAYLOAD is 23 characters but 25 bytes,
        ' because each of the comment's two kanji takes two bytes.
        Assert.Contains(ChrW(27) & "2D30,H,02,0,0" & ChrW(27) & "DN" & Bytes(PAYLOAD).Length & "," & PAYLOAD, strLabel)
        For Each strPart In {"A10001", "山田工業", "六角ボルト M8", "12", "至急"}
            Assert.Contains(ChrW(27) & "K8D" & strPart, strLabel)
        Next
    End Sub

    <Fact>
    Public Sub SanEiSendsByteCommandsWithTheCompanyNoBarcode()
        Dim objPrint As New clsPrintSanEi
        Dim bytesLabel = Printed(objPrint, Function(objMsg) objPrint.PrintExecute(objMsg))
        Assert.Equal({&H1B, &H40, &H1B, &H6A, &H51}, bytesLabel.Take(5).Select(Function(b) CInt(b)))
        Assert.Equal({&H1B, &H4A, &H87}, bytesLabel.Skip(bytesLabel.Length - 3).Select(Function(b) CInt(b)))
        ' The barcode bytes end with the ASCII of A10001 followed by a 00 byte.
        AssertHolds(bytesLabel, {&H1D, &H6B, &H4, &H41, &H31, &H30, &H30, &H30, &H31, &H0})
        For Each strPart In {"　商品コード　　　　　　A10001", "　メーカー　　　　　　　山田工業", "　　　　六角ボルト M8",
                             "　数　量　　　　　　　　12", "　　　　至急"}
            ' Each text line is matched in Shift_JIS with its trailing CR.
            AssertHolds(bytesLabel, Bytes(strPart & vbCr))
        Next
    End Sub

    <Fact>
    Public Sub PrintOnAPortThatIsNotOpenFailsWith03017()
        Dim strPrefix = MsgText("03017")
        ' Each instance is held as Object, so the call binds late to the PrintExecute that its own
        ' class declares. No port is opened, so every class must return 1 with message 03017.
        For Each objPrint As Object In New clsPrint() {New clsPrintShinsei, New clsPrintTEC, New clsPrintSATO, New clsPrintSanEi}
            Dim objMsg As New clsMsg
            objPrint.MsgInfo = LoadedMsgInfo()
            objPrint.Data = s_objData
            Assert.Equal(1, objPrint.PrintExecute(objMsg))
            Assert.StartsWith(strPrefix, objMsg.Msg)
        Next
    End Sub

    <Fact>
    Public Sub SetupAndOpenRefuseAnUnusablePort()
        Dim objMsg As New clsMsg
        Dim objPrint As New clsPrintTEC With {.MsgInfo = LoadedMsgInfo(), .PortName = "COM1", .BaudRate = "fast", .Parity = "0", .DataBits = "8", .StopBits = "1"}
        ' A baud rate that is not a number fails in Setup with 03014.
        Assert.Equal(1, objPrint.Setup(objMsg))
        Assert.StartsWith(MsgText("03014"), objMsg.Msg)
        objPrint.PortName = Path.Combine(BinFolder, "NOPORT")
        objPrint.BaudRate = "9600"
        Assert.Equal(0, objPrint.Setup(objMsg))
        ' A path with no port behind it passes Setup but fails in Open with 03015.
        Assert.Equal(1, objPrint.Open(objMsg))
        Assert.StartsWith(MsgText("03015"), objMsg.Msg)
    End Sub
End Class
