Namespace InovarMais.Core.Shared
    ''' <summary>
    ''' The school's databases. Each has a connection string (SQL.SetConnectionString, else the configuration's
    ''' one); here they are all the one PostgreSQL database.
    ''' </summary>
    Public Enum BdItem
        Inovar
        IdentBase
        Ident
        MISI
        ENSINOBASICO
        basico
        CentralCandidaturas
        sase
        efa
        fmodulares
        Imagens
        Pessoal
        Profissional
        Recorrente
        utilizadores
    End Enum
End Namespace
