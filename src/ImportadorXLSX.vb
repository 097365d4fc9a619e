' Turns the first sheet of an enrolment-application spreadsheet into CandidaturaCab objects and
' removes applications the sheet marks as cancelled. LoadCandidaturas trims the sheet with
' CleanUp, then loads the public and private school lists, the stored hashes and the previous-year
' enrolment data in one batch each. GetMatriculaInfoIfExists builds that enrolment data from the
' student ids that TryToLoadIdsAlunos finds by document number. For each row it parses up to five
' school preferences into Escola objects and hashes the row header and each preference with MD5.
' It rebuilds a candidature only when a hash differs from the stored one, resolving each line's
' school, grouping, municipality (through RetornaMunicipio) and course (through GetCurso). It
' returns one candidature per process number.
Imports System.Security.Cryptography
Imports System.Text
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports ServiceStack.Text
Imports CentralCandidaturasService

''' <summary>
''' The class holds no fields, so each call to LoadCandidaturas works only from its arguments and
''' from what it reads from the databases and services it calls.
''' </summary>
Public Class ImportadorXLSX
    ''' <summary>
    ''' Keeps only the listed columns and drops every other column from the table in place; the same
    ''' table is returned. Names must match exactly, including the double space in the "P4  Cod
    ''' Escola", "P4  Nome Escola" and "P4  Modalidade de Ensino" headers, which LoadCandidaturas
    ''' reads with that same spacing.
    ''' </summary>
    Private Function CleanUp(dt As DataTable) As DataTable
        Dim colunasMantidas As New List(Of String) From {"PM Nº Processo",
                 "PM Estado Atual da Matrícula",
                 "PM Matrícula fora de prazo",
                 "EE Tipo Relação com o aluno",
                 "EE Nome Completo",
                 "EE Endereço Residência",
                 "EE Código Postal Residência",
                 "EE Localidade Postal Residência",
                 "EE Endereco Emprego",
                 "EE Código Postal Emprego",
                 "EE Localidade Postal Emprego",
                 "A Nome Completo",
                 "A Tipo Documento Identificação",
                 "A Nº Documento de Identificação",
                 "A Data Nascimento Aluno",
                 "A Escalão Abono Família",
                 "A Consulta eletrónica SS",
                 "A Pais Menores Estudantes",
                 "A Necessidades Específicas",
                 "A PEI",
                 "P1 Cod Escola",
                 "P1 Nome Escola",
                 "P1 Tem Irmãos na escola",
                 "P1 Dados irmãos na escola",
                 "P1 Morada Emprego",
                 "P1 Modalidade de Ensino",
                 "P1 Tipo Curso / Ciclo",
                 "P1 Curso",
                 "P1 Ano / Tipo",
                 "P1 Regime Ensino",
                 "P1 Disciplinas de Opção",
                 "P1 Língua Estrangeira",
                 "P1 Língua Estrangeira alternativa",
                 "P2 Cod Escola",
                 "P2 Nome Escola",
                 "P2 Tem Irmãos na escola",
                 "P2 Dados irmãos na escola",
                 "P2 Morada Emprego",
                 "P2 Modalidade de Ensino",
                 "P2 Tipo Curso / Ciclo",
                 "P2 Curso",
                 "P2 Ano / Tipo",
                 "P2 Regime Ensino",
                 "P2 Disciplinas de Opção",
                 "P2 Língua Estrangeira",
                 "P2 Língua Estrangeira alternativa",
                 "P3 Cod Escola",
                 "P3 Nome Escola",
                 "P3 Tem Irmãos na escola",
                 "P3 Dados irmãos na escola",
                 "P3 Morada Emprego",
                 "P3 Modalidade de Ensino",
                 "P3 Tipo Curso / Ciclo",
                 "P3 Curso",
                 "P3 Ano / Tipo",
                 "P3 Regime Ensino",
                 "P3 Disciplinas de Opção",
                 "P3 Língua Estrangeira",
                 "P3 Língua Estrangeira alternativa",
                 "P4  Cod Escola",
                 "P4  Nome Escola",
                 "P4 Tem Irmãos na escola",
                 "P4 Dados irmãos na escola",
                 "P4 Morada Emprego",
                 "P4  Modalidade de Ensino",
                 "P4 Tipo Curso / Ciclo",
                 "P4 Curso",
                 "P4 Ano / Tipo",
                 "P4 Regime Ensino",
                 "P4 Disciplinas de Opção",
                 "P4 Língua Estrangeira",
                 "P4 Língua Estrangeira alternativa",
                 "P5 Cod Escola",
                 "P5 Nome Escola",
                 "P5 Tem Irmãos na escola",
                 "P5 Dados irmãos na escola",
                 "P5 Morada Emprego",
                 "P5 Modalidade de Ensino",
                 "P5 Tipo Curso / Ciclo",
                 "P5 Curso",
                 "P5 Ano / Tipo",
                 "P5 Regime Ensino",
                 "P5 Disciplinas de Opção",
                 "P5 Língua Estrangeira",
                 "P5 Língua Estrangeira alternativa",
                 "P1 Aceita Outras Disciplinas Opcao",
                 "P2 Aceita Outras Disciplinas Opcao",
                 "P3 Aceita Outras Disciplinas Opcao",
                 "P4 Aceita Outras Disciplinas Opcao",
                 "P5 Aceita Outras Disciplinas Opcao",
                 "P1 Nível Ensino",
                 "P2 Nível Ensino",
                 "P3 Nível Ensino",
                 "P4 Nível Ensino",
                 "P5 Nível Ensino",
                 "AL Código Escola",
                 "AL Código UO"
                 }
        ' Names are collected first and removed afterwards, because removing from dt.Columns while
        ' the For Each is enumerating it would throw an InvalidOperationException.
        Dim colsToRemove As New List(Of String)
        For Each col As DataColumn In dt.Columns
            If Not colunasMantidas.Contains(col.ColumnName) Then
                colsToRemove.Add(col.ColumnName)
            End If
        Next

        colsToRemove.ForEach(Sub(x) dt.Columns.Remove(x))

        Return dt
    End Function


    Public Function LoadCandidaturas(xlsPath As String, idAnoAImportar As Integer) As List(Of CandidaturaCab)
        ' Only the first worksheet is read; each spreadsheet row becomes one DataRow whose column
        ' names are the header texts that CleanUp filters.
        Dim dt As DataTable = ManageExcel.Extensions.ExportFirstSheetToDataTable(xlsPath)
        dt = CleanUp(dt)
        Dim codAgrupamento As Integer = SharedFunctions.GetCodAgrupamento()
        Dim municipio As Integer = SharedFunctions.GetCodMunicipio()
        Dim candidaturasDict As New Dictionary(Of String, CandidaturaCab)

        Dim logRemovedLines As New List(Of String)
        Dim dtMunicipios As DataTable = RetornaMunicipio()

        ' Both school catalogues are loaded whole, once per import, so that the per-line lookups
        ' by code or by name below run in memory rather than as one query per line.
        Dim escolasPublicas As List(Of Escolas_Misi) = InovarDal.DALMISI.DB.Select().From(Escolas_Misi.Schema).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
        Dim escolasPrivadas As List(Of EscolasPrivado_Misi) = InovarDal.DALMISI.DB.Select().From(EscolasPrivado_Misi.Schema).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()

        Dim agrups As EscolasAgrupamentoCollection = InovarDal.DALIDENT.DB.Select().From(EscolasAgrupamento.Schema).ExecuteAsCollection(Of EscolasAgrupamentoCollection)()
        Dim codigosMisiEscolas As List(Of String) = agrups.Select(Function(x) x.CodigoEscolaMISI).ToList()

        Dim listDocsId As New List(Of Tuple(Of String, String, Integer, Integer))
        Dim listIdMatriculas As New List(Of String)

        ' First pass: collects every process number for the single hash lookup and every document
        ' number for the single previous-enrolment lookup. The name, school and grouping slots of
        ' each tuple are filled with "", 0 and 0.
        For Each dr As DataRow In dt.Rows
            listIdMatriculas.Add(dr.Try("PM Nº Processo"))

            Dim docIdent As String = ""
            Dim codEscolaOrigem As Integer = 0
            Dim codAgrupamentoEscolaOrigem As Integer = 0
            listDocsId.Add(New Tuple(Of String, String, Integer, Integer)(dr.Try("A Nº Documento de Identificação"), docIdent, codEscolaOrigem, codAgrupamentoEscolaOrigem))
        Next

        ' Rows with no document number are dropped here, so GetMatriculaInfoIfExists only ever
        ' receives non-empty document numbers.
        listDocsId.RemoveAll(Function(x) String.IsNullOrEmpty(x.Item1))

        ' Fetches the header hash and per-line hashes stored for these process numbers; a row
        ' whose process number has no entry here is treated as new further down.
        Dim indexedCandidatura As List(Of CentralCandidaturasService.MatriculaHash) = CentralCandidaturasService.GetHashes(listIdMatriculas)
        Dim dictAnoCurricular As New Dictionary(Of String, Integer)

        ' Labels map to curricular-year codes: pre-school is 1 and basic year n is n + 4, so
        ' "Básico (7º Ano)" is 11. Line years are derived the same way further down, by adding 4
        ' to the number in "Ano / Tipo".
        dictAnoCurricular.Item("Pré-Escolar") = 1
        dictAnoCurricular.Item("Básico (1º Ano)") = 5
        dictAnoCurricular.Item("Básico (2º Ano)") = 6
        dictAnoCurricular.Item("Básico (3º Ano)") = 7
        dictAnoCurricular.Item("Básico (4º Ano)") = 8
        dictAnoCurricular.Item("Básico (5º Ano)") = 9
        dictAnoCurricular.Item("Básico (6º Ano)") = 10
        dictAnoCurricular.Item("Básico (7º Ano)") = 11
        dictAnoCurricular.Item("Básico (8º Ano)") = 12
        dictAnoCurricular.Item("Básico (9º Ano)") = 13
        dictAnoCurricular.Item("Secundário (10º Ano)") = 14
        dictAnoCurricular.Item("Secundário (11º Ano)") = 15
        dictAnoCurricular.Item("Secundário (12º Ano)") = 16
        Dim schoolsToRefreshCache = New List(Of CentralCandidaturasService.School)()

        ' Previous-year data is resolved once for all document numbers; each row later picks its
        ' entry by matching outroDocIdent to its own document number.
        Dim listDadosMatriculaAnoAnterior As List(Of DadosMatriculaInovarAlunos) = GetMatriculaInfoIfExists(listDocsId, escolasPublicas, escolasPrivadas)

        For Each dr As DataRow In dt.Rows
            ' Second pass: one spreadsheet row is one application, keyed by its portal process
            ' number.
            Dim idMatricula As String = dr.Try("PM Nº Processo")

            ' Rows without a process number can be neither matched to a stored hash nor deleted,
            ' so they are skipped entirely.
            If String.IsNullOrEmpty(idMatricula) Then
                Continue For
            End If

            Dim tardia As String = dr.Try("PM Matrícula fora de prazo")

            Dim estadoAtual As String = dr.Try("PM Estado Atual da Matrícula")
            ' A state of "eliminado" or "anulado", compared trimmed and case-insensitively,
            ' deletes the stored application by its portal id; nothing else is built for that row.
            If (estadoAtual.ToLower().Trim.IsIn({"eliminado", "anulado"})) Then
                CentralCandidaturasService.DeleteByIdPortal(idMatricula)
            Else

                Dim codEscolaAnoAtual = dr.Try("AL Código Escola")
                Dim UOAnoAtual = dr.Try("AL Código UO")

                Dim tipoParentesco As String = dr.Try("EE Tipo Relação com o aluno")
                Dim nomeEncarregadoEducacao As String = dr.Try("EE Nome Completo")
                Dim moradaResidenciaEncEduc As String = dr.Try("EE Endereço Residência")
                Dim codPostResEncEduc As String = dr.Try("EE Código Postal Residência")
                Dim localidadeResidenciaEncEduc As String = dr.Try("EE Localidade Postal Residência")
                Dim moradaTrabalhoEncEduc As String = dr.Try("EE Endereco Emprego")
                Dim codPostTrabEncEduc As String = dr.Try("EE Código Postal Emprego")
                Dim localidadeTrabEncEduc As String = dr.Try("EE Localidade Postal Emprego")

                Dim nomeAluno As String = dr.Try("A Nome Completo")
                Dim tipoDocIdentAluno As String = dr.Try("A Tipo Documento Identificação")
                Dim numeroDocIdentAluno As String = dr.Try("A Nº Documento de Identificação")
                Dim dataNascAluno As String = dr.Try("A Data Nascimento Aluno")
                ' The electronic Social Security check takes priority; only when it is blank does
                ' the declared family-allowance tier take its place.
                Dim escalaoSocial As String = dr.Try("A Consulta eletrónica SS").Trim()
                Dim escalaoAbonoFamilia As String = dr.Try("A Escalão Abono Família").Trim()
                If String.IsNullOrEmpty(escalaoSocial) Then
                    escalaoSocial = escalaoAbonoFamilia
                End If
                Dim paisMenoresEstudantes As String = dr.Try("A Pais Menores Estudantes")
                Dim neDeclarado As String = dr.Try("A Necessidades Específicas")
                Dim peiDeclarado As String = dr.Try("A PEI")

                '#region "Parse escolas candidaturadas"
                Dim codEscola1 As Integer = 0
                Dim nomeEscola1 As String = dr.Try("P1 Nome Escola")
                Dim temIrmaos1 As String = dr.Try("P1 Tem Irmãos na escola")
                Dim infoIrmao1 As String = dr.Try("P1 Dados irmãos na escola")
                Dim modalidadeEnsino1 As String = dr.Try("P1 Modalidade de Ensino")
                Dim tipoCurso1 As String = dr.Try("P1 Tipo Curso / Ciclo")
                Dim curso1 As String = dr.Try("P1 Curso")
                Dim anoTipoGrau1 As String = dr.Try("P1 Ano / Tipo")
                Dim regimeEnsino1 As String = dr.Try("P1 Regime Ensino")
                Dim nivelEnsino1 As String = ""
                Dim aceitaOpcao1 As String = dr.Try("P1 Aceita Outras Disciplinas Opcao")

                ' Joins the option subject and the two language choices, skipping empty ones. For
                ' example, "X", "" and "Y" give "X, Y", which becomes part of the preference and
                ' so part of its hash.
                Dim dep1 As List(Of String) = New List(Of String)({dr.Try("P1 Disciplinas de Opção"), dr.Try("P1 Língua Estrangeira"), dr.Try("P1 Língua Estrangeira alternativa")})
                dep1.RemoveAll(Function(x) String.IsNullOrEmpty(x))
                Dim disciplinasOpcao1 As String = String.Join(", ", dep1)


                Dim codEscola2 As Integer = 0
                Dim nomeEscola2 As String = dr.Try("P2 Nome Escola")
                Dim temIrmaos2 As String = dr.Try("P2 Tem Irmãos na escola")
                Dim infoIrmao2 As String = dr.Try("P2 Dados irmãos na escola")
                Dim modalidadeEnsino2 As String = dr.Try("P2 Modalidade de Ensino")
                Dim tipoCurso2 As String = dr.Try("P2 Tipo Curso / Ciclo")
                Dim curso2 As String = dr.Try("P2 Curso")
                Dim anoTipoGrau2 As String = dr.Try("P2 Ano / Tipo")
                Dim regimeEnsino2 As String = dr.Try("P2 Regime Ensino")
                Dim nivelEnsino2 As String = ""
                Dim aceitaOpcao2 As String = dr.Try("P2 Aceita Outras Disciplinas Opcao")
                Dim dep2 As List(Of String) = New List(Of String)({dr.Try("P2 Disciplinas de Opção"), dr.Try("P2 Língua Estrangeira"), dr.Try("P2 Língua Estrangeira alternativa")})
                dep2.RemoveAll(Function(x) String.IsNullOrEmpty(x))
                Dim disciplinasOpcao2 As String = String.Join(", ", dep2)


                Dim codEscola3 As Integer = 0
                Dim nomeEscola3 As String = dr.Try("P3 Nome Escola")
                Dim temIrmaos3 As String = dr.Try("P3 Tem Irmãos na escola")
                Dim infoIrmao3 As String = dr.Try("P3 Dados irmãos na escola")
                Dim modalidadeEnsino3 As String = dr.Try("P3 Modalidade de Ensino")
                Dim tipoCurso3 As String = dr.Try("P3 Tipo Curso / Ciclo")
                Dim curso3 As String = dr.Try("P3 Curso")
                Dim anoTipoGrau3 As String = dr.Try("P3 Ano / Tipo")
                Dim regimeEnsino3 As String = dr.Try("P3 Regime Ensino")
                Dim nivelEnsino3 As String = ""
                Dim aceitaOpcao3 As String = dr.Try("P3 Aceita Outras Disciplinas Opcao")
                Dim dep3 As List(Of String) = New List(Of String)({dr.Try("P3 Disciplinas de Opção"), dr.Try("P3 Língua Estrangeira"), dr.Try("P3 Língua Estrangeira alternativa")})
                dep3.RemoveAll(Function(x) String.IsNullOrEmpty(x))
                Dim disciplinasOpcao3 As String = String.Join(", ", dep3)


                Dim codEscola4 As Integer = 0
                Dim nomeEscola4 As String = dr.Try("P4  Nome Escola")
                Dim temIrmaos4 As String = dr.Try("P4 Tem Irmãos na escola")
                Dim infoIrmao4 As String = dr.Try("P4 Dados irmãos na escola")
                Dim modalidadeEnsino4 As String = dr.Try("P4  Modalidade de Ensino")
                Dim tipoCurso4 As String = dr.Try("P4 Tipo Curso / Ciclo")
                Dim curso4 As String = dr.Try("P4 Curso")
                Dim anoTipoGrau4 As String = dr.Try("P4 Ano / Tipo")
                Dim regimeEnsino4 As String = dr.Try("P4 Regime Ensino")
                Dim nivelEnsino4 As String = ""
                Dim aceitaOpcao4 As String = dr.Try("P4 Aceita Outras Disciplinas Opcao")
                Dim dep4 As List(Of String) = New List(Of String)({dr.Try("P4 Disciplinas de Opção"), dr.Try("P4 Língua Estrangeira"), dr.Try("P4 Língua Estrangeira alternativa")})
                dep4.RemoveAll(Function(x) String.IsNullOrEmpty(x))
                Dim disciplinasOpcao4 As String = String.Join(", ", dep4)

                Dim codEscola5 As Integer = 0
                Dim nomeEscola5 As String = dr.Try("P5 Nome Escola")
                Dim temIrmaos5 As String = dr.Try("P5 Tem Irmãos na escola")
                Dim infoIrmao5 As String = dr.Try("P5 Dados irmãos na escola")
                Dim modalidadeEnsino5 As String = dr.Try("P5 Modalidade de Ensino")
                Dim tipoCurso5 As String = dr.Try("P5 Tipo Curso / Ciclo")
                Dim curso5 As String = dr.Try("P5 Curso")
                Dim anoTipoGrau5 As String = dr.Try("P5 Ano / Tipo")
                Dim regimeEnsino5 As String = dr.Try("P5 Regime Ensino")
                Dim nivelEnsino5 As String = ""
                Dim aceitaOpcao5 As String = dr.Try("P5 Aceita Outras Disciplinas Opcao")
                Dim dep5 As List(Of String) = New List(Of String)({dr.Try("P5 Disciplinas de Opção"), dr.Try("P5 Língua Estrangeira"), dr.Try("P5 Língua Estrangeira alternativa")})
                dep5.RemoveAll(Function(x) String.IsNullOrEmpty(x))
                Dim disciplinasOpcao5 As String = String.Join(", ", dep5)


                ' The school codes are read as integers with a default of 0. If one conversion
                ' throws, the catch leaves that code and every code read after it at 0, while the
                ' codes already read keep their values.
                Try
                    codEscola1 = dr.Try("P1 Cod Escola", 0)
                    codEscola2 = dr.Try("P2 Cod Escola", 0)
                    codEscola3 = dr.Try("P3 Cod Escola", 0)
                    codEscola4 = dr.Try("P4  Cod Escola", 0)
                    codEscola5 = dr.Try("P5 Cod Escola", 0)

                Catch ex As Exception

                End Try

                '#end-region

                Dim escolasCandidaturadas As New List(Of Escola)
                ' A preference exists only when its school name is filled; a code without a name
                ' is ignored. Ordem records the preference position (1 to 5) and is the key for
                ' both the per-line hash and the line lookup.
                If Not String.IsNullOrEmpty(nomeEscola1) Then
                    schoolsToRefreshCache.Add(New School() With {
                     .codigo = codEscola1,
                     .nome = nomeEscola1
                    })
                    Dim escola1 As New Escola With {
                        .Ordem = 1,
                        .CodigoEscolaGEPE = EnsinoBasico.Utils.CInteger(codEscola1),
                        .NomeEscola = nomeEscola1,
                        .TemIrmaos = If(temIrmaos1 = "Sim", True, False),
                        .InfoIrmao = infoIrmao1,
                        .ModalidadeEnsino = modalidadeEnsino1,
                        .TipoCurso = tipoCurso1,
                        .Curso = curso1,
                        .AnoTipoGrau = anoTipoGrau1,
                        .RegimeEnsino = regimeEnsino1,
                        .DisciplinasOpcao = disciplinasOpcao1,
                        .NivelEnsino = nivelEnsino1,
                        .AceitaOpcoes = If(aceitaOpcao1 = "Sim", True, False)
                        }

                    ' For professional courses the sheet gives the course year as 1, 2 or 3. This
                    ' maps it onto the secondary years 10, 11 and 12, so that adding 4 further
                    ' down yields 14, 15 and 16. Only the Escola object is changed; anoTipoGrau1
                    ' keeps the raw value.
                    If modalidadeEnsino1.IsIn({"Cursos Profissionais", "CP"}) Then
                        If anoTipoGrau1 = "1" Then escola1.AnoTipoGrau = "10"
                        If anoTipoGrau1 = "2" Then escola1.AnoTipoGrau = "11"
                        If anoTipoGrau1 = "3" Then escola1.AnoTipoGrau = "12"
                    End If
                    escolasCandidaturadas.Add(escola1)
                End If


                ' Same parsing as preference 1, with Ordem 2.
                If Not String.IsNullOrEmpty(nomeEscola2) Then
                    schoolsToRefreshCache.Add(New School() With {
                        .codigo = codEscola2,
                        .nome = nomeEscola2
                    })

                    Dim escola2 As New Escola With {
                        .Ordem = 2,
                        .CodigoEscolaGEPE = EnsinoBasico.Utils.CInteger(codEscola2),
                        .NomeEscola = nomeEscola2,
                        .TemIrmaos = If(temIrmaos2 = "Sim", True, False),
                        .InfoIrmao = infoIrmao2,
                        .ModalidadeEnsino = modalidadeEnsino2,
                        .TipoCurso = tipoCurso2,
                        .Curso = curso2,
                        .AnoTipoGrau = anoTipoGrau2,
                        .RegimeEnsino = regimeEnsino2,
                        .DisciplinasOpcao = disciplinasOpcao2,
                        .NivelEnsino = nivelEnsino2,
                        .AceitaOpcoes = If(aceitaOpcao2 = "Sim", True, False)
                       }

                    If modalidadeEnsino2.IsIn({"Cursos Profissionais", "CP"}) Then
                        If anoTipoGrau2 = "1" Then escola2.AnoTipoGrau = "10"
                        If anoTipoGrau2 = "2" Then escola2.AnoTipoGrau = "11"
                        If anoTipoGrau2 = "3" Then escola2.AnoTipoGrau = "12"
                    End If
                    escolasCandidaturadas.Add(escola2)
                End If


                ' Same parsing as preference 1, with Ordem 3.
                If Not String.IsNullOrEmpty(nomeEscola3) Then
                    schoolsToRefreshCache.Add(New School() With {
                    .codigo = codEscola3,
                    .nome = nomeEscola3
                    })

                    Dim escola3 As New Escola With {
                        .Ordem = 3,
                        .CodigoEscolaGEPE = EnsinoBasico.Utils.CInteger(codEscola3),
                        .NomeEscola = nomeEscola3,
                        .TemIrmaos = If(temIrmaos3 = "Sim", True, False),
                        .InfoIrmao = infoIrmao3,
                        .ModalidadeEnsino = modalidadeEnsino3,
                        .TipoCurso = tipoCurso3,
                        .Curso = curso3,
                        .AnoTipoGrau = anoTipoGrau3,
                        .RegimeEnsino = regimeEnsino3,
                        .DisciplinasOpcao = disciplinasOpcao3,
                        .NivelEnsino = nivelEnsino3,
                        .AceitaOpcoes = If(aceitaOpcao3 = "Sim", True, False)
                        }

                    If modalidadeEnsino3.IsIn({"Cursos Profissionais", "CP"}) Then
                        If anoTipoGrau3 = "1" Then escola3.AnoTipoGrau = "10"
                        If anoTipoGrau3 = "2" Then escola3.AnoTipoGrau = "11"
                        If anoTipoGrau3 = "3" Then escola3.AnoTipoGrau = "12"

                    End If
                    escolasCandidaturadas.Add(escola3)
                End If


                ' Same parsing as preference 1, with Ordem 4; the name is read from the
                ' double-spaced "P4  Nome Escola" header.
                If Not String.IsNullOrEmpty(nomeEscola4) Then
                    schoolsToRefreshCache.Add(New School() With {
                                .codigo = codEscola4,
                                .nome = nomeEscola4
                    })

                    Dim escola4 As New Escola With {
                        .Ordem = 4,
                        .CodigoEscolaGEPE = EnsinoBasico.Utils.CInteger(codEscola4),
                        .NomeEscola = nomeEscola4,
                        .TemIrmaos = If(temIrmaos4 = "Sim", True, False),
                        .InfoIrmao = infoIrmao4,
                        .ModalidadeEnsino = modalidadeEnsino4,
                        .TipoCurso = tipoCurso4,
                        .Curso = curso4,
                        .AnoTipoGrau = anoTipoGrau4,
                        .RegimeEnsino = regimeEnsino4,
                        .DisciplinasOpcao = disciplinasOpcao4,
                        .NivelEnsino = nivelEnsino4,
                        .AceitaOpcoes = If(aceitaOpcao4 = "Sim", True, False)
                    }

                    If modalidadeEnsino4.IsIn({"Cursos Profissionais", "CP"}) Then
                        If anoTipoGrau4 = "1" Then escola4.AnoTipoGrau = "10"
                        If anoTipoGrau4 = "2" Then escola4.AnoTipoGrau = "11"
                        If anoTipoGrau4 = "3" Then escola4.AnoTipoGrau = "12"
                    End If
                    escolasCandidaturadas.Add(escola4)

                End If


                ' Same parsing as preference 1, with Ordem 5.
                If Not String.IsNullOrEmpty(nomeEscola5) Then
                    schoolsToRefreshCache.Add(New School() With {
                                .codigo = codEscola5,
                                .nome = nomeEscola5
                    })

                    Dim escola5 As New Escola With {
                        .Ordem = 5,
                        .CodigoEscolaGEPE = EnsinoBasico.Utils.CInteger(codEscola5),
                        .NomeEscola = nomeEscola5,
                        .TemIrmaos = If(temIrmaos5 = "Sim", True, False),
                        .InfoIrmao = infoIrmao5,
                        .ModalidadeEnsino = modalidadeEnsino5,
                        .TipoCurso = tipoCurso5,
                        .Curso = curso5,
                        .AnoTipoGrau = anoTipoGrau5,
                        .RegimeEnsino = regimeEnsino5,
                        .DisciplinasOpcao = disciplinasOpcao5,
                        .NivelEnsino = nivelEnsino5,
                        .AceitaOpcoes = If(aceitaOpcao5 = "Sim", True, False)
                    }

                    If modalidadeEnsino5.IsIn({"Cursos Profissionais", "CP"}) Then
                        If anoTipoGrau5 = "1" Then escola5.AnoTipoGrau = "10"
                        If anoTipoGrau5 = "2" Then escola5.AnoTipoGrau = "11"
                        If anoTipoGrau5 = "3" Then escola5.AnoTipoGrau = "12"
                    End If
                    escolasCandidaturadas.Add(escola5)

                End If

                ' A row without any named school produces no candidature and no abono update.
                If escolasCandidaturadas.Any() Then

                    ' The header hash covers only these seventeen fields in this order. The
                    ' document type, the school code and the UO columns are not part of it, so a
                    ' change in those alone does not by itself trigger a re-import. Reordering
                    ' this list changes every hash and makes every stored application look
                    ' changed.
                    Dim row As String = {idMatricula,
                        tardia,
                        tipoParentesco,
                        nomeEncarregadoEducacao,
                        moradaResidenciaEncEduc,
                        codPostResEncEduc,
                        localidadeResidenciaEncEduc,
                        moradaTrabalhoEncEduc,
                        codPostTrabEncEduc,
                        localidadeTrabEncEduc,
                        nomeAluno,
                        numeroDocIdentAluno,
                        dataNascAluno,
                        escalaoSocial,
                        paisMenoresEstudantes,
                        neDeclarado, peiDeclarado}.ToList().ToCsv()
                    Dim hash As String = ""
                    Using hasher As MD5 = MD5.Create()
                        ' MD5 gives 16 bytes, exactly the size of a Guid, so the hash is stored as
                        ' a Guid string. Encoding.Default depends on the runtime and machine, so
                        ' stored hashes only compare equal when the same encoding produced them.
                        hash = New Guid(hasher.ComputeHash(Encoding.[Default].GetBytes(row))).ToString()
                    End Using

                    Dim hashPorEscola As New Dictionary(Of Integer, String)
                    ' Each preference gets its own hash, MD5 of the header hash concatenated with
                    ' the preference's JSON. A change to the header therefore changes every line
                    ' hash as well.
                    For Each escolaCand As Escola In escolasCandidaturadas
                        If idAnoAImportar.IsIn(1, 5) Then
                            Dim escolax As Escola = escolaCand.DeepClone()
                            escolax.CodigoEscolaGEPE = 0 ' neste caso o codigo da escola nao pode entrar no hash se nao os alunos seriam sempre reclassificados
                            Using hasher As MD5 = MD5.Create()
                                hashPorEscola(escolaCand.Ordem) = New Guid(hasher.ComputeHash(Encoding.[Default].GetBytes(hash & escolax.ToJson()))).ToString()
                            End Using
                        Else
                            Using hasher As MD5 = MD5.Create()
                                hashPorEscola(escolaCand.Ordem) = New Guid(hasher.ComputeHash(Encoding.[Default].GetBytes(hash & escolaCand.ToJson()))).ToString()
                            End Using
                        End If
                    Next

                    ' Linear search of the stored hashes; m stays Nothing for a process number the
                    ' service has never stored.
                    Dim m As CentralCandidaturasService.MatriculaHash = indexedCandidatura.FirstOrDefault(Function(x) x.IdMatricula = idMatricula)

                    ' Unchanged application (same header hash) with a social tier: only the
                    ' allowance is updated, with a tier ending in "A" sent as 1 and one ending in
                    ' "B" as 2. Any other ending sends nothing.
                    If m IsNot Nothing AndAlso m.Hash = hash AndAlso Not String.IsNullOrEmpty(escalaoSocial) Then
                        Dim escalao As Integer = 0
                        If escalaoSocial.EndsWith("A") Then escalao = 1
                        If escalaoSocial.EndsWith("B") Then escalao = 2
                        If escalao > 0 Then CandidaturasController.UpdateAbono(idMatricula, escalao)
                    End If

                    ' Rebuilds when there is no stored entry, the header hash differs, or the
                    ' stored lines differ from the computed per-preference hashes in count or in
                    ' value. For example, two stored lines against three computed preferences
                    ' fails the count check and triggers a rebuild, even if both stored hashes
                    ' match.
                    If m Is Nothing OrElse m.Hash <> hash OrElse Not (m.HashLinhas.All(Function(x) x.Hash = hashPorEscola.Try(x.Ordem, "")) AndAlso m.HashLinhas.Count = hashPorEscola.Count) Then
                        Dim candidatura As New CandidaturaCab()
                        candidatura.CodigoAgrupamentoMISIEnvio = codAgrupamento
                        candidatura.CandidaturaHash = hash
                        candidatura.CandidaturaTardia = tardia = "Sim"

                        ' Previous-year data is matched by the raw document number from the sheet,
                        ' exactly as it was passed to GetMatriculaInfoIfExists.
                        Dim d As DadosMatriculaInovarAlunos = listDadosMatriculaAnoAnterior.FirstOrDefault(Function(x) x.outroDocIdent = numeroDocIdentAluno)
                        ' When the same process number appears again in the sheet, the candidature
                        ' built for the earlier row is reused, so preferences are merged into it
                        ' by order. The three assignments above then only apply to a first
                        ' occurrence.
                        If candidaturasDict.ContainsKey(idMatricula) Then
                            candidatura = candidaturasDict(idMatricula)
                        End If

                        ' Data from a previous enrolment (process, student key, repetition, last
                        ' school and grouping, allowance tier) is copied first; the block further
                        ' down overwrites school, grouping and tier when no process was found.
                        If d IsNot Nothing Then
                            candidatura.Processo = d.processo
                            candidatura.PkAluno = d.pkAluno
                            candidatura.Repetente = d.reprovado
                            candidatura.CodigoAgrupamentoAnoAnterior = d.codigoAgrupamentoAnterior
                            candidatura.CodigoEscolaAnoAnterior = d.codigoEscolaAnterior
                            candidatura.EscalaoAbonoFamilia = d.abonoFamilia
                        End If

                        candidatura.NomeAluno = nomeAluno

                        candidatura.CodigoMunicipio = municipio
                        ' The document type is compared upper-cased and without accents, and its
                        ' two-letter prefix is written before the number; any unlisted type gets
                        ' "OD ". For example, "cartao de cidadao" becomes "CC " followed by the
                        ' number.
                        Select Case StringExt.StripAccents(tipoDocIdentAluno.ToUpper)
                            Case StringExt.StripAccents("Cartão de Cidadão".ToUpper)
                                candidatura.NumeroDeIdentificacao = "CC " & numeroDocIdentAluno
                            Case StringExt.StripAccents("Bilhete de Identidade".ToUpper)
                                candidatura.NumeroDeIdentificacao = "BI " & numeroDocIdentAluno
                            Case StringExt.StripAccents("Passaporte".ToUpper)
                                candidatura.NumeroDeIdentificacao = "PA " & numeroDocIdentAluno
                            Case StringExt.StripAccents("Autorização de Residência".ToUpper)
                                candidatura.NumeroDeIdentificacao = "AR " & numeroDocIdentAluno
                            Case StringExt.StripAccents("Documento de Identificação Cívil".ToUpper)
                                candidatura.NumeroDeIdentificacao = "DI " & numeroDocIdentAluno
                            Case Else
                                candidatura.NumeroDeIdentificacao = "OD " & numeroDocIdentAluno
                        End Select

                        ' CDate parses with the current culture and throws on text it cannot read,
                        ' which aborts the whole import rather than just this row.
                        candidatura.DataNascimento = CDate(dataNascAluno)
                        ' Special needs count as declared when either the needs column or the PEI
                        ' column is "Sim".
                        candidatura.NEEDeclarado = If(neDeclarado = "Sim" OrElse peiDeclarado = "Sim", True, False)
                        candidatura.NomeEncEduc = nomeEncarregadoEducacao
                        candidatura.MoaradaResidenciaEncEduc = moradaResidenciaEncEduc
                        candidatura.CodigoPostalResidenciaEncEduc = codPostResEncEduc
                        candidatura.LocalidadeResidenciaEncEduc = localidadeResidenciaEncEduc
                        candidatura.MoaradaTrabalhoEncEduc = moradaTrabalhoEncEduc
                        candidatura.CodigoPostalTrabalhoEncEduc = codPostTrabEncEduc
                        candidatura.LocalidadeTrabalhoEncEduc = localidadeTrabEncEduc
                        ' Codes: 0 for any other relationship, 1 for "Pai", 2 for "Mãe"; the text
                        ' must match exactly, accents included.
                        candidatura.ParentescoEncEduc = 0
                        If tipoParentesco = "Pai" Then candidatura.ParentescoEncEduc = 1
                        If tipoParentesco = "Mãe" Then candidatura.ParentescoEncEduc = 2

                        If Not tipoParentesco.IsIn({"Pai", "Mãe"}) Then
                            ' Se nao for mae nem pai, comparar a morada entre o aluno e o rep. legal, 
                            ' caso sejam diferentes ou null marcar o rep. legal como delegado.
                            Dim addrRep As String = candidatura.MoaradaResidenciaEncEduc.Trim().Replace(" ", "")
                            Dim addrAlu As String = If(candidatura.MoaradaAluno, "").Trim().Replace(" ", "")
                            ' Spaces are removed from both addresses before comparing; the value
                            ' from TextSimilarity.LevenshteinDistance is then compared with 0.75,
                            ' and any value below it flags the guardian as a non-resident
                            ' delegate.
                            Dim similarity As Double = TextSimilarity.LevenshteinDistance(addrRep, addrAlu)
                            candidatura.EncarregadoDelegadoNaoResidente = similarity < 0.75
                        End If

                        '#region "Sem matrícula no ano anterior, usar os dados da escola e do escalão indicados no ficheiro"
                        If d Is Nothing OrElse d.processo = 0 Then
                            ' The sheet's current school and UO columns become the previous school
                            ' and grouping, converted with CInteger.
                            candidatura.CodigoAgrupamentoAnoAnterior = EnsinoBasico.Utils.CInteger(UOAnoAtual)
                            candidatura.CodigoEscolaAnoAnterior = EnsinoBasico.Utils.CInteger(codEscolaAnoAtual)
                            ' The checks run in order and a later match overwrites an earlier one,
                            ' so the last matching rule wins. For example, "1B" first sets 1
                            ' because it starts with "1", then 2 because it ends with "B"; a bare
                            ' "A" sets 1.
                            If escalaoSocial.EndsWith("1") Or escalaoSocial.StartsWith("1") Then candidatura.EscalaoAbonoFamilia = 1
                            If escalaoSocial.EndsWith("2") Or escalaoSocial.StartsWith("2") Then candidatura.EscalaoAbonoFamilia = 2
                            If escalaoSocial.EndsWith("3") Or escalaoSocial.StartsWith("3") Then candidatura.EscalaoAbonoFamilia = 3
                            If escalaoSocial.EndsWith("4") Or escalaoSocial.StartsWith("4") Then candidatura.EscalaoAbonoFamilia = 4
                            If escalaoSocial.EndsWith("5") Or escalaoSocial.StartsWith("5") Then candidatura.EscalaoAbonoFamilia = 5
                            If escalaoSocial.EndsWith("6") Or escalaoSocial.StartsWith("6") Then candidatura.EscalaoAbonoFamilia = 6
                            If escalaoSocial.EndsWith("A") Or escalaoSocial.StartsWith("A") Then candidatura.EscalaoAbonoFamilia = 1
                            If escalaoSocial.EndsWith("B") Or escalaoSocial.StartsWith("B") Then candidatura.EscalaoAbonoFamilia = 2
                        End If

                        '#end-region

                        If paisMenoresEstudantes = "Sim" Then
                            candidatura.PaisEstudantesMenores = True
                        End If
                        ' These mark the candidature as a portal import for the central school
                        ' year and keep the portal process number so that later imports and
                        ' deletions find it.
                        candidatura.ImportadaDoPortal = True
                        candidatura.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
                        candidatura.IdMatriculaDoPortal = idMatricula

                        Dim disciplinasDeOpcaoSupostadas As New List(Of String)
                        For Each e As Escola In escolasCandidaturadas
                            ' An existing line with the same preference order is reused only when
                            ' the candidature came from an earlier row of the same process number;
                            ' otherwise a new line is created and added at the end of the loop.
                            Dim linha As CandidaturaLinha = candidatura.LinhasCandidatura.FirstOrDefault(Function(x) x.OrdemPreferencia = e.Ordem)
                            Dim nova As Boolean = False
                            If linha Is Nothing Then
                                linha = New CandidaturaLinha()
                                nova = True
                            End If


                            Dim anotipo As Integer = 0
                            ' Derives the curricular-year code: "7º Ano" becomes 7 + 4 = 11, and a
                            ' professional "1" mapped to "10" becomes 14. An empty year means
                            ' pre-school, 1. Text that does not parse and is not empty leaves 0.
                            If Integer.TryParse(e.AnoTipoGrau.Replace("º Ano", ""), anotipo) Then
                                anotipo += 4
                            End If
                            If e.AnoTipoGrau = "" Then
                                anotipo = 1
                            End If

                            ' Written before the year filter, so a reused line keeps the new year
                            ' even when the filter then skips it.
                            linha.AnoCurricular = anotipo

                            '#region "Seleção de ano a mergir"
                            If idAnoAImportar.IsIn(1, 5) Then
                                If Not linha.AnoCurricular.IsIn(1, 5) Then Continue For
                            Else
                                If Not linha.AnoCurricular = idAnoAImportar Then Continue For
                            End If

                            '#end-region


                            linha.Hash = hashPorEscola(e.Ordem)
                            linha.NumeroDeIdentificacao = candidatura.NumeroDeIdentificacao
                            linha.TemIrmaosNaEscola = e.TemIrmaos
                            linha.NomeEscola = e.NomeEscola
                            linha.CodigoEscola = e.CodigoEscolaGEPE
                            linha.CodigoAgrupamento = 0
                            linha.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
                            linha.Validada = False
                            linha.OrdemPreferencia = e.Ordem
                            linha.DisciplinasDeOpcaoSuportadas = e.AceitaOpcoes
                            ' Looks the school up in the public list by code, then by accent- and
                            ' case-insensitive name. When neither matches, a new Escolas_Misi is
                            ' used only so that its IsNew flag selects the private-school branch.
                            Dim escolaEmMisi As Escolas_Misi = escolasPublicas.Find(Function(x) x.Cod_Escola = linha.CodigoEscola)
                            ' Caso não se encontre pela misi, procurar pelo nome da escola 
                            If escolaEmMisi Is Nothing Then
                                escolaEmMisi = escolasPublicas.Find(Function(x) StringExt.StripAccents(x.Nome.ToLower) = StringExt.StripAccents(linha.NomeEscola.ToLower))
                                If escolaEmMisi Is Nothing Then
                                    escolaEmMisi = New Escolas_Misi()
                                End If
                            End If
                            Dim codigoMunicipioDoAgrupamento As Integer
                            If Not escolaEmMisi.IsNew Then
                                ' An Agrup_Id of 0 means the school has no grouping above it, so
                                ' the school's own code is used as the grouping code.
                                Dim codAgrupamentoDaEscola As Integer = If(escolaEmMisi.Agrup_Id = 0, escolaEmMisi.Cod_Escola, escolaEmMisi.Agrup_Id)
                                linha.CodigoAgrupamento = codAgrupamentoDaEscola
                                linha.CodigoEscola = escolaEmMisi.Cod_Escola
                            Else
                                ' Private schools are looked up by name only; a found private
                                ' school supplies both the grouping and the school code, parsed
                                ' from its Codigo text.
                                Dim escolaPrivadaEmMisi As EscolasPrivado_Misi = escolasPrivadas.Find(Function(x) StringExt.StripAccents(x.Designacao.ToLower) = StringExt.StripAccents(linha.NomeEscola.ToLower))
                                If escolaPrivadaEmMisi Is Nothing Then
                                    escolaPrivadaEmMisi = New EscolasPrivado_Misi()
                                End If

                                If Not escolaPrivadaEmMisi.IsNew Then
                                    Dim codEscolaAg As Integer = 0
                                    Integer.TryParse(escolaPrivadaEmMisi.Codigo, codEscolaAg)
                                    linha.CodigoAgrupamento = codEscolaAg
                                    linha.CodigoEscola = EnsinoBasico.Utils.CInteger(escolaPrivadaEmMisi.Codigo)
                                Else
                                    linha.CodigoAgrupamento = 0
                                    linha.CodigoEscola = linha.CodigoEscola
                                End If
                            End If

                            ' The municipality comes from the grouping first. When that gives 0,
                            ' it falls back to the RetornaMunicipio table, taking column 1 (the
                            ' computed C column) of the first row whose Cod_escola equals the
                            ' line's school code. Text that does not parse leaves 0.
                            codigoMunicipioDoAgrupamento = Listas.DevolveCodigoMunicipioDoAgrupamento(linha.CodigoAgrupamento)
                            If codigoMunicipioDoAgrupamento = 0 Then
                                Dim res As DataRow() = dtMunicipios.Select("Cod_escola=" & linha.CodigoEscola)
                                If res.Length > 0 Then
                                    Integer.TryParse(res(0)(1).ToString(), codigoMunicipioDoAgrupamento)
                                End If
                            End If
                            linha.CodigoMunicipio = codigoMunicipioDoAgrupamento

                            ' The joined option subjects become a single list element, with the
                            ' "LE I - ", "LE II - " and "LE III - " prefixes removed wherever they
                            ' occur.
                            linha.DisciplinasDesejadas = {e.DisciplinasOpcao.Replace("LE I - ", "").Replace("LE II - ", "").Replace("LE III - ", "")}.ToList
                            ' Outside secondary years 14 to 16 the course is simply the first
                            ' course listed for the curricular year. Secondary lines resolve the
                            ' course by name through GetCurso, using the type column when the
                            ' course column is empty.
                            If Not linha.AnoCurricular.IsIn(14, 15, 16) Then
                                Dim c As Tuple(Of Integer, String) = Listas.CursosPorAno(linha.AnoCurricular)(0)
                                linha.CodigoCurso = c.Item1
                                linha.NomeCurso = c.Item2
                            Else
                                Dim nome As String = If(String.IsNullOrEmpty(e.Curso), e.TipoCurso, e.Curso)
                                Dim c As Tuple(Of Integer, String, Boolean) = GetCurso(nome)
                                linha.NomeCurso = c.Item2
                                linha.CodigoCurso = c.Item1
                                linha.CursoProfissional = c.Item3
                            End If

                            If nova Then
                                candidatura.LinhasCandidatura.Add(linha)
                            End If
                        Next

                        ' A candidature whose preferences were all filtered out by the year check
                        ' is not stored, so a row of another year leaves no trace in the result.
                        If candidatura.LinhasCandidatura.Any() Then
                            candidaturasDict.Item(idMatricula) = candidatura
                        End If
                    End If
                End If
            End If
        Next

        If logRemovedLines.Count > 0 Then
            logRemovedLines.Add("")
            logRemovedLines.Add("Candidaturas que foram atualizadas.")
            logRemovedLines.AddRange(logRemovedLines)
        End If

        ' One candidature per process number, in the dictionary's enumeration order.
        Return candidaturasDict.Values.ToList()
    End Function

    ''' <summary>
    ''' Resolves a course name to a catalogue entry: catalogue names containing the search text
    ''' (case-insensitive) are candidates. A candidate is accepted only if, after removing "Ensino
    ''' Secundário, ", it has the same number of words and the same letters. For example, "artes
    ''' visuais" matches "Ensino Secundário, Artes Visuais".
    ''' </summary>
    Private Function GetCurso(nomeCurso As String) As Tuple(Of Integer, String, Boolean)
        Dim cursos As List(Of Tuple(Of Integer, String)) = Listas.Cursos().
            FindAll(Function(x) x.Item2.ToLower().Contains(nomeCurso.ToLower()))
        If cursos IsNot Nothing Then
            Dim palavrasCursoDePesquisa As String() = nomeCurso.ToLower.Split(New Char() {" "c})
            For Each c As Tuple(Of Integer, String) In cursos
                Dim palavrasCursos As String() = c.Item2.Replace("Ensino Secundário, ", "").ToLower().Split(New Char() {" "c})

                ' Word count and the space-free concatenation must both be equal, so a longer
                ' course name that merely contains the search text is rejected. The first
                ' candidate that passes wins.
                If palavrasCursos.Length = palavrasCursoDePesquisa.Length Then
                    If String.Equals(String.Join("", palavrasCursos), String.Join("", palavrasCursoDePesquisa)) Then
                        ' The third item is True (professional course) for every matched code
                        ' except the eight listed.
                        Return New Tuple(Of Integer, String, Boolean)(c.Item1, c.Item2, Not c.Item1.IsIn(480, 521, 276, 277, 278, 279, 280, 281))
                    End If
                End If
            Next
        End If
        ' No exact match returns code 0, the search text as the name and False, so the line keeps
        ' a readable name without a catalogue code.
        Return New Tuple(Of Integer, String, Boolean)(0, nomeCurso, False)
    End Function

    ''' <summary>
    ''' Returns each school code with column C, which holds Concelho, or the first four characters
    ''' of Freguesia when Concelho is null or empty. LoadCandidaturas reads that value by position
    ''' (index 1), so the column order must stay as it is.
    ''' </summary>
    Private Function RetornaMunicipio() As DataTable
        Dim query As String =
            " select Cod_Escola, " +
            "            case isnull(Concelho, '') " +
            "            when '' then  left(Freguesia, 4) collate database_default else Concelho end C " +
            " from Escolas_MISI  " +
            " left join Agrupamentos_MISI on Cod_Agrupamento = Agrup_ID  " +
            " order by C "
        Return SQL.Q(InovarMais.Core.Shared.BdItem.CentralCandidaturas, query)
    End Function

    ''' <summary>
    ''' For each document number, builds previous-year data: student key and process number from
    ''' identity records, plus repetition, allowance tier and previous school and grouping from the
    ''' student's enrolment in the current central school year. Entries with no process number have
    ''' their student key reset to 0.
    ''' </summary>
    Private Function GetMatriculaInfoIfExists(lDocIdent As List(Of Tuple(Of String, String, Integer, Integer)), escolasPublicas As List(Of Escolas_Misi), escolasPrivadas As List(Of EscolasPrivado_Misi)) As List(Of DadosMatriculaInovarAlunos)
        Dim lNIFeBi As New List(Of NIFeBi)
        For Each t As Tuple(Of String, String, Integer, Integer) In lDocIdent
            lNIFeBi.Add(New NIFeBi() With {
                .BI = t.Item1
                })
        Next

        ' Exact-match results come before 8-character prefix results, so the FirstOrDefault lookup
        ' by BI further down prefers an exact identity match.
        Dim lNIFeBiComId As List(Of NIFeBi) = ImportadorXLSX.TryToLoadIdsAlunos(lNIFeBi)
        Dim idsAlunos As List(Of Integer) = lNIFeBiComId.Select(Function(x) x.IdAluno).Distinct().ToList
        ' With no students found, -1 is added so the generated "in (...)" list is never empty.
        If Not idsAlunos.Any() Then idsAlunos.Add(-1)

        ' Reads each student's enrolment in the current central school year, excluding situation
        ' codes 2 and 3. The left join adds the final evaluation of the enrolment's class when one
        ' exists.
        Dim dtMatriculas As DataTable = SQL.Q(InovarMais.Core.Shared.BdItem.EnsinoBasico, InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_Nivel, Turma.Columns.Fk_Escola, Matricula.Columns.EscalaoAbonoFamilia, Matricula.Columns.EscalaoAse, Matricula.Columns.TransitaExtenso, AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement() & "left join " & InovarDal.DALENSINOBASICO.Tables.AvaliacaoMatriculaTurma & " on " & Turma.Columns.Pk_Turma & " = " & AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName & " and " & AvaliacaoMatriculaTurma.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & " Where " & Turma.Columns.AnoLectivo & " = " & SharedFunctions.GetAnoLetivoCentral().ToString & " And " & Matricula.Columns.Fk_Aluno & " in (" & String.Join(", ", idsAlunos) & ") And " & Matricula.Columns.Fk_SituacaoDaMatricula & " not in (2, 3)")
        Dim escolasAgrups As List(Of EscolasAgrupamento) = (New EscolasAgrupamentoCollection).Load().ToList()

        Dim infoMatricula As New List(Of DadosMatriculaInovarAlunos)

        'para passar a ir buscar também o codigo da escola publica do ano anterior e necessario utilizar o CodigoEscolaMISI do inovarident, pois pode ser pesquisada por misi ou nome.
        For Each row In lDocIdent
            Dim dadosMatAnoAnterior As New DadosMatriculaInovarAlunos()
            dadosMatAnoAnterior.outroDocIdent = row.Item1

            ' Matched by exact equality with the sheet's document number. Prefix results carry
            ' only 8 characters, so they match documents of at most 8 characters: a 10-character
            ' document matches only through the exact query.
            Dim nif_bi As NIFeBi = lNIFeBiComId.FirstOrDefault(Function(x) x.BI = row.Item1)
            If nif_bi IsNot Nothing Then
                dadosMatAnoAnterior.pkAluno = nif_bi.IdAluno
            End If

            If dadosMatAnoAnterior.pkAluno <> 0 Then
                Dim matriculaDataRow As DataRow() = dtMatriculas.Select(Matricula.Columns.Fk_Aluno & " = " & dadosMatAnoAnterior.pkAluno.ToString)
                If matriculaDataRow.Length > 0 Then
                    ' Only the first enrolment row found for the student is used.
                    Dim pkAvalMatricula As Integer = matriculaDataRow.First().Try(AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula, 0)
                    Dim codNivelEns As Integer = matriculaDataRow.First().Try(Matricula.Columns.Fk_Nivel, 0)

                    ' Definir 'Reprovado' com base no nivel de ensino, caso este seja basico ou secundario, alterar a reprovação com base na avaliação final da matricula 'AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatriculaColumn'
                    Dim reprovado As Boolean = False
                    ' Levels 9 to 13 count as failed unless the transition text, upper-cased, is
                    ' "TRANSITA", "APROVADO" or "PROGRIDE". Levels 14 to 16 count as failed unless
                    ' the evaluation id is 1 or 3. Any other level never counts as failed.
                    If codNivelEns.IsBetween(9, 13) Then
                        reprovado = Not (matriculaDataRow.First.Try(Matricula.Columns.TransitaExtenso).ToUpper().IsIn("TRANSITA", "APROVADO", "PROGRIDE"))

                    ElseIf codNivelEns.IsIn(14, 15, 16) Then
                        reprovado = Not pkAvalMatricula.IsIn(1, 3)

                    End If

                    dadosMatAnoAnterior.reprovado = reprovado


                    dadosMatAnoAnterior.matriculadoAnoAnterior = True
                    ' A stored allowance tier of 0 falls back to the social-support tier text,
                    ' where a suffix "A" gives 1 and "B" gives 2; any other text leaves 0.
                    dadosMatAnoAnterior.abonoFamilia = matriculaDataRow.FirstOrDefault().Try(Matricula.Columns.EscalaoAbonoFamilia, 0)
                    If dadosMatAnoAnterior.abonoFamilia = 0 Then
                        Dim escalao As String = matriculaDataRow.FirstOrDefault().Try(Matricula.Columns.EscalaoAse)
                        If escalao.ToUpper.EndsWith("A") Then dadosMatAnoAnterior.abonoFamilia = 1
                        If escalao.ToUpper.EndsWith("B") Then dadosMatAnoAnterior.abonoFamilia = 2
                    End If

                    dadosMatAnoAnterior.processo = nif_bi.Processo

                    ' The class's school id is mapped to the public school through the
                    ' CodigoEscolaMISI of its EscolasAgrupamento record, compared as text with
                    ' Cod_Escola. When no public school matches, the previous school and grouping
                    ' stay 0.
                    Dim codEscolaAnoAnterior As Integer = matriculaDataRow.FirstOrDefault().Try(Turma.Columns.Fk_Escola, 0)
                    Dim escolaAgrupamento As EscolasAgrupamento = escolasAgrups.FirstOrDefault(Function(x) x.Pk_EscolaAgrupamento = codEscolaAnoAnterior)
                    Dim escolaMisi As Escolas_Misi = escolasPublicas.Find(Function(x) x.Cod_Escola.ToString() = escolaAgrupamento.CodigoEscolaMISI)
                    If escolaMisi IsNot Nothing Then
                        dadosMatAnoAnterior.codigoEscolaAnterior = escolaMisi.Cod_Escola
                        dadosMatAnoAnterior.codigoAgrupamentoAnterior = escolaMisi.Agrup_Id
                    End If

                End If
            End If

            ' Without a process number the student counts as unknown: the key is cleared, and
            ' LoadCandidaturas then takes the school and tier from the sheet instead.
            If dadosMatAnoAnterior.processo = 0 Then
                dadosMatAnoAnterior.pkAluno = 0
                ' Runs only when the tuple carries a school name or code. It tries public schools
                ' by code and then by name, then private schools by code and then by name. If none
                ' match, it falls back to the raw grouping and school values from the tuple.
                If Not String.IsNullOrEmpty(row.Item2) OrElse row.Item3 <> 0 Then
                    ' Caso não tenha processo vamos tentar ver se é um portugues e extrair a escola e o agrupamento
                    Dim escolaPublica As Escolas_Misi = escolasPublicas.Find(Function(x) x.Cod_Escola = row.Item3)
                    ' Caso não se encontre pela misi, procurar pelo nome da escola 
                    If escolaPublica Is Nothing Then
                        escolaPublica = escolasPublicas.Find(Function(x) StringExt.StripAccents(x.Nome.ToLower) = StringExt.StripAccents(row.Item2.ToLower))
                        If escolaPublica Is Nothing Then
                            escolaPublica = New Escolas_Misi()
                        End If
                    End If
                    If Not escolaPublica.IsNew Then

                        ' Unlike LoadCandidaturas, which tests for Agrup_Id = 0, this uses the
                        ' school's own code only when Agrup_Id has no value.
                        dadosMatAnoAnterior.codigoAgrupamentoAnterior = If(escolaPublica.Agrup_IdHasValue, escolaPublica.Agrup_Id, escolaPublica.Cod_Escola)
                        dadosMatAnoAnterior.codigoEscolaAnterior = escolaPublica.Cod_Escola
                    Else
                        ' As vezes a Escola pode ser privada 
                        Dim escolaprivado As EscolasPrivado_Misi = escolasPrivadas.Find(Function(x) EnsinoBasico.Utils.CInteger(x.Codigo) = row.Item3)
                        ' Caso não se encontre pela misi, procurar pelo nome da escola 
                        If escolaprivado Is Nothing Then
                            escolaprivado = escolasPrivadas.Find(Function(x) StringExt.StripAccents(x.Designacao.ToLower) = StringExt.StripAccents(row.Item2.ToLower))
                            If escolaprivado Is Nothing Then
                                escolaprivado = New EscolasPrivado_Misi()
                            End If
                        End If
                        If Not escolaprivado.IsNew Then
                            ' Convert.ToInt32 throws on a private-school code that is not numeric,
                            ' which aborts the whole lookup.
                            dadosMatAnoAnterior.codigoAgrupamentoAnterior = Convert.ToInt32(escolaprivado.Codigo)
                            dadosMatAnoAnterior.codigoEscolaAnterior = Convert.ToInt32(escolaprivado.Codigo)
                        Else
                            dadosMatAnoAnterior.codigoAgrupamentoAnterior = row.Item4
                            dadosMatAnoAnterior.codigoEscolaAnterior = row.Item3
                        End If

                    End If
                End If
            End If

            infoMatricula.Add(dadosMatAnoAnterior)
        Next

        Return infoMatricula
    End Function

    ''' <summary>
    ''' Previous-year data for one document number; outroDocIdent is the key LoadCandidaturas
    ''' matches against the sheet's document column.
    ''' </summary>
    Private Class DadosMatriculaInovarAlunos
        Public pkAluno As Integer
        Public processo As Integer
        Public codigoAgrupamentoAnterior As Integer
        Public codigoEscolaAnterior As Integer
        Public abonoFamilia As Integer
        Public outroDocIdent As String
        Public matriculadoAnoAnterior As Boolean
        Public reprovado As Boolean
    End Class

    ''' <summary>
    ''' One identity lookup result: BI carries the document number in and, in results, either the
    ''' full stored number or its first 8 characters.
    ''' </summary>
    Public Class NIFeBi

        Public NIF As Integer
        Public BI As String
        Public IdAluno As Integer
        Public Processo As Integer

        ''' <summary>
        ''' Returns at most the first 8 characters, the form used by the prefix query in
        ''' TryToLoadIdsAlunos.
        ''' </summary>
        Public Function BI8Digitos() As String
            If BI.Length > 8 Then
                Return BI.Substring(0, 8)
            Else
                Return BI
            End If
        End Function
    End Class

    ''' <summary>
    ''' Runs two identity queries and concatenates their results: exact matches on the document
    ''' number, then records whose number starts with the first 8 characters of a searched number. A
    ''' student found by both appears twice, once with the full number and once with the truncated
    ''' one.
    ''' </summary>
    Public Shared Function TryToLoadIdsAlunos(listaNIFeBi As List(Of NIFeBi)) As List(Of NIFeBi)
        Dim result As New List(Of NIFeBi)
        Dim lBi As List(Of String) = listaNIFeBi.Select(Function(x) x.BI).ToList()
        lBi.RemoveAll(Function(x) x.Trim = "")
        ' Blank numbers are removed, and a fixed literal is added when none remain, so the In list
        ' is never empty.
        If Not lBi.Any() Then lBi.Add("SOPARANAOREBENTAR")
        Dim dtBiFound8 As DataTable = InovarDal.DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.OutroDocIdent).
        From(IdentAluno.Schema).Where(IdentAluno.Columns.OutroDocIdent).In(lBi).ExecuteDataSet().Tables(0)
        Dim lBi_8digitos As List(Of String) = listaNIFeBi.Select(Function(x) x.BI8Digitos()).ToList()
        lBi_8digitos.RemoveAll(Function(x) x.Trim = "")
        If Not lBi_8digitos.Any() Then lBi_8digitos.Add("SOPARANAOREBENTAR")

        ' Each prefix becomes a LIKE 'prefix%' condition joined with OR, with single quotes
        ' doubled. The selected column is truncated to 8 characters and aliased as OutroDocIdent.
        ' For example, "ABCDEFGHIJ" searches LIKE 'ABCDEFGH%' and comes back with BI "ABCDEFGH".
        Dim dtBiFound As DataTable = SQL.Q(InovarMais.Core.Shared.BdItem.Ident, InovarDal.DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, "LEFT(" & IdentAluno.Columns.OutroDocIdent & ", 8) OutroDocIdent").From(IdentAluno.Schema).BuildSqlStatement() &
             " Where " & String.Join(" or ", lBi_8digitos.Select(Function(x) IdentAluno.Columns.OutroDocIdent & " like '" & x.Replace("'", "''") & "%'")))

        For Each rowAlu As DataRow In dtBiFound8.Rows
            result.Add(New NIFeBi() With {
                .BI = rowAlu.Try(IdentAluno.Columns.OutroDocIdent),
                .IdAluno = rowAlu.Try(IdentAluno.Columns.Pk_IdentAluno, 0),
                .Processo = rowAlu.Try(IdentAluno.Columns.NumeroProcesso, 0)
                })
        Next

        For Each rowAlu As DataRow In dtBiFound.Rows
            result.Add(New NIFeBi() With {
                    .BI = rowAlu.Try("OutroDocIdent"),
                    .IdAluno = rowAlu.Try(IdentAluno.Columns.Pk_IdentAluno, 0),
                    .Processo = rowAlu.Try(IdentAluno.Columns.NumeroProcesso, 0)
                    })
        Next

        Return result
    End Function

    ''' <summary>
    ''' Parsed data of one school preference. Its JSON form goes into the per-line hash, so adding,
    ''' removing or renaming a property changes every line hash and makes every stored application
    ''' look changed on the next import.
    ''' </summary>
    Private Class Escola
        Public Property Ordem As Integer
        Public Property CodigoEscolaGEPE As Integer
        Public Property NomeEscola As String
        Public Property TemIrmaos As Boolean
        Public Property InfoIrmao As String
        Public Property ModalidadeEnsino As String
        Public Property TipoCurso As String
        Public Property Curso As String
        Public Property AnoTipoGrau As String
        Public Property RegimeEnsino As String
        Public Property DisciplinasOpcao As String
        Public Property NivelEnsino As String
        Public Property AceitaOpcoes As Boolean

    End Class
End Class
