Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>Catchment status of one address on one application line.</summary>
    Public Enum SitsInfluencia
        NI = 0
        Influencia = 1
        Reclamado = 2
    End Enum

End Namespace
