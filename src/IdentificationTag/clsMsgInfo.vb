' Loads the message table from an XML file into memory and looks messages up by number.
' LoadMsgInfoData reads the file into this XmlDocument and takes the first MsgList element.
' LoadMsgInfo turns every child of that element into a clsMsg stored in m_objMsgList. SearchMsg
' scans that list and returns a copy of the first match. Lookups find nothing until a load has
' added entries, and the error paths use SearchMsg itself to fetch their text.
Option Explicit On

Imports System
Imports System.Xml

Namespace IdentificationTag
Public Class clsMsgInfo
    Inherits XmlDocument

#Region "変数宣言"

    Private m_objMsgList As New clsMsgList
    Private m_objCommon As New clsCommon
#End Region

#Region "プロパティ定義"

    Public ReadOnly Property MsgList() As clsMsgList
        Get
            Return m_objMsgList
        End Get
    End Property

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ（初期化）
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "メッセージ情報XML取得"
    ''' <summary>
    ''' メッセージ情報XML取得
    ''' </summary>
    ''' <returns>0：OK、1：NG</returns>
    Public Function LoadMsgInfoData(ByVal strPath As String, ByRef objMsg As clsMsg) As Integer
        Dim xdRoot As XmlElement
        Dim ndMsgInfoList As XmlNode
        Dim intRet As Integer
        LoadMsgInfoData = 1
        Try
            'XMLファイル読込
            Me.Load(strPath)

            'エレメント取得
            xdRoot = Me.DocumentElement
            ' With no MsgList element, Item(0) yields Nothing, so LoadMsgInfo fails reading its
            ' children and the result is 1.
            ndMsgInfoList = xdRoot.GetElementsByTagName("MsgList").Item(0)

            'メッセージ一覧をメモリに展開
            intRet = LoadMsgInfo(ndMsgInfoList, objMsg)
            If intRet <> 0 Then
                Exit Function
            End If

            LoadMsgInfoData = 0 '正常終了

        Catch ex As Exception
            ' If the table is still empty this lookup finds nothing, and the error number and
            ' description are added to whatever objMsg already held.
            SearchMsg("03008", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsMsgInfo", "LoadMsgInfoData", objMsg.Msg)
            LoadMsgInfoData = 1 'エラー結果を返す

        End Try
    End Function
    ''' <summary>
    ''' メッセージ情報をXmlNodeからメモリ上に展開する
    ''' </summary>
    ''' <param name="ndMsgInfoList">メッセージ情報ノード</param>
    Private Function LoadMsgInfo(ByVal ndMsgInfoList As XmlNode, ByRef objMsg As clsMsg _
                                 ) As Integer
        Dim ndMsgList As XmlNodeList
        Dim ndMsgNode As XmlNode
        Dim objMsgKeep As clsMsg

        LoadMsgInfo = 1

        Try
            'メッセージ情報項目を取得
            ndMsgList = ndMsgInfoList.ChildNodes

            'メッセージ情報をメモリに展開する
            For Each ndMsgNode In ndMsgList

                ' Each child needs numeric Buttons, Icon and DefBtn attributes. GetAttrStr gives
                ' "" for a missing one, and converting "" to the enum throws. The load then stops
                ' with 1, keeping the entries added before it.
                objMsgKeep = New clsMsg
                objMsgKeep.MsgNo = Me.m_objCommon.GetAttrStr(ndMsgNode, "MsgNo")
                objMsgKeep.Msg = Me.m_objCommon.GetAttrStr(ndMsgNode, "MsgStr")
                objMsgKeep.Caption = Me.m_objCommon.GetAttrStr(ndMsgNode, "Caption")
                objMsgKeep.Buttons = Me.m_objCommon.GetAttrStr(ndMsgNode, "Buttons")
                objMsgKeep.Icon = Me.m_objCommon.GetAttrStr(ndMsgNode, "Icon")
                objMsgKeep.DefBtn = Me.m_objCommon.GetAttrStr(ndMsgNode, "DefBtn")

                'メッセージ情報をメモリ上に保持する
                Me.m_objMsgList.Add(Me.m_objMsgList.Count, objMsgKeep)

            Next

            LoadMsgInfo = 0
        Catch ex As Exception
            SearchMsg("03011", objMsg)
            objMsg.Msg = objMsg.Msg & Err.Number & "：" & Err.Description
            m_objCommon.WriteErrLog("clsMsgInfo", "LoadMsgInfo", objMsg.Msg)
            LoadMsgInfo = 1
        End Try

    End Function

#End Region

#Region "Msg情報取得"

    ''' <summary>
    ''' メモリ上に保持しているMsg情報から指定されたMsgNoの情報を返す
    ''' </summary>
    ''' <param name="strMsgNo">検索するメッセージNo</param>
    ''' <param name="objMsg">検索した結果のメッセージ</param>
    ''' <returns>0：正常完了 、1：システムエラー 、2：該当無し</returns>
    Public Function SearchMsg(ByVal strMsgNo As String, ByRef objMsg As clsMsg) As Integer
        Dim objMsgKeep As clsMsg
        Dim i As Integer
        Dim intSearchMax As Integer = 0
        SearchMsg = 1

        Try
            objMsgKeep = New clsMsg
            ' An empty list gives -1, so the loop is skipped and the result is 2 with objMsg
            ' unchanged.
            intSearchMax = Me.m_objMsgList.Count - 1
            For i = 0 To intSearchMax
                objMsgKeep = DirectCast(Me.m_objMsgList.GetByIndex(i), clsMsg)
                If strMsgNo = objMsgKeep.MsgNo Then
                    objMsg = objMsgKeep.Copy
                    objMsgKeep = Nothing
                    SearchMsg = 0
                    Exit Function
                End If
                objMsgKeep = Nothing
            Next
            SearchMsg = 2
        Catch ex As Exception
            ' Logs the caller's current message text, since no lookup result exists here.
            m_objCommon.WriteErrLog("clsMsgInfo", "SearchMsg", objMsg.Msg)
            SearchMsg = 1
        End Try
    End Function


#End Region

End Class 'clsMsgInfo
End Namespace
