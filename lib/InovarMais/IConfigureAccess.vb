Namespace InovarMais
    ''' <summary>
    ''' A screen that registers itself in the access rights: the group it is listed under and its
    ''' descriptive name.
    ''' </summary>
    Public Interface IConfigureAccess
        ReadOnly Property Grupo As String
        ReadOnly Property NomeDescritivo As String
    End Interface
End Namespace
