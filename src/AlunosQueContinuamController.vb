Imports InovarSisoDal
Imports InovarDal
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions

Public Class AlunosQueContinuamController

    Public Function GetAlunos(ByVal idAno As Integer) As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
        Dim lc = New CandidaturasController().getCandidaturas(idAno)
        Dim idsCandidatos = DataTables.Distinct(SharedFunctions.DTAlunosDoNivel(idAno), DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        ' With no enrolled students there is no one to leave out (and no empty IN list to build).
        If Not idsCandidatos.Any Then Return lc
        Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, DALIDENT.IdentAluno.Columns.OutroDocIdent, DALIDENT.IdentAluno.Columns.NFiscal, DALIDENT.IdentAluno.Columns.NumeroProcesso, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.Nascimento).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(idsCandidatos).ExecuteDataSet().Tables(0)
        'lista de docs de identificação dos alunos do nivel cuja matricula já foi deferida
        Dim listaDocIdentDeAlunosJaInscritosNestaAnoLetivo As New List(Of String)
        For Each row As DataRow In dt.Rows
            Dim idt As Integer = row.Try(DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, 0), docIdentTxt = row.Try(DALIDENT.IdentAluno.Columns.OutroDocIdent), nfiscal As String = row.Try(DALIDENT.IdentAluno.Columns.NFiscal)
            If idt.IsIn({1, 5}) Then
                listaDocIdentDeAlunosJaInscritosNestaAnoLetivo.Add(docIdentTxt.Substring(0, {docIdentTxt.Length, 8}.Min))
            Else
                listaDocIdentDeAlunosJaInscritosNestaAnoLetivo.Add(docIdentTxt)
            End If
            ' The tax number shares this list, so a candidate's id also matches an enrolled
            ' student's tax number.
            listaDocIdentDeAlunosJaInscritosNestaAnoLetivo.Add(nfiscal)

        Next
        Dim lp As List(Of Integer) = DataTables.Distinct(dt, DALIDENT.IdentAluno.Columns.NumeroProcesso)
        Dim dnas As New List(Of String)
        For Each row As DataRow In dt.Rows
            ' Names are trimmed, uppercased and unaccented on both sides, so "José " matches
            ' "JOSE". A missing birth date becomes 1 Jan 1900.
            Dim nome = row.Try(DALIDENT.IdentAluno.Columns.Nome), nasc = row.Try(Of Date)(DALIDENT.IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            dnas.Add(nome.Trim.ToUpper.StripAccents & "#" & nasc.ToSqlDate)
        Next
        ' A candidate is kept when its id matches no enrolled student and, besides, its process
        ' matches none, or is 0 or less, or its id lacks the "CI" prefix and its name and birth
        ' date match nobody.
        Return (From x As InovarSisoDal.CentralCandidaturas.CandidaturaCab In lc
                                         Where Not listaDocIdentDeAlunosJaInscritosNestaAnoLetivo.Contains(GetId(x.NumeroDeIdentificacao)) AndAlso
                                                 (Not lp.Contains(x.Processo) OrElse x.Processo <= 0 OrElse Not x.NumeroDeIdentificacao.ToUpper.StartsWith("CI") AndAlso
                                         Not dnas.Contains(x.NomeAluno.Trim.ToUpper.StripAccents & "#" & x.DataNascimento.ToSqlDate))
                                        Select x).ToList
    End Function

    Private Function GetId(ByVal nid As String) As String
        Dim ids = nid.Split(" ")
        ' Example: "BI 123456789" gives "12345678", at most eight characters, like stored
        ' documents of types 1 and 5.
        If ids.Length = 2 AndAlso (nid.StartsWith("CC") Or nid.StartsWith("BI")) Then 'CC A55234 or CC12345678
            Return ids(1).Substring(0, {8, ids(1).Length}.Min)
        ElseIf ids.Length = 2 Then 'CLINIMEX V12345678
            Return ids(1)
        End If
        ' Otherwise only the text before the first space is returned, so "CC12345678" stays whole.
        Return ids(0)
    End Function
End Class
