' Holds one item record: two part numbers, maker and product names, a quantity, an arrival date
' and a comment. Each is a plain field behind a property. The constructor sets every string to ""
' and the quantity to 0, so no property returns Nothing before it is set. The fields are
' Protected, so subclasses can read and write them directly without going through the properties.
Option Explicit On

Namespace IdentificationTag
Public Class clsData
#Region " メンバー変数定義 "
    Protected m_strMakerNo As String ' メーカー品番
    Protected m_strCompanyNo As String ' システム品番
    Protected m_strMakerName As String ' メーカー名
    Protected m_strProductName As String ' 品名
    ''' <summary>
    ''' Any Integer is accepted, including zero and negative values.
    ''' </summary>
    Protected m_intAmount As Integer ' 数量
    ''' <summary>
    ''' Stored as free text; nothing checks its format, so any string, including "", is kept.
    ''' </summary>
    Protected m_strArrivalDate As String ' 入荷日
    Protected m_strComment As String ' コメント
#End Region

    '******************************************************************************
    'プロパティ定義
    '******************************************************************************

#Region "プロパティ"

    ' メーカー品番
    Public Property MakerNo() As String
        Get
            Return m_strMakerNo
        End Get
        Set(ByVal Value As String)
            m_strMakerNo = Value
        End Set
    End Property
    ' システム品番
    Public Property CompanyNo() As String
        Get
            Return m_strCompanyNo
        End Get
        Set(ByVal Value As String)
            m_strCompanyNo = Value
        End Set
    End Property
    ' メーカー名
    Public Property MakerName() As String
        Get
            Return m_strMakerName
        End Get
        Set(ByVal Value As String)
            m_strMakerName = Value
        End Set
    End Property
    ' 品名
    Public Property ProductName() As String
        Get
            Return m_strProductName
        End Get
        Set(ByVal Value As String)
            m_strProductName = Value
        End Set
    End Property
    ' 数量
    Public Property Amount() As Integer
        Get
            Return m_intAmount
        End Get
        Set(ByVal Value As Integer)
            m_intAmount = Value
        End Set
    End Property
    ' 入荷日
    Public Property ArrivalDate() As String
        Get
            Return m_strArrivalDate
        End Get
        Set(ByVal Value As String)
            m_strArrivalDate = Value
        End Set
    End Property
    ' コメント
    Public Property Comment() As String
        Get
            Return m_strComment
        End Get
        Set(ByVal Value As String)
            m_strComment = Value
        End Set
    End Property

#End Region
    #Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        m_strMakerNo = ""
        m_strCompanyNo = ""
        m_strMakerName = ""
        m_strProductName = ""
        m_intAmount = 0
        m_strArrivalDate = ""
        m_strComment = ""
    End Sub
    #End Region

End Class
End Namespace
