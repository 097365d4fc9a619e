Imports InovarSisoDal.CentralCandidaturas
Imports MiniExcelLibs

' ImportadorXLSX.LoadCandidaturas (MenuCM option 1) on portal spreadsheets the test writes with the
' portal's column heads, against the database and the central replacement.
Public Class ImportadorXLSXTests

    ' The school record's agrupamento and municipality (db/02_escola.sql), one of its schools, and the
    ' curricular year imported (9: 5.º ano).
    Private Const Agr = 172261, Mun = 1105, Escola = 990201, Ano5 = 9

    ''' <summary>
    ''' One fixed temporary path serves every import in this class, so two imports at once would
    ''' overwrite each other's spreadsheet; Importa deletes it before writing and again after
    ''' reading.
    ''' </summary>
    Private Shared ReadOnly Caminho As String = IO.Path.Combine(IO.Path.GetTempPath(), "portal-t2.xlsx")

    ''' <summary>
    ''' Clears the central replacement and rebuilds the agrupamento with its one school, deleting
    ''' first so a rerun does not collide with rows left by an earlier test. The importer resolves
    ''' "Escola Básica da Vila" through these rows.
    ''' </summary>
    Private Shared Sub Prepara()
        Central.Limpa()
        Db.Exec("delete from agrupamentos_misi where cod_agrupamento = @v0", Agr)
        Db.Exec("delete from escolas_misi where cod_escola = @v0", Escola)
        ' The concelho is stored as the text '1105', the same municipality the send uses through
        ' Mun.
        Db.Exec("insert into agrupamentos_misi (cod_agrupamento, nome_agrupamento, concelho) values (@v0, 'Agrupamento de Teste', '1105')", Agr)
        Db.Exec("insert into escolas_misi (cod_escola, agrup_id, nome) values (@v0, @v1, 'Escola Básica da Vila')", Escola, Agr)
    End Sub

    ''' <summary>A portal row: process, pupil, document type and number, then more heads and values in pairs.</summary>
    Private Shared Function Linha(processo As String, nome As String, tipoDoc As String, doc As String, ParamArray campos As Object()) As Dictionary(Of String, Object)
        ' Seven base heads go on every row. The birth date is fixed, and the first test reads it
        ' back as 2019-03-04.
        Dim d As New Dictionary(Of String, Object) From {{"PM Nº Processo", processo}, {"A Nome Completo", nome},
            {"A Tipo Documento Identificação", tipoDoc}, {"A Nº Documento de Identificação", doc}, {"A Data Nascimento Aluno", #2019-03-04#},
            {"EE Tipo Relação com o aluno", "Mãe"}, {"EE Nome Completo", "EE " & nome}}
        ' campos must alternate head and value. A later pair overwrites a base head of the same
        ' name, as the P-2 row does when it changes the guardian relation to "Avó".
        For i = 0 To campos.Length - 1 Step 2
            d(campos(i)) = campos(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Writes the rows as the first sheet (every head on every row) and imports it for the year.</summary>
    Private Shared Function Importa(ParamArray linhas As Dictionary(Of String, Object)()) As List(Of CandidaturaCab)
        ' This is the union of heads over all rows in first-seen order, so every written row has
        ' the same columns, and a row without a head gets Nothing, an empty cell, in that column.
        Dim heads = linhas.SelectMany(Function(l) l.Keys).Distinct().ToList()
        ' File.Delete does nothing when the file is missing, so the first import of a run does not
        ' fail here.
        IO.File.Delete(Caminho)
        MiniExcel.SaveAs(Caminho, linhas.Select(Function(l) heads.ToDictionary(Function(h) h, Function(h) If(l.ContainsKey(h), l(h), Nothing))).ToList())
        Try
            ' Ano5 limits the import to 5.º ano preferences. The Finally removes the spreadsheet
            ' even when LoadCandidaturas throws.
            Return New ImportadorXLSX().LoadCandidaturas(Caminho, Ano5)
        Finally
            IO.File.Delete(Caminho)
        End Try
    End Function

    Private Shared Sub Envia(candidaturas As List(Of CandidaturaCab))
        ' EnviaCandidaturasV2 answers one message per application. Each message containing
        ' "sucesso" is mapped to that word and any other is kept whole, so a failed send shows its
        ' own text in the assertion.
        Dim r = CentralCandidaturasService.EnviaCandidaturasV2(Mun, Agr, candidaturas, SharedFunctions.GetAnoLetivoCentral(), "teste", Nothing)
        Assert.Equal(candidaturas.Select(Function(c) "sucesso"), r.Values.Select(Function(m) If(m.Contains("sucesso"), "sucesso", m)))
    End Sub

    <Fact>
    Public Sub LoadCandidaturas_LinhasDoAnoComPrefixoDoDocumentoAnuladasApagadasSemProcessoIgnoradas()
        Prepara()
        ' P-8 and P-9 are sent first so the central already holds them. The spreadsheet then marks
        ' them "Eliminado" and " Anulado ", with spaces, and the last assertion checks that the
        ' central no longer returns hashes for them.
        Envia({"P-8", "P-9"}.Select(Function(id) New CandidaturaCab With {.IdMatriculaDoPortal = id, .ImportadaDoPortal = True, .NomeAluno = id,
            .NumeroDeIdentificacao = "CC " & id, .AnoLetivo = SharedFunctions.GetAnoLetivoCentral(),
            .LinhasCandidatura = {New CandidaturaLinha With {.OrdemPreferencia = 1, .AnoCurricular = Ano5, .CodigoAgrupamento = Agr}}.ToList()}).ToList())

        ' Row P-1 has 5º preferences 1 and 4 and a 6º preference 2. P-2 is a late foreign-document
        ' row at an unknown school. P-3 has only a 6º preference, one row has no process number,
        ' and P-8/P-9 are the cancelled ones.
        Dim lidas = Importa(
            Linha("P-1", "Ana", "CARTAO DE CIDADAO", "11111111",
                  "P1 Cod Escola", Escola.ToString(), "P1 Nome Escola", "Escola Básica da Vila", "P1 Ano / Tipo", "5º Ano",
                  "P2 Nome Escola", "Escola Básica da Vila", "P2 Ano / Tipo", "6º Ano",
                  "P4  Nome Escola", "Escola Basica da vila", "P4 Ano / Tipo", "5º Ano"),
            Linha("P-2", "Bruno", "Documento estrangeiro", "X77", "PM Matrícula fora de prazo", "Sim",
                  "EE Tipo Relação com o aluno", "Avó", "EE Endereço Residência", "Rua do Sol 3",
                  "P1 Nome Escola", "Colégio Desconhecido", "P1 Ano / Tipo", "5º Ano"),
            Linha("P-3", "Carla", "Cartão de Cidadão", "33333333", "P1 Nome Escola", "Escola Básica da Vila", "P1 Ano / Tipo", "6º Ano"),
            Linha("", "Sem Processo", "Cartão de Cidadão", "44444444", "P1 Nome Escola", "Escola Básica da Vila", "P1 Ano / Tipo", "5º Ano"),
            Linha("P-8", "P-8", "Cartão de Cidadão", "P-8", "PM Estado Atual da Matrícula", "Eliminado"),
            Linha("P-9", "P-9", "Cartão de Cidadão", "P-9", "PM Estado Atual da Matrícula", " Anulado "))

        Assert.Equal({"Ana", "Bruno"}, lidas.Select(Function(c) c.NomeAluno).OrderBy(Function(n) n).ToArray())
        Dim ana = lidas.Single(Function(c) c.NomeAluno = "Ana"), bruno = lidas.Single(Function(c) c.NomeAluno = "Bruno")
        ' "CARTAO DE CIDADAO", in capitals and without accents, still yields the "CC" prefix. The
        ' mother as guardian gives relation code 2 and no delegate.
        Assert.Equal({"CC 11111111", "P-1", "False", "2019-03-04", "2 False"}, {ana.NumeroDeIdentificacao, ana.IdMatriculaDoPortal, ana.CandidaturaTardia.ToString(),
                     ana.DataNascimento.ToString("yyyy-MM-dd"), ana.ParentescoEncEduc & " " & ana.EncarregadoDelegadoNaoResidente})
        ' The preference numbers 1 and 4 are kept rather than renumbered after the 6º preference
        ' is dropped. The "P4  Nome Escola" head with two spaces and "Basica da vila" still
        ' resolve to the same school.
        Assert.Equal({"1 9 172261 990201 1105 276", "4 9 172261 990201 1105 276"},
                     ana.LinhasCandidatura.Select(Function(l) String.Join(" ", l.OrdemPreferencia, l.AnoCurricular, l.CodigoAgrupamento, l.CodigoEscola, l.CodigoMunicipio, l.CodigoCurso)).ToArray())
        ' A guardian other than father or mother, living elsewhere than the pupil, is a delegate.
        Assert.Equal({"OD X77", "True", "0 True"}, {bruno.NumeroDeIdentificacao, bruno.CandidaturaTardia.ToString(), bruno.ParentescoEncEduc & " " & bruno.EncarregadoDelegadoNaoResidente})
        ' A school name the lookup does not know keeps its line, with agrupamento 0.
        Assert.Equal(0, bruno.LinhasCandidatura.Single().CodigoAgrupamento)
        Assert.Empty(CentralCandidaturasService.GetHashes({"P-8", "P-9"}.ToList()))
    End Sub

    <Fact>
    Public Sub LoadCandidaturas_SoDevolveAsAlteradasDesdeOsHashesDaCentral()
        Prepara()
        ' hugo is one dictionary changed in place, so each import below compares the same portal
        ' row against the hash the central holds.
        Dim hugo = Linha("P-20", "Hugo", "Cartão de Cidadão", "22222222", "P1 Nome Escola", "Escola Básica da Vila", "P1 Ano / Tipo", "5º Ano")
        Dim lidas = Importa(hugo)
        Assert.Single(lidas)
        ' Sending stores this row's hash at the central, so importing it again unchanged returns
        ' nothing.
        Envia(lidas)
        Assert.Empty(Importa(hugo))

        ' A new column alone counts as a change.
        hugo("P1 Tem Irmãos na escola") = "Sim"
        Assert.Equal("P-20", Assert.Single(Importa(hugo)).IdMatriculaDoPortal)
        ' Removing the column returns the row to its sent content, so the next import sees only
        ' the guardian name as changed.
        hugo.Remove("P1 Tem Irmãos na escola")
        hugo("EE Nome Completo") = "Outro EE"
        Assert.Equal("Outro EE", Assert.Single(Importa(hugo)).NomeEncEduc)
    End Sub

End Class
