' Loads product master entries from an XML file into an in-memory list and looks them up by maker
' number. LoadProductInfoData loads the file into this XmlDocument and passes the first
' ProductInfoList element to LoadProductInfo, which turns every child node into a clsData and
' appends it. SearchData then scans that list. Failures return 1 after storing a message in objMsg
' and writing the error log.
Option Explicit On 

Imports System.Xml


Namespace IdentificationTag
    ''' <summary>
    ''' 製品別設定値情報クラス
    ''' </summary>
    Public Class clsProductInfo
        Inherits XmlDocument

        ''' <summary>
        ''' Filled only by LoadProductInfo and read by SearchData; replacing it through DataList
        ''' changes what SearchData scans.
        ''' </summary>
        Private m_objDataList As New clsDataList            '測定結果情報

        Private m_objCommon As New clsCommon                '共通クラス
        Private m_objMsgInfo As New clsMsgInfo              'メッセージ情報クラス

        Public Property DataList() As clsDataList
            Get
                Return (m_objDataList)
            End Get
            Set(ByVal Value As clsDataList)
                m_objDataList = Value
            End Set
        End Property

        Public Property MsgInfo() As clsMsgInfo
            Get
                Return (m_objMsgInfo)
            End Get
            Set(ByVal Value As clsMsgInfo)
                m_objMsgInfo = Value
            End Set
        End Property

        Public Function LoadProductInfoData(ByVal strPath As String, ByRef objMsg As clsMsg) As Integer
            Try
                Dim intRet As Integer
                Dim ndProductInfoList As XmlNode
                Dim eleRoot As XmlElement

                Me.Load(strPath)
                eleRoot = Me.DocumentElement

                ' Index 0 of an empty node list is Nothing, so a file without ProductInfoList
                ' makes LoadProductInfo throw and report message 03009, and this method then
                ' returns 1.
                ndProductInfoList = eleRoot.GetElementsByTagName("ProductInfoList")(0)
                intRet = LoadProductInfo(ndProductInfoList, objMsg)

                If intRet <> 0 Then
                    Return (1)
                Else
                    Return (0)
                End If

            Catch ex As Exception
                Call m_objMsgInfo.SearchMsg("03008", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsProductInfo", "LoadProductInfoData", objMsg.Msg)

                Return 1
            End Try

        End Function

        Private Function LoadProductInfo(ByVal ndProductInfoList As XmlNode, ByRef objMsg As clsMsg) As Integer
            Try
                Dim nlProductInfoList As XmlNodeList
                Dim ndProductInfo As XmlNode
                Dim objData As clsData

                nlProductInfoList = ndProductInfoList.ChildNodes

                For Each ndProductInfo In nlProductInfoList
                    objData = New clsData
                    objData.MakerNo = m_objCommon.GetAttrStr(ndProductInfo, "MakerNo")
                    objData.CompanyNo = m_objCommon.GetAttrStr(ndProductInfo, "CompanyNo")
                    objData.MakerName = m_objCommon.GetAttrStr(ndProductInfo, "MakerName")
                    objData.ProductName = m_objCommon.GetAttrStr(ndProductInfo, "ProductName")
                    ' The key is the count before adding, so an empty list gets keys 0, 1, 2 in
                    ' document order; the list is not cleared first, so a second load appends
                    ' after the first.
                    m_objDataList.Add(m_objDataList.Count, objData)
                Next

                Return (0)

            Catch ex As Exception
                Call m_objMsgInfo.SearchMsg("03009", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsProductInfo", "LoadProductInfo", objMsg.Msg)
                Return 1

            End Try

        End Function

        Public Function SearchData(ByRef objData As clsData, ByRef objMsg As clsMsg) As Integer
            Dim objtmpData As clsData
            Dim intCount As Integer = 0

            Try
                '初期化
                objtmpData = New clsData

                ' Entries are checked in index order and the first with an equal MakerNo wins, so
                ' later duplicates are never returned.
                For intCount = 0 To m_objDataList.Count - 1
                    objtmpData = m_objDataList.GetByIndex(intCount)

                    If objData.MakerNo = objtmpData.MakerNo Then
                        '該当データがあった場合、objDataに値をセット
                        objData = objtmpData
                        Return (0)
                    End If
                Next

                ' No match returns 2 with message 02002 in objMsg but writes no log entry, unlike
                ' the return value 1 that marks an exception.
                Call m_objMsgInfo.SearchMsg("02002", objMsg)
                Return (2)

            Catch ex As Exception
                Call m_objMsgInfo.SearchMsg("03010", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsProductInfo", "SearchData", objMsg.Msg)
                Return (1)

            End Try
        End Function
    End Class

End Namespace
