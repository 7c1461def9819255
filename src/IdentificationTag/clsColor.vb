' Holds one color as separate red, green and blue integers, each starting at 0, with no range
' check on values set later.
Option Explicit On

Namespace IdentificationTag
Public Class clsColor
    Private m_intRed As Integer
    Private m_intGreen As Integer
    Private m_intBlue As Integer

    #Region "プロパティ"
    ''' <summary>
    ''' Red
    ''' </summary>
    Public Property Red() As Integer
        Get
            Return m_intRed
        End Get
        Set(ByVal Value As Integer)
            m_intRed = Value
        End Set
    End Property
    ''' <summary>
    ''' Green
    ''' </summary>
    Public Property Green() As Integer
        Get
            Return m_intGreen
        End Get
        Set(ByVal Value As Integer)
            m_intGreen = Value
        End Set
    End Property
    ''' <summary>
    ''' Blue
    ''' </summary>
    Public Property Blue() As Integer
        Get
            Return m_intBlue
        End Get
        Set(ByVal Value As Integer)
            m_intBlue = Value
        End Set
    End Property

    #End Region

    #Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' Every new object starts at 0, 0, 0. Values outside 0–255 are stored as given.
        m_intRed = 0
        m_intGreen = 0
        m_intBlue = 0
    End Sub
    #End Region

End Class
End Namespace
