' A SortedList that clsMsgInfo fills with clsMsg entries keyed by load order. The Msg property
' holds a separate clsMsg that is not one of those entries.
Option Explicit On

Imports System.Collections

Namespace IdentificationTag
Public Class clsMsgList : Inherits SortedList

#Region "プロパティ宣言"

    ''' <summary>メッセージ情報クラス</summary>
    Private m_objMsg As New clsMsg

#End Region

#Region "プロパティ定義"

    ''' <summary>メッセージ情報</summary>
    ''' <returns>メッセージ情報</returns>
    Public Property Msg() As clsMsg
        Get
            Return m_objMsg
        End Get
        Set(ByVal Value As clsMsg)
            m_objMsg = Value
        End Set
    End Property

#End Region

End Class
End Namespace
