''' <summary>
''' Holds a promotion's text and its ID; the constructor sets both once, and the two read-only
''' properties only return them afterwards.
''' </summary>
Public Class Promotion
    Private m_Text As String
    Private m_PromoId As String

    Public Sub New(ByVal Text As String, ByVal PromoId As String)
        m_Text = Text
        m_PromoId = PromoId
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property PromoId() As String
        Get
            Return m_PromoId
        End Get
    End Property
End Class
