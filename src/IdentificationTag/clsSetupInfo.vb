' Reads application settings from an XML file into fields and writes the printer kind and port
' back to the file. LoadSetupInfoData loads the file into this XmlDocument and copies attributes
' from the IdentificationTag, DATA, COLOR, LOG, PRINT and DB elements into private fields exposed
' as properties. The six colours are filled into clsColor objects created with the instance.
' ChangeSetupInfo edits the document already loaded, so it depends on a successful
' LoadSetupInfoData first. Both report failure as 1, with a message in objMsg and an error log
' entry.
Option Explicit On 

Imports System.Xml

Namespace IdentificationTag
    ''' <summary>
    ''' 設定情報クラス
    ''' </summary>
    Public Class clsSetupInfo
        Inherits XmlDocument

        ''' <summary>
        ''' String settings start as empty strings and stay that way until a load assigns them;
        ''' m_strDataKind alone starts as Nothing.
        ''' </summary>
        Private m_strVersion As String = ""                     'アプリケーションバージョン
        Private m_strDataKind As String                         'データ種別
        ''' <summary>
        ''' The colour objects are created here and filled in place by LoadSetupInfoData, so a
        ''' reference taken through FormBackColor before loading shows the loaded values afterwards,
        ''' unless a setter has swapped the object.
        ''' </summary>
        Private m_objFormBackColor As New clsColor              'フォーム背景色
        Private m_objButtonBackColor As New clsColor            'ボタン背景色
        Private m_objFocusColor As New clsColor                 'フォーカスカラー
        Private m_objTextBackColor As New clsColor              'テキスト背景色
        Private m_objLabelBackColor As New clsColor             'ラベル背景色
        Private m_objPanelBackColor As New clsColor             'パネル背景色
        Private m_strLogWriteFlag As String = ""                'ログ書込みフラグ
        ''' <summary>
        ''' Holds the Kind and PortName attributes of PRINT; ChangeSetupInfo writes new values to
        ''' the XML but leaves these two fields as they are, so PrintKind and PortName keep the
        ''' loaded values until the next load.
        ''' </summary>
        Private m_strPrintKind As String = ""                     '印刷方法
        Private m_strPortName As String = ""                      'ポート名
        ''' <summary>
        ''' Serial settings are kept as the raw attribute strings; nothing here parses or checks
        ''' them.
        ''' </summary>
        Private m_strBaudRate As String = ""                      'ボーレート
        Private m_strParity As String = ""                        'パリティ情報
        Private m_strDataBits As String = ""                      'データビット情報
        Private m_strStopBits As String = ""                      'ストップビット情報
        Private m_strDbConnection As String = ""                  'DB接続文字列

        ''' <summary>
        ''' Supplies GetAttrStr, SetAttrStr and WriteErrLog for both methods below.
        ''' </summary>
        Private m_objCommon As New clsCommon                    '共通クラス
        Private m_objMsgInfo As New clsMsgInfo                  'メッセージ情報クラス

        Public Property Version() As String
            Get
                Return (m_strVersion)
            End Get
            Set(ByVal Value As String)
                m_strVersion = Value
            End Set
        End Property

        Public Property DataKind() As String
            Get
                Return (m_strDataKind)
            End Get
            Set(ByVal Value As String)
                m_strDataKind = Value
            End Set
        End Property

        Public Property FormBackColor() As clsColor
            Get
                Return (m_objFormBackColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objFormBackColor = Value
            End Set
        End Property

        Public Property ButtonBackColor() As clsColor
            Get
                Return (m_objButtonBackColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objButtonBackColor = Value
            End Set
        End Property

        Public Property FocusColor() As clsColor
            Get
                Return (m_objFocusColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objFocusColor = Value
            End Set
        End Property

        Public Property TextBackColor() As clsColor
            Get
                Return (m_objTextBackColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objTextBackColor = Value
            End Set
        End Property

        Public Property LabelBackColor() As clsColor
            Get
                Return (m_objLabelBackColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objLabelBackColor = Value
            End Set
        End Property

        Public Property PanelBackColor() As clsColor
            Get
                Return (m_objPanelBackColor)
            End Get
            Set(ByVal Value As clsColor)
                m_objPanelBackColor = Value
            End Set
        End Property

        Public Property LogWriteFlag() As String
            Get
                Return (m_strLogWriteFlag)
            End Get
            Set(ByVal Value As String)
                m_strLogWriteFlag = Value
            End Set
        End Property

        Public Property PrintKind() As String
            Get
                Return (m_strPrintKind)
            End Get
            Set(ByVal Value As String)
                m_strPrintKind = Value
            End Set
        End Property

        Public Property PortName() As String
            Get
                Return (m_strPortName)
            End Get
            Set(ByVal Value As String)
                m_strPortName = Value
            End Set
        End Property

        Public Property BaudRate() As String
            Get
                Return (m_strBaudRate)
            End Get
            Set(ByVal Value As String)
                m_strBaudRate = Value
            End Set
        End Property

        Public Property Parity() As String
            Get
                Return (m_strParity)
            End Get
            Set(ByVal Value As String)
                m_strParity = Value
            End Set
        End Property

        Public Property DataBits() As String
            Get
                Return (m_strDataBits)
            End Get
            Set(ByVal Value As String)
                m_strDataBits = Value
            End Set
        End Property

        Public Property StopBits() As String
            Get
                Return (m_strStopBits)
            End Get
            Set(ByVal Value As String)
                m_strStopBits = Value
            End Set
        End Property

        Public Property DbConnection() As String
            Get
                Return (m_strDbConnection)
            End Get
            Set(ByVal Value As String)
                m_strDbConnection = Value
            End Set
        End Property

        ''' <summary>
        ''' Replacing MsgInfo changes the message lookup used by the error paths of both methods
        ''' below.
        ''' </summary>
        Public Property MsgInfo() As clsMsgInfo
            Get
                Return (m_objMsgInfo)
            End Get
            Set(ByVal Value As clsMsgInfo)
                m_objMsgInfo = Value
            End Set
        End Property

        Public Function LoadSetupInfoData(ByVal strPath As String, ByRef objMsg As clsMsg) As Integer

            Dim ndIdentificationTag As XmlNode
            Dim ndDATA As XmlNode
            Dim ndCOLOR As XmlNode
            Dim ndFormBackColor As XmlNode
            Dim ndButtonBackColor As XmlNode
            Dim ndFocusColor As XmlNode
            Dim ndTextBackColor As XmlNode
            Dim ndLabelBackColor As XmlNode
            Dim ndPanelBackColor As XmlNode
            Dim ndLOG As XmlNode
            Dim ndPRINT As XmlNode
            Dim ndDB As XmlNode

            Try
                Dim eleRoot As XmlElement

                ' Load replaces any document held before; fields are then overwritten in the order
                ' below, so an exception partway leaves the earlier fields updated and the later
                ' ones with their prior values.
                Me.Load(strPath)

                eleRoot = Me.DocumentElement
                ' Searched from the document rather than from eleRoot, so the match may be the
                ' root element itself; the calls on eleRoot below find only elements beneath the
                ' root, and each takes the first match, or Nothing when there is none.
                ndIdentificationTag = Me.GetElementsByTagName("IdentificationTag")(0)
                m_strVersion = m_objCommon.GetAttrStr(ndIdentificationTag, "Version")
                ndDATA = eleRoot.GetElementsByTagName("DATA")(0)
                m_strDataKind = m_objCommon.GetAttrStr(ndDATA, "Kind")
                ndCOLOR = eleRoot.GetElementsByTagName("COLOR")(0)
                ' SelectSingleNode with a bare name finds only a direct child of the first COLOR
                ' element; each colour reads its RED, GREEN and BLUE attributes from its own
                ' child.
                ndFormBackColor = ndCOLOR.SelectSingleNode("FormBackColor")
                m_objFormBackColor.Red = m_objCommon.GetAttrStr(ndFormBackColor, "RED")
                m_objFormBackColor.Green = m_objCommon.GetAttrStr(ndFormBackColor, "GREEN")
                m_objFormBackColor.Blue = m_objCommon.GetAttrStr(ndFormBackColor, "BLUE")
                ndButtonBackColor = ndCOLOR.SelectSingleNode("ButtonBackColor")
                m_objButtonBackColor.Red = m_objCommon.GetAttrStr(ndButtonBackColor, "RED")
                m_objButtonBackColor.Green = m_objCommon.GetAttrStr(ndButtonBackColor, "GREEN")
                m_objButtonBackColor.Blue = m_objCommon.GetAttrStr(ndButtonBackColor, "BLUE")
                ndFocusColor = ndCOLOR.SelectSingleNode("FocusColor")
                m_objFocusColor.Red = m_objCommon.GetAttrStr(ndFocusColor, "RED")
                m_objFocusColor.Green = m_objCommon.GetAttrStr(ndFocusColor, "GREEN")
                m_objFocusColor.Blue = m_objCommon.GetAttrStr(ndFocusColor, "BLUE")
                ndTextBackColor = ndCOLOR.SelectSingleNode("TextBackColor")
                m_objTextBackColor.Red = m_objCommon.GetAttrStr(ndTextBackColor, "RED")
                m_objTextBackColor.Green = m_objCommon.GetAttrStr(ndTextBackColor, "GREEN")
                m_objTextBackColor.Blue = m_objCommon.GetAttrStr(ndTextBackColor, "BLUE")
                ndLabelBackColor = ndCOLOR.SelectSingleNode("LabelBackColor")
                m_objLabelBackColor.Red = m_objCommon.GetAttrStr(ndLabelBackColor, "RED")
                m_objLabelBackColor.Green = m_objCommon.GetAttrStr(ndLabelBackColor, "GREEN")
                m_objLabelBackColor.Blue = m_objCommon.GetAttrStr(ndLabelBackColor, "BLUE")
                ndPanelBackColor = ndCOLOR.SelectSingleNode("PanelBackColor")
                m_objPanelBackColor.Red = m_objCommon.GetAttrStr(ndPanelBackColor, "RED")
                m_objPanelBackColor.Green = m_objCommon.GetAttrStr(ndPanelBackColor, "GREEN")
                m_objPanelBackColor.Blue = m_objCommon.GetAttrStr(ndPanelBackColor, "BLUE")
                ndLOG = eleRoot.GetElementsByTagName("LOG")(0)
                m_strLogWriteFlag = m_objCommon.GetAttrStr(ndLOG, "LogWriteFlag")
                ' The first PRINT element supplies all six printer settings; ChangeSetupInfo finds
                ' this same element again with the same search.
                ndPRINT = eleRoot.GetElementsByTagName("PRINT")(0)
                m_strPrintKind = m_objCommon.GetAttrStr(ndPRINT, "Kind")
                m_strPortName = m_objCommon.GetAttrStr(ndPRINT, "PortName")
                m_strBaudRate = m_objCommon.GetAttrStr(ndPRINT, "BaudRate")
                m_strParity = m_objCommon.GetAttrStr(ndPRINT, "Parity")
                m_strDataBits = m_objCommon.GetAttrStr(ndPRINT, "DataBits")
                m_strStopBits = m_objCommon.GetAttrStr(ndPRINT, "StopBits")
                ndDB = eleRoot.GetElementsByTagName("DB")(0)
                m_strDbConnection = m_objCommon.GetAttrStr(ndDB, "Connection")

                ' Reached only after every section has been read without an exception.
                Return (0)
            Catch ex As Exception
                ' Any failure, including a file that cannot be loaded, ends here with message
                ' 03008.
                Call m_objMsgInfo.SearchMsg("03008", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsSetupInfo", "LoadSetupInfoData", objMsg.Msg)
                Return (1)
            End Try
        End Function

        ''' <summary>
        ''' プリンタ種類とポート名を設定ファイルに保存する
        ''' </summary>
        Public Function ChangeSetupInfo(ByVal strPath As String,
                                          ByVal strPrinter As String, ByVal strCOMPort As String,
                                          ByRef objMsg As clsMsg) As Integer
            Try
                Dim eleRoot As XmlElement
                ' Works on the document kept from the last load; with none loaded, DocumentElement
                ' is Nothing, the search below throws, and 1 is returned with message 03008.
                eleRoot = Me.DocumentElement()

                Dim ndPRINT As XmlNode
                ndPRINT = eleRoot.GetElementsByTagName("PRINT")(0)

                ' プリンタ名とポート番号
                If m_objCommon.SetAttrStr(ndPRINT, "Kind", strPrinter) Then
                    If m_objCommon.SetAttrStr(ndPRINT, "PortName", strCOMPort) Then
                        ' The whole document is saved to strPath, which need not be the path that
                        ' was loaded, so every attribute read earlier is written out along with
                        ' the two changes.
                        Me.Save(strPath)
                        Return (0)
                    Else
                        Return (1)
                    End If
                Else
                    Return (1)
                End If

            Catch ex As Exception
                ' Uses message id 03008, as LoadSetupInfoData does, but logs under
                ' ChangeSetupInfo.
                Call m_objMsgInfo.SearchMsg("03008", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsSetupInfo", "ChangeSetupInfo", objMsg.Msg)
                Return (1)
            End Try
        End Function
    End Class
End Namespace
