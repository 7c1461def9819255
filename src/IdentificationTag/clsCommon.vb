' Writes timestamped lines to daily text logs and reads or writes single XML attributes.
' WriteEventLog and WriteErrLog each build a folder under DEF_APP_FOLDER, a per-day file name and
' a labeled line. They pass these to the private WriteLog, which appends one Shift-JIS line. Event
' entries are written only when their flag passes the LogWriteFlag setting; error entries are
' always written. GetAttrStr and SetAttrStr turn any failure on a node into "" or False rather
' than an exception.
Option Explicit On

Imports System
Imports System.Text
Imports System.IO
Imports System.Xml

Namespace IdentificationTag
Public Class clsCommon
#Region " 列挙体定義 "
    ''' <summary>
    ''' ログ書き込みフラグ
    ''' </summary>
    ''' <remarks>
    ''' DEF_NONE（0）：全て書き込みをしない
    ''' DEF_APP（1）：アプリ起動時or終了時に書き込む
    ''' DEF_FORM（2）：フォーム起動時or終了時に書き込む
    ''' DEF_SQL（3）：SQL Server に接続する場合に書き込む
    ''' DEF_EVENT（4）：ログを書き込むイベントプロシージャで書き込む
    ''' DEF_ALL（5）：すべて書き込む
    ''' </remarks>
    Public Enum E_LogWriteFlag
        DEF_NONE = 0
        DEF_APP = 1
        DEF_FORM = 2
        DEF_SQL = 3
        DEF_EVENT = 4
        DEF_ALL = 5
    End Enum
    ''' <summary>
    ''' 返り値
    ''' </summary>
    ''' <remarks>
    ''' DEF_OK（0）：正常終了
    ''' DEF_NG（1）：エラー
    ''' DEF_WARNING（2）：警告
    ''' DEF_CANCEL（3）：キャンセル処理
    ''' </remarks>
    Public Enum E_RtnValue
        DEF_OK = 0
        DEF_NG = 1
        DEF_WARNING = 2
        DEF_CANCEL = 3
    End Enum
#End Region

#Region " 定数定義 "
    ''' <summary>
    ''' Starts with a backslash and no drive, so Windows resolves it against the root of the current
    ''' drive.
    ''' </summary>
    Public Const DEF_APP_FOLDER As String = "\Program Files\IdentificationTag"
    'EventLogファイル名
    Public Const DEF_EVENT_LOG_FILE_NAME As String = "Event.log"
    'EventLogフォルダ名
    Public Const DEF_EVENT_LOG_FOLDER As String = "EventLog"
    'ErrorLogファイル名
    Public Const DEF_ERR_LOG_FILE_NAME As String = "Error.log"
    'ErrorLogフォルダ名
    Public Const DEF_ERR_LOG_FOLDER As String = "ErrorLog"
    'SetupInifoファイル名
    Public Const DEF_SETUP_FILE_NAME As String = "SetupInfo.xml"
    'ProductInfoファイル名
    Public Const DEF_PRODUCTINFO_FILE_NAME As String = "ProductInfo.xml"
    'Msgファイル名
    Public Const DEF_MSG_FILE_NAME As String = "Message.xml"

    'DB接続文字列（ログインを含む）は SetupInfo.xml の DB Connection（clsSetupInfo.DbConnection）

#Region "プロパティ"

    ''' <summary>
    ''' Held as text, not as E_LogWriteFlag. WriteEventLog compares it as a string, and the default
    ''' "5" lets flags "0" to "5" through.
    ''' </summary>
    Private m_strLogWriteFlag As String = "5"
    Public Property LogWriteFlag() As String
        Get
            Return m_strLogWriteFlag
        End Get
        Set(ByVal Value As String)
            m_strLogWriteFlag = Value
        End Set
    End Property
