' Finds students enrolled in a given school year whose own names or guardians' names contain given
' surname fragments, and looks up a single student by process number or by student id. Each lookup
' queries the Alunos database first and, when the professional subsystem is present, queries the
' Profissional database as well, merging both results into one DataTable. Rows are then mapped to
' Irmao objects. Student names, school-year descriptions and guardians come from tables in the
' database named for EmbProfissional. GetListDoisApelidos reduces a full name to the two surname
' fragments that SearchForStudent expects.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class PesquisaIrmaosService

    ''' <summary>
    ''' One matched student: process number, enrolment and student ids, class designation, year
    ''' description and its short form, father, mother, guardian name and the numeric year id.
    ''' </summary>
    Public Class Irmao
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property IdMatricula As Integer
        Public Property IdAluno As Integer
        Public Property Turma As String
        ''' <summary>
        ''' Ano is the year's text designation; IdAno below holds the numeric id of the same year.
        ''' </summary>
        Public Property Ano As String
        Public Property AnoAbreviado As String
        Public Property Pai As String
        Public Property Mae As String
        Public Property EE As String
        Public Property IdAno As Integer
    End Class

    ''' <summary>
    ''' Splits on single spaces, drops the linking words listed below after trimming and lowercasing
    ''' each token, and returns the last two remaining words. For "Ana Maria da Silva Costa" the
    ''' list becomes Ana, Maria, Silva, Costa, and Skip(4 - 2) leaves Silva, Costa. With one
    ''' remaining word Skip gets -1, which skips nothing, so that word is returned. Consecutive
    ''' spaces leave empty tokens that are kept and can be returned.
    ''' </summary>
    Public Shared Function GetListDoisApelidos(nome As String) As List(Of String)
        Dim l = nome.Split(" "c).ToList
        Dim remove = {"das", "dos", "da", "de", "do", "e"}.ToList
        l.RemoveAll(Function(x) remove.Contains(x.Trim.ToLower))
        Return l.Skip(l.Count - 2).Take(2).ToList
    End Function

    ''' <summary>
    ''' Runs up to three name conditions per database: all student surnames, all guardian surnames,
    ''' and any surname from either list. The merged rows are reduced to one Irmao per student id,
    ''' then filtered by year id according to the highest year found. When both lists are empty, no
    ''' query runs and an empty list is returned.
    ''' </summary>
    Public Shared Function SearchForStudent(anoLetivo As Integer, codEscola As Int32, apelido As List(Of String), apelidosEE As List(Of String)) As List(Of Irmao)
        ' Highest year id, capped at 16, among classes of this school year in the Alunos database.
        ' It falls back to 0 when there are none, and it decides the final year filter.
        Dim anoMaxAntA2 = InovarMais.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(SQL.Q(SQL.BdItem.Alunos, "select max(fk_ano) from m_turma where fk_ano <= 16 and anolectivo = " & anoLetivo), 0)

        ' Template shared by the three searches; FormatWith puts one OR/AND condition into the {0}
        ' placeholder, and only enrolments whose status is one of the listed values are returned.
        Dim query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, FK_Ano, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar " &
                    "from M_Matricula " &
                    "join M_Turma on fk_turma = PK_Turma " &
                    "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                     "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                     "left join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao " &
                    "where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4) " &
                     " and ({0}) "


        Dim apelidoQuery = ""
        Dim encQuery = ""


        ' Every student surname must occur in the student's name. For Silva and Costa, the
        ' condition is name like '%Silva%' and name like '%Costa%'.
        If apelido.Any Then
            Dim apelidosQueries As New List(Of String)
            For Each a In apelido
                ' Each term is trimmed, stripped of accents and escaped, then wrapped in % for a
                ' substring match; the CI_AI collation makes the comparison case- and
                ' accent-insensitive.
                apelidosQueries.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
            Next

            apelidoQuery = String.Join(" and ", apelidosQueries)
        End If

        ' Same AND shape, but tested against the guardian's name. Because of the left join,
        ' students with no guardian row have a null ee.nome and never match here.
        If apelidosEE.Any Then
            Dim apelidosEEQueries As New List(Of String)
            For Each a In apelidosEE
                apelidosEEQueries.Add(" CONVERT(varchar(500), ee.nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
            Next

            encQuery = String.Join(" and ", apelidosEEQueries)
        End If


        Dim misto = ""

        ' Student and guardian surnames are combined and each is tested against the student's own
        ' name with OR. For apelido Silva and apelidosEE Pereira, a student named only Pereira
        ' matches.
        If apelidosEE.Any OrElse apelido.Any Then
            Dim apelidosEEMisto = apelido.DeepClone
            apelidosEEMisto.AddRange(apelidosEE.DeepClone)

            Dim apelidosEEMistoQueries As New List(Of String)
            For Each a In apelidosEEMisto
                apelidosEEMistoQueries.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
            Next

            misto = String.Join(" or ", apelidosEEMistoQueries)
        End If


        ' dt starts with no columns. If the student-surname search is skipped, the first Merge
        ' brings in the schema of the incoming table.
        Dim dt As New DataTable
        If Not String.IsNullOrEmpty(apelidoQuery) Then dt = SQL.Q(SQL.BdItem.Alunos, query.FormatWith(apelidoQuery))

        If Not String.IsNullOrEmpty(encQuery) Then
            Dim dt2 = SQL.Q(SQL.BdItem.Alunos, query.FormatWith(encQuery))
            ' Merge appends rows, so a student found by more than one condition appears several
            ' times; duplicates are dropped when mapping below.
            dt.Merge(dt2)
        End If

        If Not String.IsNullOrEmpty(misto) Then
            Dim dt2 = SQL.Q(SQL.BdItem.Alunos, query.FormatWith(misto))
            dt.Merge(dt2)
        End If


        ' The professional database links enrolments to classes through curricular offer, shift
        ' and enrolment line, and accepts fewer enrolment statuses.
        If InovarServices.SubSistema.TemProfissional(False) Then
            query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, FK_Ano, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar  " &
                  "from m_turma  " &
                  "join M_OfertaCurricular on PK_Turma = FK_Turma  " &
                  "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  " &
                  "join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno  " &
                  "join M_Matricula on FK_Matricula = PK_Matricula " &
                  "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                   "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                   "left join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao " &
                  "where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4) " &
                   " and ({0}) "

            ' Unlike the Alunos maximum, this one has no cap. A higher professional year raises
            ' anoMaxAntA2 and can switch which year id is filtered out below.
            Dim anoMaxProf = InovarMais.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(SQL.Q(SQL.BdItem.Profissional, "select max(fk_ano) from m_turma where anolectivo = " & anoLetivo), 0)

            If anoMaxProf > anoMaxAntA2 Then
                anoMaxAntA2 = anoMaxProf
            End If

            ' Rebuilt from the same inputs, so these conditions match the ones above; only the
            ' query template and database differ.
            If apelido.Any Then
                Dim apelidosQueries As New List(Of String)
                For Each a In apelido
                    apelidosQueries.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
                Next

                apelidoQuery = String.Join(" and ", apelidosQueries)
            End If

            If apelidosEE.Any Then
                Dim apelidosEEQueries As New List(Of String)
                For Each a In apelidosEE
                    apelidosEEQueries.Add(" CONVERT(varchar(500), ee.nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
                Next

                encQuery = String.Join(" and ", apelidosEEQueries)
            End If

            If apelidosEE.Any OrElse apelido.Any Then
                Dim apelidosEEMisto = apelido.DeepClone
                apelidosEEMisto.AddRange(apelidosEE.DeepClone)

                Dim apelidosEEMistoQueries As New List(Of String)
                For Each a In apelidosEEMisto
                    apelidosEEMistoQueries.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & a.Trim.StripAccents.EscapeToSql & "%'")
                Next

                misto = String.Join(" or ", apelidosEEMistoQueries)
            End If

            If Not String.IsNullOrEmpty(apelidoQuery) Then dt.Merge(SQL.Q(SQL.BdItem.Profissional, query.FormatWith(apelidoQuery)))

            If Not String.IsNullOrEmpty(encQuery) Then
                Dim dt2 = SQL.Q(SQL.BdItem.Profissional, query.FormatWith(encQuery))
                dt.Merge(dt2)
            End If

            If Not String.IsNullOrEmpty(misto) Then
                Dim dt2 = SQL.Q(SQL.BdItem.Profissional, query.FormatWith(misto))
                dt.Merge(dt2)
            End If

        End If

        Dim irmaos As New List(Of Irmao)
        For Each r As DataRow In dt.Rows
            ' The first row per student id wins, so Alunos rows take precedence over professional
            ' rows and over later searches.
            If irmaos.Any(Function(x) x.IdAluno = DataRows.Try(r, "PK_IdentAluno", 0)) Then Continue For

            Dim i As New Irmao
            i.Processo = DataRows.Try(r, "numeroprocesso", 0)
            i.Nome = DataRows.Try(r, "Nome")
            i.IdMatricula = DataRows.Try(r, "PK_Matricula", 0)
            i.IdAluno = DataRows.Try(r, "PK_IdentAluno", 0)
            i.Turma = DataRows.Try(r, "Turma")
            i.Ano = DataRows.Try(r, "Ano")
            i.AnoAbreviado = DataRows.Try(r, "NomeAbreviadoParaTurma")
            i.Pai = DataRows.Try(r, "pai")
            i.Mae = DataRows.Try(r, "mae")
            i.EE = DataRows.Try(r, "NomeEE")
            i.IdAno = DataRows.Try(r, "FK_Ano", 0)
            irmaos.Add(i)
        Next

        ' Exactly one year id is removed depending on the highest year found. With a maximum of
        ' 15, students with IdAno 16 are dropped; with a maximum of 12 or 0, those with IdAno 13
        ' are dropped.
        If anoMaxAntA2 >= 14 Then
            irmaos.RemoveAll(Function(x) x.IdAno = 16)
        End If

        If anoMaxAntA2 < 14 Then
            irmaos.RemoveAll(Function(x) x.IdAno = 13)
        End If

        Return irmaos
    End Function

    ''' <summary>
    ''' Looks up one enrolment by process number in the given school year, querying Alunos and then,
    ''' if present, the professional database. Returns Nothing when neither has a row.
    ''' </summary>
    Public Shared Function GetStudent(processo As Integer, anoLetivo As Integer) As Irmao
        Dim query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, FK_Ano, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma from M_Matricula join M_Turma on fk_turma = PK_Turma " &
                    "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                    "left join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao " &
                    "where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4) " &
                    " and numeroprocesso = " & processo

        Dim dt = SQL.Q(SQL.BdItem.Alunos, query)

        If InovarServices.SubSistema.TemProfissional(False) Then
            query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, FK_Ano, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma  " &
                  "from m_turma  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno " &
                  " join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                  "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao " &
                  "where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4) " &
                  " and numeroprocesso = " & processo

            dt.Merge(SQL.Q(SQL.BdItem.Profissional, query))
        End If

        If dt.Rows.Count = 0 Then Return Nothing

        ' Only the first row is used; Alunos rows were loaded before the merge, so an Alunos match
        ' takes precedence over a professional one.
        Dim v = dt.Rows(0)
        Dim i As New Irmao
        i.Processo = DataRows.Try(v, "numeroprocesso", 0)
        i.Nome = DataRows.Try(v, "Nome")
        i.IdMatricula = DataRows.Try(v, "PK_Matricula", 0)
        i.IdAluno = DataRows.Try(v, "PK_IdentAluno", 0)
        i.Turma = DataRows.Try(v, "Turma")
        i.Ano = DataRows.Try(v, "Ano")
        i.AnoAbreviado = DataRows.Try(v, "NomeAbreviadoParaTurma")
        i.Pai = DataRows.Try(v, "pai")
        i.Mae = DataRows.Try(v, "mae")
        i.EE = DataRows.Try(v, "NomeEE")
        i.IdAno = DataRows.Try(v, "FK_Ano", 0)
        Return i
    End Function

    ''' <summary>
    ''' Same flow as GetStudent, but the student is selected by student id instead of process
    ''' number.
    ''' </summary>
    Public Shared Function GetStudentByFKAluno(fkAluno As Integer, anoLetivo As Integer) As Irmao
        Dim query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar " &
                  "from M_Matricula join M_Turma on fk_turma = PK_Turma " &
                  "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar " &
                  "left join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao " &
                  "where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4) " &
                  " and pk_identaluno = " & fkAluno

        Dim dt = SQL.Q(SQL.BdItem.Alunos, query)

        If InovarServices.SubSistema.TemProfissional(False) Then
            query = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar  " &
                  " from m_turma  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " &
                  " join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno  join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno " &
                   "join " & SQL.GetBdName(SQL.BdItem.EmbProfissional) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao " &
                  "where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4) " &
                  " and pk_identaluno = " & fkAluno

            dt.Merge(SQL.Q(SQL.BdItem.Profissional, query))
        End If

        If dt.Rows.Count = 0 Then Return Nothing

        Dim v = dt.Rows(0)
        Dim i As New Irmao
        i.Processo = DataRows.Try(v, "numeroprocesso", 0)
        i.Nome = DataRows.Try(v, "Nome")
        i.IdMatricula = DataRows.Try(v, "PK_Matricula", 0)
        i.IdAluno = DataRows.Try(v, "PK_IdentAluno", 0)
        i.Turma = DataRows.Try(v, "Turma")
        i.Ano = DataRows.Try(v, "Ano")
        i.AnoAbreviado = DataRows.Try(v, "NomeAbreviadoParaTurma")
        i.Pai = DataRows.Try(v, "pai")
        i.Mae = DataRows.Try(v, "mae")
        i.EE = DataRows.Try(v, "NomeEE")
        ' Pk_NomeAnoEscolar equals FK_Ano through the join condition, so IdAno carries the same
        ' value that GetStudent reads from FK_Ano.
        i.IdAno = DataRows.Try(v, "Pk_NomeAnoEscolar", 0)
        Return i
    End Function

End Class
