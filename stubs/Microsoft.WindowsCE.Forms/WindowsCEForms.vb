' Stand-in for the .NET Compact Framework's Microsoft.WindowsCE.Forms assembly, which exists only on
' Windows CE. It holds just what IdentificationTag uses. MessageWindow takes the messages posted to
' its Hwnd from the device stand-in's queue (stubs/device.c, loaded as "CoreDll.Dll") with a Windows
' Forms Timer on the thread that created it, so WndProc runs on that thread as on the device.
Imports System.Runtime.InteropServices

Namespace Microsoft.WindowsCE.Forms

    ''' <summary>The soft keyboard. There is none here, so Enabled only keeps what was set.</summary>
    Public Class InputPanel
        Private m_blnEnabled As Boolean
        Public Property Enabled() As Boolean
            Get
                Return m_blnEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_blnEnabled = Value
            End Set
        End Property
    End Class

    ''' <summary>One posted window message, laid out as the device stand-in's queue fills it.</summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure Message
        Public HWnd As IntPtr
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr
    End Structure

    ''' <summary>A window that only receives messages: each one posted to Hwnd goes to WndProc.</summary>
    Public Class MessageWindow
        Private Shared s_intLastHwnd As Integer = &H1000
        Private ReadOnly m_ptrHwnd As IntPtr
        Private WithEvents m_objTimer As New System.Windows.Forms.Timer

        <DllImport("CoreDll.Dll")>
        Private Shared Function PeekMessageW(ByRef lpMsg As Message, ByVal hWnd As IntPtr, ByVal wMsgFilterMin As Integer,
                                             ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Boolean
        End Function

        Public Sub New()
            m_ptrHwnd = New IntPtr(System.Threading.Interlocked.Increment(s_intLastHwnd))
            m_objTimer.Interval = 50
            m_objTimer.Enabled = True
        End Sub

        Public ReadOnly Property Hwnd() As IntPtr
            Get
                Return m_ptrHwnd
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub

        Private Sub m_objTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_objTimer.Tick
            Dim m As New Message
            ' PM_REMOVE (1): each message is taken off the queue as it is handed on.
            While PeekMessageW(m, m_ptrHwnd, 0, 0, 1)
                WndProc(m)
            End While
        End Sub
    End Class

End Namespace
