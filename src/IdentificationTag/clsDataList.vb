' Extends SortedList with one extra clsData, held in Data. It is separate from the list's own
' entries and starts as a new empty clsData.
Option Explicit On

Imports System.Collections

Namespace IdentificationTag
Public Class clsDataList : Inherits SortedList

    #Region "メンバー定義"

    Private m_objData As New clsData
    #End Region

#Region "プロパティ定義"
    Public Property Data() As clsData
        Get
            Return m_objData
        End Get
        Set(ByVal Value As clsData)
            m_objData = Value
        End Set
    End Property
#End Region

End Class
End Namespace
