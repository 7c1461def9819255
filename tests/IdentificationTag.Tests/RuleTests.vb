''' <summary>The checks that the barcode lookup and the quantity entry rest on.</summary>
Public Class CheckTests
    ''' <summary>
    ''' One checker serves every test in this class, and its messages come from the shipped
    ''' Message.xml so that refusals carry the real message texts.
    ''' </summary>
    Private ReadOnly m_objCheck As New clsCheck With {.MsgInfo = LoadedMsgInfo()}

    ''' <summary>
    ''' Wraps the quantity check with the inclusive bounds 1 to 9999 and the label 数量. It hands out
    ''' a fresh message each call, so a previous refusal cannot satisfy the next assert. It returns
    ''' 0 on a pass and 2 on a refusal.
    ''' </summary>
    Private Function Range(ByVal strValue As String, ByVal intWholeOnly As Integer, ByRef objMsg As clsMsg) As Integer
        objMsg = New clsMsg
        Return m_objCheck.InputCheckNumericRange(1, 9999, strValue, intWholeOnly, "数量", objMsg)
    End Function

    <Fact>
    Public Sub NumericRangeRefusesTextFractionsAndValuesOutsideTheInclusiveBounds()
        Dim objMsg As clsMsg = Nothing
        ' Text that is not a number is refused with 02003, and the message is prefixed with the
        ' label.
        Assert.Equal(2, Range("12a", 0, objMsg))
        Assert.Equal("数量" & MsgText("02003"), objMsg.Msg)
        ' With the flag at 1, both a decimal point ("5.0") and a leading zero ("007") are refused
        ' with 02004.
        For Each strValue In {"5.0", "007"}
            Assert.Equal(2, Range(strValue, 1, objMsg))
            Assert.Equal("数量" & MsgText("02004"), objMsg.Msg)
        Next
        ' The same flag still passes a plain "5", so only the written form is refused here, not
        ' the value.
        Assert.Equal(0, Range("5", 1, objMsg))
        ' Both bounds are inclusive: 1 and 9999 pass.
        For Each strValue In {"1", "9999"}
            Assert.Equal(0, Range(strValue, 0, objMsg))
        Next
        ' Values just outside the bounds are refused, and the bounds are spliced into the message.
        ' With 1 and 9999 the message reads 数量に1～9999 followed by the 02005 text.
        For Each strValue In {"0", "10000"}
            Assert.Equal(2, Range(strValue, 0, objMsg))
            Assert.Equal("数量に1～9999" & MsgText("02005"), objMsg.Msg)
        Next
    End Sub

    <Fact>
    Public Sub InputCheckCharPassesOnlyDigitsLettersAndDot()
        Dim objMsg As New clsMsg
        ' Spaces at either end do not cause a refusal alongside letters, digits and the dot.
        Assert.Equal(0, m_objCheck.InputCheckChar(" AZaz09. ", "品番", objMsg))
        ' A hyphen and a full-width character are each refused with 02006.
        For Each strValue In {"A-1", "品1"}
            objMsg = New clsMsg
            Assert.Equal(2, m_objCheck.InputCheckChar(strValue, "品番", objMsg))
            Assert.Equal("品番" & MsgText("02006"), objMsg.Msg)
        Next
    End Sub
End Class

