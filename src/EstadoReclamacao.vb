''' <summary>
''' Enumerates six states, from Pendente (value zero) to Cancelada (value five).
''' </summary>
Public Enum EstadoReclamacao
    Pendente
    Aceite
    NaoAceite
    AceitePeloMunicipio
    NaoAceitePeloMunicipio
    Cancelada
End Enum
