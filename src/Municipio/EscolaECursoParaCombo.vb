' Plain holder that pairs a school name with a course name as text, with no logic beyond its two
' properties.
Namespace Municipio
Public Class EscolaECursoParaCombo

    Public Property Escola() As String
        Get
            Return _Escola
        End Get
        Set(value As String)
            _Escola = value
        End Set
    End Property
    Private _Escola As String

    Public Property Curso() As String
        Get
            Return _Curso
        End Get
        Set(value As String)
            _Curso = value
        End Set
    End Property
    Private _Curso As String
End Class
End Namespace