#End Region
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

    ''' <summary>
    ''' EventLog書き込み（テキストファイルに出力）
    ''' </summary>
    ''' <param name="strClassName">クラス名</param>
    ''' <param name="strMethodEventName">メソッド名／イベント名</param>
    ''' <param name="strWriteLogData">書き込みデータ</param>
    ''' <param name="strLogWriteFlag">LogWriteFlag</param>
    Public Function WriteEventLog(ByVal strClassName As String, ByVal strMethodEventName As String, ByVal strWriteLogData As String, ByVal strLogWriteFlag As String) As Integer
        Dim strNowDateTime As DateTime
        Dim lngRet As Integer
        Dim strWriteString As String
        Dim strFileName As String
        Dim strFilePath As String
        WriteEventLog = 1
        Try
            ' Both sides are strings, so this is a text comparison. One-digit flags order like
            ' numbers: with the setting "3", flags "0"–"3" are written and "4" is skipped.
            ' Multi-digit text such as "10" sorts before "5". Skipping the write still returns 0.
            If strLogWriteFlag <= m_strLogWriteFlag Then
                strNowDateTime = Date.Now
                ' The date stamp gives one file per day, named yyyyMMdd_Event.log, in the EventLog
                ' folder.
                strFileName = Format(strNowDateTime, "yyyyMMdd") & "_" & DEF_EVENT_LOG_FILE_NAME
                strFilePath = DEF_APP_FOLDER & "\" & DEF_EVENT_LOG_FOLDER & "\"
                strWriteString = "クラス名：" & strClassName & " メソッド／イベント名：" & strMethodEventName & " メソッド／イベント内容：" & strWriteLogData
                lngRet = WriteLog(strFilePath, strFileName, strWriteString)
                If lngRet <> E_RtnValue.DEF_OK Then
                    ' Leaving here keeps the return value 1 set at the start.
                    Exit Function
                End If
            End If
            WriteEventLog = 0
        Catch ex As Exception
            WriteEventLog = 1
        End Try
    End Function

    ''' <summary>
    ''' ログ書き込み（テキストファイルに出力）
    ''' </summary>
    ''' <param name="strFilePath">フォルダ名</param>
    ''' <param name="strFileName">ファイル名</param>
    ''' <param name="strWriteString">書き込み文字列</param>
    Private Function WriteLog(ByVal strFilePath As String, ByVal strFileName As String, ByVal strWriteString As String)
        ' No return type is declared, so the result is an Object holding an E_RtnValue member,
        ' which callers compare with DEF_OK.
        Dim strNowDateTime As DateTime
        Dim objSjisEnc As System.Text.Encoding
        Dim sw As StreamWriter = Nothing
        Dim strWriteData As String
        Dim strPath As String
        strWriteData = ""
        strPath = ""
        WriteLog = E_RtnValue.DEF_NG
        Try
            '書き込む文字コード文字コード(Shift_JIS)を指定
            objSjisEnc = Encoding.GetEncoding("Shift-JIS")
            'StreamWriterオブジェクトを作成する
            strNowDateTime = Date.Now
            ' Each line gets its own second-precision timestamp, taken apart from the date the
            ' caller used for the file name.
            strWriteData = Format(strNowDateTime, "yyyy.MM.dd HH:mm:ss") & " " & strWriteString
            ' CreateDirectory makes any missing folders along the path and does nothing when they
            ' exist, so the first write needs no setup.
            System.IO.Directory.CreateDirectory(strFilePath)
            strPath = strFilePath & strFileName
            ' True opens the file in append mode and creates it if absent, so earlier lines of the
            ' day are kept.
            sw = New System.IO.StreamWriter(strPath, True, objSjisEnc)
            '書き込む
            sw.WriteLine(strWriteData)
            '閉じる
            sw.Close()
            WriteLog = E_RtnValue.DEF_OK
        Catch ex As Exception
            WriteLog = E_RtnValue.DEF_NG
            ' A failed write still closes the file, so it is not left open.
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' エラーファイル書き込み
    ''' </summary>
    ''' <param name="strClassName">クラス名</param>
    ''' <param name="strMethodEventName">メソッド名／イベント名</param>
    ''' <param name="strWriteLogData">書き込みデータ</param>
    Public Function WriteErrLog(ByVal strClassName As String, ByVal strMethodEventName As String, ByVal strWriteLogData As String) As Integer
        Dim strNowDateTime As DateTime
        Dim lngRet As Integer
        Dim strWriteString As String
        Dim strFileName As String
        Dim strFilePath As String
        WriteErrLog = 1
        Try
            ' Unlike WriteEventLog there is no flag check: every call writes to yyyyMMdd_Error.log
            ' in the ErrorLog folder.
            strNowDateTime = Date.Now
            strFileName = Format(strNowDateTime, "yyyyMMdd") & "_" & DEF_ERR_LOG_FILE_NAME
            strFilePath = DEF_APP_FOLDER & "\" & DEF_ERR_LOG_FOLDER & "\"
            strWriteString = "クラス名：" & strClassName & " メソッド／イベント名：" & strMethodEventName & " エラー内容：" & strWriteLogData
            lngRet = WriteLog(strFilePath, strFileName, strWriteString)
            If lngRet <> E_RtnValue.DEF_OK Then
                Exit Function
            End If
            WriteErrLog = 0
        Catch ex As Exception
            WriteErrLog = 1
        End Try
    End Function

    ''' <summary>
    ''' XmlDocumentから文字列の属性値を取り出す
    ''' </summary>
    ''' <param name="ndData">Nodeオブジェクト</param>
    ''' <param name="strAttr">属性名</param>
    Public Function GetAttrStr(ByVal ndData As XmlNode, ByVal strAttr As String) As String
        ' A missing attribute makes Attributes return Nothing, and a node that is not an element
        ' has no attribute collection. Either case throws, and the Catch turns that into "". So ""
        ' cannot be told apart from an empty attribute.
        GetAttrStr = ""
        Try
            '属性値を取り出す
            GetAttrStr = ndData.Attributes(strAttr).Value

        Catch ex As Exception
            GetAttrStr = ""
        End Try
    End Function
    ''' <summary>
    ''' XmlDocumentの属性に文字列を設定する
    ''' </summary>
    ''' <param name="ndData">Nodeオブジェクト</param>
    ''' <param name="strAttr">属性名</param>
    ''' <param name="strValue">設定する値</param>
    Public Function SetAttrStr(ByVal ndData As XmlNode, ByVal strAttr As String, ByVal strValue As String) As Boolean
        Try
            ' Only an existing attribute is changed. A missing one is not created, and the call
            ' returns False.
            ndData.Attributes(strAttr).Value = strValue
        Catch ex As Exception
            SetAttrStr = False
            Exit Function
        End Try
        SetAttrStr = True
    End Function


End Class
End Namespace
