' Validates text typed into input fields and reports problems as message-table entries.
' InputCheckNumericRange tests, in order, that the text is numeric, whole when asked, and inside
' an inclusive range. InputCheckChar allows only letters, digits and periods. On a failed check,
' each method looks up a message by number in m_objMsgInfo, puts the field name in front, writes
' it to the error log through m_objCommon and hands it back through objMsg. Both return 0 on pass,
' 2 on a failed check and 1 on an exception, the same numbers as clsCommon.E_RtnValue DEF_OK,
' DEF_WARNING and DEF_NG.
Option Explicit On

Namespace IdentificationTag
Public Class clsCheck
    Private m_objCommon As New clsCommon
    ''' <summary>
    ''' Starts with an empty message list. Until LoadMsgInfoData runs on it, or MsgInfo is replaced
    ''' with a loaded instance, SearchMsg finds nothing and leaves objMsg unchanged.
    ''' </summary>
    Private m_objMsgInfo As New clsMsgInfo

    Public Property MsgInfo() As clsMsgInfo
        Get
            Return m_objMsgInfo
        End Get
        Set(ByVal Value As clsMsgInfo)
            m_objMsgInfo = Value
        End Set
    End Property

    Public Function InputCheckNumericRange(ByVal decLowerValue As Decimal, ByVal decUpperValue As Decimal, ByVal strCheckValue As String, ByVal intDecimalFlag As Integer, ByVal strObjName As String, ByRef objMsg As clsMsg) As Integer
        InputCheckNumericRange = 1
        Try
            '数値チェック
            If IsNumeric(strCheckValue) = False Then
                '数値型ではない場合
                Call m_objMsgInfo.SearchMsg("02003", objMsg)
                objMsg.Msg = strObjName & objMsg.Msg
                Call m_objCommon.WriteErrLog("clsCheck", "InputCheckNumericRange", objMsg.Msg)
                InputCheckNumericRange = 2
                Exit Try
            End If

            'フラグ(1:整数,0:小数点)
            If intDecimalFlag = 1 Then
                ' Two tests reject a value that is not whole. CLng rounds, so "1.5" becomes 2 and
                ' differs from 1.5. The length test rejects text whose Long form is shorter, so
                ' "007" and "5.0" (both length 1 as Long) fail. Text too large for Long makes CLng
                ' throw, which reaches the Catch and returns 1.
                If CDec(strCheckValue) <> CLng(strCheckValue) Or strCheckValue.Length <> CStr(CLng(strCheckValue)).Length Then
                    'メッセージを表示する
                    Call m_objMsgInfo.SearchMsg("02004", objMsg)
                    objMsg.Msg = strObjName & objMsg.Msg
                    Call m_objCommon.WriteErrLog("clsCheck", "InputCheckNumericRange", objMsg.Msg)
                    InputCheckNumericRange = 2
                    Exit Try
                End If
            End If

            ' Bounds are inclusive: with 1 and 10, "10" passes and "11" fails with the field name,
            ' に, 1～10 and the table text.
            If CDec(strCheckValue) < decLowerValue Or CDec(strCheckValue) > decUpperValue Then
                '範囲に収まるチェックをする　範囲外の場合
                Call m_objMsgInfo.SearchMsg("02005", objMsg)
                objMsg.Msg = strObjName & "に" & CStr(decLowerValue) & "～" & CStr(decUpperValue) & objMsg.Msg
                Call m_objCommon.WriteErrLog("clsCheck", "InputCheckNumericRange", objMsg.Msg)
                InputCheckNumericRange = 2
                Exit Try
            End If

            InputCheckNumericRange = 0
        Catch ex As Exception
            Call m_objMsgInfo.SearchMsg("03012", objMsg)
            ' The caught exception fills Err, so its number and description follow the looked-up
            ' text.
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            Call m_objCommon.WriteErrLog("clsCheck", "InputCheckNumericRange", objMsg.Msg)
            InputCheckNumericRange = 1
        End Try
    End Function

    Public Function InputCheckChar(ByVal strCheckValue As String, ByVal strObjName As String, ByRef objMsg As clsMsg) As Integer
        Dim i As Integer
        InputCheckChar = 1
        Try
            Dim strKeep As String
            ' Trim removes only the outer spaces, so an inner space still fails. Empty or
            ' all-space text skips the loop and returns 0.
            strKeep = Trim(strCheckValue)
            For i = 1 To strKeep.Length
                ' Asc codes 48–57, 65–90, 97–122 and 46 are the ASCII digits, capital letters,
                ' small letters and the period. The first other character ends the scan with 2.
                If (Asc(Mid(strKeep, i, 1)) >= 48 And Asc(Mid(strKeep, i, 1)) <= 57) Or (Asc(Mid(strKeep, i, 1)) >= 65 And Asc(Mid(strKeep, i, 1)) <= 90) Or (Asc(Mid(strKeep, i, 1)) >= 97 And Asc(Mid(strKeep, i, 1)) <= 122) Or (Asc(Mid(strKeep, i, 1)) = 46) Then
                Else
                    Call m_objMsgInfo.SearchMsg("02006", objMsg)
                    objMsg.Msg = strObjName & objMsg.Msg
                    Call m_objCommon.WriteErrLog("clsCheck", "InputCheckChar", objMsg.Msg)
                    InputCheckChar = 2
                    Exit Try
                End If
            Next
            InputCheckChar = 0
        Catch ex As Exception
            Call m_objMsgInfo.SearchMsg("03013", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            Call m_objCommon.WriteErrLog("clsCheck", "InputCheckChar", objMsg.Msg)
            InputCheckChar = 1
        End Try
    End Function

End Class
End Namespace
