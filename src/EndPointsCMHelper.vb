''' <summary>
''' Catalogue of relative paths for the central enrolment API, grouped by resource: candidaturas,
''' comparador, reclamacao and areasinfluencia. Entries containing {0}, {1} and so on are
''' String.Format patterns, so they need one argument per placeholder, in order; e.g.
''' AreaInfluencia_ValidaCP_WithParams formatted with "X" becomes "/api/areasinfluencia/ValidaCP/X".
''' GetUrlCentral strips trailing slashes, so paths beginning with a slash join it with a single
''' separator. Some names differ from their paths, e.g. the RPT constants point at RTP routes, so
''' match server routes by the string, not the name.
''' </summary>
Public Class EndPointsCMHelper
    Public Const Candidaturas_GetForAnoLetivo_WithParams = "api/candidaturas/GetForAnoLetivo/{0}/{1}/{2}"
    Public Const Candidaturas_GetById = "/api/candidaturas/GetByID"
    Public Const Candidaturas_GetAlunosParaFora As String = "api/candidaturas/GetAlunosParaFora/"
    Public Const Candidaturas_EdicaoCandidaturas As String = "/api/candidaturas/EdicaoCandidaturas"
    Public Const Candidaturas_EnvioDeCandidaturas As String = "/api/candidaturas/EnvioDeCandidaturas"
    Public Const Candidaturas_ValidaCandidatura As String = "/api/candidaturas/ValidaCandidatura"
    Public Const Candidaturas_MarcaColucacaoNaLinha As String = "/api/candidaturas/MarcaColucacaoNaLinha"
    Public Const Candidaturas_AtualizaDadosCandidatura As String = "/api/candidaturas/AtualizaDadosCandidatura"
    Public Const Candidaturas_CorrigeDadosCandidaturaInovarAlunos As String = "/api/candidaturas/CorrigeDadosCandidaturaInovarAlunos"
    Public Const Candidaturas_RecebeLog As String = "/api/candidaturas/RecebeLog"
    Public Const Candidaturas_AtualizaDadosDaLinhaDaCandidatura As String = "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura"
    Public Const Candidaturas_ApagaCandidaturaDaEscola As String = "/api/candidaturas/ApagaCandidaturaDaEscola"
    Public Const Candidaturas_NovaCandidatura As String = "/api/candidaturas/NovaCandidatura"
    Public Const Candidaturas_NovaLinhaCandidaturaCondicional_WithParams As String = "/api/candidaturas/NovaLinhaCandidaturaCondicional/{0}"
    Public Const Candidaturas_GetLogImportacao As String = "/api/candidaturas/GetLogImportacao/{0}/{1}"
    Public Const Candidaturas_SendFiles As String = "/api/candidaturas/SendFiles"
    Public Const Candidaturas_GetHashesFor As String = "/api/candidaturas/GetHashesFor"
    Public Const Candidaturas_SaveRPT As String = "/api/candidaturas/SaveRTP"
    Public Const Candidaturas_GetRPT_WithParams As String = "/api/candidaturas/GetRTP/{0}"
    Public Const Candidaturas_DeleteRPT_WithParams As String = "/api/candidaturas/DeleteRTP/{0}"
    Public const Candidaturas_GetByIdPortal_WithParams As String = "/api/candidaturas/GetCandidaturaByIdPortal/{0}"
    Public Const Candidaturas_UpdateIrmaosCandidatura As String = "/api/candidaturas/UpdateIrmaosCandidatura"
    Public Const Candidaturas_UpdateEscalao As String = "/api/candidaturas/UpdateEscalao/{0}/{1}"
    Public Const Candidaturas_UpdateNaoColocacao As String = "/api/candidaturas/UpdateNaoColocacao/{0}/{1}"
    Public Const Candidaturas_UpdateSchools As String = "/api/candidaturas/UpdateSchools"
    Public Const Candidaturas_VerificarColocados_WithParams As String = "/api/candidaturas/VerificarColocados/{0}"
    Public Const Candidaturas_AdiarIngresso_WithParams As String = "/api/candidaturas/adiaringresso/{0}"
    Public Const Candidaturas_UpdateAnotacoes As String = "/api/candidaturas/UpdateAnotacoes"
    Public Const Candidaturas_Delete_ByIdPortal As String = "/api/candidaturas/ByIdPortal/{0}"

    Public Const Comparador_DaOfertas_WithParams As String = "api/Comparador/DaOfertas/{0}/{1}/{2}"
    Public Const Comparador_DaCandidaturas_WithParams As String = "api/Comparador/DaCandidaturas/{0}/{1}/{2}/{3}/{4}"
    Public Const Comparador As String = "/api/comparador/"

    Public Const Reclamacao_Get As String = "/api/reclamacao/Get"
    Public Const Reclamacao_AceitaReclamacao As String = "/api/reclamacao/AceitaReclamacao"
    Public Const Reclamacao_NaoAceitaReclamacao As String = "/api/reclamacao/NaoAceitaReclamacao"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoResidenciaAluno As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaAluno"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoResidenciaEE As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaEE"
    Public Const Reclamacao_RemoveAreaInfluenciaEReclamacaoTrabalhoEE As String = "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoTrabalhoEE"

    Public Const AreaInfluencia_SetAreaInfluenciaResidenciaEE As String = "/api/areasinfluencia/SetAreaInfluenciaResidenciaEE"
    Public Const AreaInfluencia_SetAreaInfluenciaTrabalhoEE As String = "/api/areasinfluencia/SetAreaInfluenciaTrabalhoEE"
    Public Const AreaInfluencia_SetAreaInfluenciaResidenciaAluno As String = "/api/areasinfluencia/SetAreaInfluenciaResidenciaAluno"
    Public Const AreaInfluencia_SetReclamacaoResidenciaEE As String = "/api/areasinfluencia/SetReclamacaoResidenciaEE"
    Public Const AreaInfluencia_SetReclamacaoTrabalhoEE As String = "/api/areasinfluencia/SetReclamacaoTrabalhoEE"
    Public Const AreaInfluencia_SetReclamacaoResidenciaAluno As String = "/api/areasinfluencia/SetReclamacaoResidenciaAluno"
    Public Const AreaInfluencia_ValidaCP_WithParams As String = "/api/areasinfluencia/ValidaCP/{0}"
End Class
