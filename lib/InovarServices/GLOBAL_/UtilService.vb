Imports System.Globalization
Imports System.Text

Namespace InovarServices.GLOBAL_

    Public Class UtilService

        ''' <summary>
        ''' Whole years completed on dataReferencia. A birthday falling on that day counts.
        ''' </summary>
        Public Function CalculaIdade(dataNascimento As Date, dataReferencia As Date) As Integer
            Dim idade = dataReferencia.Year - dataNascimento.Year
            If dataReferencia.Month < dataNascimento.Month OrElse
               (dataReferencia.Month = dataNascimento.Month AndAlso dataReferencia.Day < dataNascimento.Day) Then
                idade -= 1
            End If
            Return idade
        End Function

        ''' <summary>
        ''' seNulo for Nothing or DBNull; otherwise the value converted to T.
        ''' </summary>
        Public Function TryGetValue(Of T)(valor As Object, seNulo As T) As T
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return seNulo
            If TypeOf valor Is T Then Return DirectCast(valor, T)
            Return CType(Convert.ChangeType(valor, GetType(T), CultureInfo.InvariantCulture), T)
        End Function

        Public Shared Function ToProperCase(text As String) As String
            If String.IsNullOrEmpty(text) Then Return text
            Return New CultureInfo("pt-PT").TextInfo.ToTitleCase(text.ToLower())
        End Function

        ''' <summary>
        ''' Text reduced for comparison: no accents, upper case, single spaces, trimmed.
        ''' </summary>
        Public Function NormComp(text As String) As String
            If text Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            For Each c In text.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then sb.Append(c)
            Next
            Return String.Join(" ", sb.ToString().Normalize(NormalizationForm.FormC).ToUpperInvariant().
                                    Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries))
        End Function

        ''' <summary>
        ''' The identity-document types of IdentAluno.Id_TipoDocIdent (the codes the central's
        ''' two-letter prefixes are keyed by). incluirVazio puts a blank entry (-1) first.
        ''' </summary>
        Public Function DaTipoIdentificacao(incluirVazio As Boolean) As List(Of TipoIdentificacao)
            Dim lista As New List(Of TipoIdentificacao)
            If incluirVazio Then lista.Add(New TipoIdentificacao(-1, ""))
            lista.Add(New TipoIdentificacao(5, "Cartão de Cidadão"))
            lista.Add(New TipoIdentificacao(1, "Bilhete de Identidade"))
            lista.Add(New TipoIdentificacao(2, "Cédula Pessoal"))
            lista.Add(New TipoIdentificacao(3, "Passaporte"))
            lista.Add(New TipoIdentificacao(4, "Autorização de Residência"))
            lista.Add(New TipoIdentificacao(0, "Outro"))
            Return lista
        End Function

        Public Class TipoIdentificacao
            Public Sub New(pk As Integer, nome As String)
                PKTipoIdent = pk
                TipoIdent = nome
            End Sub

            Public Property PKTipoIdent As Integer
            Public Property TipoIdent As String
        End Class

    End Class

End Namespace
