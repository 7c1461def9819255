' Carries one message-table entry: its number, text and caption, plus the button, icon and
' default-button settings for a Windows Forms MessageBox. clsMsgInfo builds one clsMsg per XML
' entry and hands out copies through Copy. A caller can then change the text, as clsCheck does
' when it adds a field name, without touching the stored entry.
Option Explicit On

Namespace IdentificationTag
Public Class clsMsg
    Implements ICloneable
#Region "メンバー変数定義"

    Private m_strMsgNo As String
    Private m_strMsg As String
    Private m_strCaption As String
    ''' <summary>
    ''' The three MessageBox settings are stored as Integer, and the properties convert them to and
    ''' from their enum types. Any integer is kept, even one the enum does not define.
    ''' </summary>
    Private m_intButtons As Integer
    Private m_intIcon As Integer
    Private m_intDefBtn As Integer

#End Region

    ''' <summary>
    ''' クラスの初期化を行う
    ''' </summary>
    Public Sub New()
        m_strMsgNo = ""
        m_strMsg = ""
        m_strCaption = ""
        m_intButtons = 0
        m_intIcon = 0
        m_intDefBtn = 0
    End Sub

    ''' <summary>
    ''' メッセージ番号
    ''' </summary>
    Public Property MsgNo() As String
        Get
            Return m_strMsgNo
        End Get
        Set(ByVal Value As String)
            m_strMsgNo = Value
        End Set
    End Property

    ''' <summary>
    ''' メッセージ
    ''' </summary>
    Public Property Msg() As String
        Get
            Return m_strMsg
        End Get
        Set(ByVal Value As String)
            m_strMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' メッセージボックスのキャプション
    ''' </summary>
    Public Property Caption() As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' メッセージボックスの表示するボタンを取得する
    ''' </summary>
    ''' <returns>ボタン</returns>
    Public Property Buttons() As MessageBoxButtons
        Get
            Return m_intButtons
        End Get
        Set(ByVal Value As MessageBoxButtons)
            m_intButtons = Value
        End Set
    End Property

    ''' <summary>
    ''' メッセージボックスのアイコン
    ''' </summary>
    ''' <returns>アイコン</returns>
    Public Property Icon() As MessageBoxIcon
        Get
            Return m_intIcon
        End Get
        Set(ByVal Value As MessageBoxIcon)
            m_intIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' メッセージボックスの既定のボタン
    ''' </summary>
    Public Property DefBtn() As MessageBoxDefaultButton
        Get
            Return m_intDefBtn
        End Get
        Set(ByVal Value As MessageBoxDefaultButton)
            m_intDefBtn = Value
        End Set
    End Property

    ''' <summary>
    ''' Shallow Copyを行い新しいインスタンスを作成する
    ''' </summary>
    Public ReadOnly Property Copy() As clsMsg
        Get
            Return DirectCast(Clone, clsMsg)
        End Get
    End Property

    ''' <summary>
    ''' Shallow Copyを行い新しいインスタンスを作成する
    ''' </summary>
    ''' <returns>Shallow Copyした新しいインスタンス</returns>
    Private Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies all six fields. All are strings or integers, and giving the copy
        ' a new Msg replaces only the copy's reference, so the two objects stay independent. Clone
        ' is Private and is reached through ICloneable or Copy.
        Return Me.MemberwiseClone()
    End Function

End Class
End Namespace
