' Replacement of the municipality's central server: checks the three headers every call carries
' and sends each path (case-insensitive, repeated or trailing slashes ignored) to its handler.
Public Module Rotas

    Public Function Trata(p As Pedido) As Resposta
        If p.Header("apikey") <> ApiKey Then Return Resposta.Recusa("Chave de acesso (apikey) inválida.")
        If p.Agrupamento <= 0 Then Return Resposta.Recusa("Código de agrupamento (codigoagrupamento) em falta ou inválido.")
        If p.Municipio <= 0 Then Return Resposta.Recusa("Código de município (codigomunicipio) em falta ou inválido.")

        Armazem.Carrega()
        Select Case p.Rota(2)
            Case "api/candidaturas"
                Return Candidaturas.Trata(p)
            Case "api/comparador"
                Return Comparador.Trata(p)
            Case "api/reclamacao", "api/areasinfluencia"
                Return AreasInfluencia.Trata(p)
        End Select
        Return SemRota(p)
    End Function

    Public Function SemRota(p As Pedido) As Resposta
        Return Resposta.NaoEncontrado("Pedido desconhecido: " & p.Metodo & " /" & String.Join("/", p.Segmentos))
    End Function

End Module
