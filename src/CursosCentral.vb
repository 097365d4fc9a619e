' Holds one course record: a portal name, an assigned name with its integer code, and a flag for
' professional courses. Each property only reads and writes its own private backing field, with no
' validation and no state shared between properties.
Imports InovarSisoDal.CentralCandidaturas
Public Class CursosCentral
    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' Int32 and Integer are the same type in Visual Basic, so the property and its backing field
    ''' match exactly.
    ''' </summary>
    Private m_Id As Int32

    Public Property NomeCursoPortal As String
        Get
            Return m_NomeCursoPortal
        End Get
        Set(value As String)
            m_NomeCursoPortal = Value
        End Set
    End Property
    Private m_NomeCursoPortal As String

    Public Property NomeCursoAtribuido As String
        Get
            Return m_NomeCursoAtribuido
        End Get
        Set(value As String)
            m_NomeCursoAtribuido = Value
        End Set
    End Property
    Private m_NomeCursoAtribuido As String

    Public Property CodigoAtribuido As Integer
        Get
            Return m_CodigoAtribuido
        End Get
        Set(value As Integer)
            m_CodigoAtribuido = Value
        End Set
    End Property
    Private m_CodigoAtribuido As Int32

    Public Property CursoProfissional As Boolean
        Get
            Return m_CursoProfissional
        End Get
        Set(value As Boolean)
            m_CursoProfissional = Value
        End Set
    End Property
    Private m_CursoProfissional As Boolean

End Class
