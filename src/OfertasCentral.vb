''' <summary>
''' Plain data holders in which one code and name own a list of CursoOferta entries.
''' </summary>
Public Class OfertasCentral
    Public Property CodigoEscola As Int32
    Public Property NomeEscola As String
    ''' <summary>
    ''' Starts as an empty list, so items can be added without a null check.
    ''' </summary>
    Public Property Cursos As List(Of CursoOferta) = New List(Of CursoOferta)()
End Class

Public Class CursoOferta
    Public Property CodigoCurso As Int32
    Public Property NomeCurso As String
    Public Sub New(_codigoCurso As Int32, _nomeCurso As String)
        Me.CodigoCurso = _codigoCurso
        Me.NomeCurso = _nomeCurso
    End Sub
    Public Sub New()
    End Sub
End Class