''' <summary>The message list, the setup file and the product master that every job reads.</summary>
Public Class DataFileTests
    <Fact>
    Public Sub SearchMsgHandsBackACopyAndLeavesAnUnknownNumberAlone()
        Dim objMsgInfo = LoadedMsgInfo()
        Dim objMsg As New clsMsg
        ' A number found in the list returns 0 and also fills the icon, not just the text.
        Assert.Equal(0, objMsgInfo.SearchMsg("02001", objMsg))
        Assert.Equal(MessageBoxIcon.Warning, objMsg.Icon)
        ' Editing the returned text must not change what a later search for the same number hands
        ' back.
        objMsg.Msg = "changed"
        Dim objAgain As New clsMsg
        objMsgInfo.SearchMsg("02001", objAgain)
        Assert.NotEqual("changed", objAgain.Msg)
        Dim objKept As New clsMsg With {.Msg = "kept"}
        ' An unknown number returns 2 and leaves the caller's message as it was.
        Assert.Equal(2, objMsgInfo.SearchMsg("09999", objKept))
        Assert.Equal("kept", objKept.Msg)
        ' A missing message file returns 1 rather than throwing.
        Assert.Equal(1, New clsMsgInfo().LoadMsgInfoData(Path.Combine(BinFolder, "NoSuch.xml"), New clsMsg))
    End Sub

    <Fact>
    Public Sub SetupInfoLoadsEverySettingAndRewritesOnlyThePrinterAndPort()
        ' The test works on a temporary copy, so the shipped setup file is never rewritten.
        Dim strPath = Path.Combine(Path.GetTempPath(), "SetupInfo.test.xml")
        File.Copy(Path.Combine(BinFolder, "SetupInfo.xml"), strPath, True)
        Dim objMsg As New clsMsg
        Dim objSetup As New clsSetupInfo With {.MsgInfo = LoadedMsgInfo()}
        ' Changing the setup before it has been loaded is refused with 1, so load must come first.
        Assert.Equal(1, objSetup.ChangeSetupInfo(strPath, "3", "COM4", objMsg))
        Assert.Equal(0, objSetup.LoadSetupInfoData(strPath, objMsg))
        Assert.Equal({"1.0.0", "0", "2", "0", "COM1", "9600", "0", "8", "1"},
                     {objSetup.Version, objSetup.DataKind, objSetup.LogWriteFlag, objSetup.PrintKind, objSetup.PortName,
                      objSetup.BaudRate, objSetup.Parity, objSetup.DataBits, objSetup.StopBits})
        Assert.Equal({255, 224, 255, 255, 192, 192},
                     {objSetup.FormBackColor.Red, objSetup.ButtonBackColor.Green, objSetup.FocusColor.Green,
                      objSetup.TextBackColor.Blue, objSetup.LabelBackColor.Red, objSetup.PanelBackColor.Blue})
        Dim strBefore = File.ReadAllText(strPath)
        Assert.Equal(0, objSetup.ChangeSetupInfo(strPath, "3", "COM4", objMsg))
        ' A fresh object that reads the file back proves the new printer and port were saved, and
        ' that the serial settings were kept.
        Dim objReloaded As New clsSetupInfo
        objReloaded.LoadSetupInfoData(strPath, objMsg)
        Assert.Equal({"3", "COM4", "9600", "0", "8", "1"},
                     {objReloaded.PrintKind, objReloaded.PortName, objReloaded.BaudRate, objReloaded.Parity, objReloaded.DataBits, objReloaded.StopBits})
        ' Apart from trailing whitespace, the rewritten file differs only in the adjacent Kind and
        ' PortName attributes.
        Assert.Equal(strBefore.Replace("Kind=""0"" PortName=""COM1""", "Kind=""3"" PortName=""COM4""").TrimEnd(), File.ReadAllText(strPath).TrimEnd())
    End Sub

    <Fact>
    Public Sub ProductSearchFindsTheMakerNumberOrRefusesWith02002()
        Dim objProducts As New clsProductInfo With {.MsgInfo = LoadedMsgInfo()}
        Dim objMsg As New clsMsg
        Assert.Equal(0, objProducts.LoadProductInfoData(Path.Combine(BinFolder, "ProductInfo.xml"), objMsg))
        ' The lookup is keyed on MakerNo and fills the company number, maker name and product
        ' name.
        Dim objData As New clsData With {.MakerNo = "4510000028"}
        Assert.Equal(0, objProducts.SearchData(objData, objMsg))
        Assert.Equal({"B20002", "川北製作所", "ばね座金 8mm"}, {objData.CompanyNo, objData.MakerName, objData.ProductName})
        Dim objUnknown As New clsData With {.MakerNo = "1234567890"}
        ' An unknown maker number returns 2 with 02002 and leaves the fields empty.
        Assert.Equal(2, objProducts.SearchData(objUnknown, objMsg))
        Assert.Equal(MsgText("02002"), objMsg.Msg)
        Assert.Equal("", objUnknown.CompanyNo)
    End Sub
End Class

''' <summary>The event and error logs.</summary>
Public Class LogTests
    <Fact>
    Public Sub EventLogKeepsLevelsUpToTheFlagAndErrorLogAlwaysWrites()
        Dim objCommon As New clsCommon With {.LogWriteFlag = "2"}
        ' A unique mark picks out this run's lines in daily logs that keep growing.
        Dim strMark = Guid.NewGuid().ToString()
        ' Level 2 is within the flag of "2" and is written; level 3 is above it and is skipped,
        ' yet still returns 0.
        Assert.Equal(0, objCommon.WriteEventLog("LogTests", "Level2", strMark, 2))
        Assert.Equal(0, objCommon.WriteEventLog("LogTests", "Level3", strMark, 3))
        Assert.Equal(0, objCommon.WriteErrLog("LogTests", "Error", strMark))
        ' Logs are named by day as yyyyMMdd and are written in Shift_JIS.
        Dim strDay = Format(Date.Now, "yyyyMMdd")
        Dim strEvents = Sjis(File.ReadAllBytes(AppFolder & "EventLog\" & strDay & "_Event.log"))
        Assert.Contains("クラス名：LogTests メソッド／イベント名：Level2 メソッド／イベント内容：" & strMark, strEvents)
        Assert.DoesNotContain("Level3 メソッド／イベント内容：" & strMark, strEvents)
        ' The error log is written whatever the flag says.
        Assert.Contains("クラス名：LogTests メソッド／イベント名：Error エラー内容：" & strMark,
                        Sjis(File.ReadAllBytes(AppFolder & "ErrorLog\" & strDay & "_Error.log")))
    End Sub
End Class
