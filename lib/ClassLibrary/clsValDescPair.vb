''' <summary>A value shown in a list by its description.</summary>
Public Class clsValDescPair
    Private ReadOnly m_oValue As Object
    Private ReadOnly m_sDesc As String

    Public Sub New(ByVal oValue As Object, ByVal sDesc As String)
        m_oValue = oValue
        m_sDesc = sDesc
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return m_oValue
        End Get
    End Property

    ''' <summary>
    ''' List controls show an item through ToString, so the description is displayed while Value
    ''' keeps the object behind it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_sDesc
    End Function
End Class
