Namespace InovarServices.DALDTOs

    ''' <summary>
    ''' An enrolment with the class it is in.
    ''' </summary>
    Public Class DTOMatriculaTurma
        Public Property Pk_Matricula As Integer
        Public Property Fk_Escola As Integer
        Public Property CEI As Boolean
        Public Property RedutorTurma As Boolean
    End Class

    ''' <summary>
    ''' A guardian record; PK_EncarregadoEducacao is 0 when there is none.
    ''' </summary>
    Public Class DTOEncEducacao
        Public Property PK_EncarregadoEducacao As Integer
        Public Property Nome As String = ""
        Public Property Nif As String = ""
        Public Property Residencia As String = ""
        Public Property CP4 As String = ""
        Public Property CP3 As String = ""
        Public Property Localidade As String = ""
    End Class

End Namespace
