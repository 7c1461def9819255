' Turns a posted window message into a .NET event: cHandleWindow watches for WM_SCANNED and hands
' the message's LParam to ScannedRequest through frmMain.Scanner, which wraps it as an Int32 error
' code in ScannedParam and raises Scanned to the subscribers.
Imports Microsoft.WindowsCE.Forms
Public Class ScanEvent
    Public Event Scanned(ByVal sender As Object, ByVal e As ScannedParam)

    ' scanned Event function
    Public Sub ScannedRequest(ByVal errCode As IntPtr)
        Dim param As New ScannedParam(errCode.ToInt32())
        RaiseEvent Scanned(Me, param)
    End Sub
End Class

Public Class ScannedParam
    Inherits EventArgs

    Public errCode As Integer
    Public Sub New(ByVal param As Integer)
        MyBase.New()
        errCode = param
    End Sub
End Class

'cHandleWindow class
Friend Class cHandleWindow
    Inherits MessageWindow
    Public Const WM_USER As Integer = &H400
    Public Const WM_SCANNED As Integer = WM_USER + 30583
    ' Process Windows messages.
    Protected Overrides Sub WndProc(ByRef m As Microsoft.WindowsCE.Forms.Message)
        Select Case m.Msg
            ' Completion events are posted back to windows
            Case WM_SCANNED
                 ' LParam carries the result value that ScannedRequest converts into
                 ' ScannedParam.errCode.
                 frmMain.Scanner.ScannedRequest(m.LParam)
                
        End Select
        ' Every message, WM_SCANNED included, still goes on to the base handler.
        MyBase.WndProc(m)
    End Sub
End Class
