''' <summary>Schools, pupils, classes and enrolments the tests insert (school years far from the current one
''' unless a test needs that one). Files that use them import this class.</summary>
Public NotInheritable Class Escolaridade

    ''' <summary>A school of the group (I_EscolasAgrupamento) with its MISI record, in place of any of that code; answers its Pk_EscolaAgrupamento.</summary>
    Public Shared Function Escola(codMisi As Integer, nome As String, Optional agrupamento As Integer? = Nothing, Optional freguesia As String = Nothing) As Integer
        Db.Exec("delete from escolas_misi where cod_escola = @v0", codMisi)
        Db.Exec("delete from i_escolasagrupamento where codigoescolamisi = @v0", codMisi.ToString())
        Db.Insert("insert into escolas_misi (cod_escola, nome, agrup_id, freguesia) values (@v0, @v1, @v2, @v3)", codMisi, nome, agrupamento, freguesia)
        Return Db.Insert("insert into i_escolasagrupamento (codigoescolamisi, nomeescola) values (@v0, @v1)", codMisi.ToString(), nome)
    End Function

    ''' <summary>A pupil; answers Pk_IdentAluno.</summary>
    Public Shared Function Aluno(nome As String, Optional processo As Integer = 0, Optional tipoDoc As Integer = 0, Optional doc As String = Nothing,
                          Optional nascimento As Date = #2012-03-04#, Optional codigoPostal As Integer = 0) As Integer
        Return Db.Insert("insert into i_identaluno (nome, numeroprocesso, id_tipodocident, outrodocident, nascimento, id_codigo_postal, residencia) values (@v0, @v1, @v2, @v3, @v4, @v5, 'Rua do Aluno')",
                         nome, processo, tipoDoc, doc, nascimento, codigoPostal)
    End Function

    ''' <summary>
    ''' An enrolment of the pupil in a class of that year (Fk_Ano = nivel) at the school, offering the course
    ''' (Codigo_Interno, when given); answers Pk_Matricula.
    ''' </summary>
    Public Shared Function Matricula(aluno As Integer, ano As Integer, nivel As Integer, Optional escola As Integer = 0, Optional curso As Integer = 0,
                              Optional transita As String = Nothing, Optional situacao As Integer = 1, Optional ee As Integer = 0,
                              Optional cei As Boolean = False, Optional reduzTurma As Integer = 0) As Integer
        Dim turma = Db.Insert("insert into m_turma (fk_escola, anolectivo, fk_ano, designacao) values (@v0, @v1, @v2, 'A')", escola, ano, nivel)
        If curso > 0 Then
            Dim pkCurso = Db.Insert("insert into c_curso (codigo_interno) values (@v0)", curso)
            Dim matriz = Db.Insert("insert into c_matrizcurricular (fk_curso) values (@v0)", pkCurso)
            Db.Insert("insert into m_ofertacurricular (fk_turma, fk_matrizcurricular) values (@v0, @v1)", turma, matriz)
        End If
        Return Db.Insert("insert into m_matricula (fk_aluno, fk_turma, fk_nivel, fk_situacaodamatricula, transitaextenso, fk_encarregadoeducacao, cei, reduzturma, datamatricula) " &
                         "values (@v0, @v1, @v2, @v3, @v4, @v5, @v6, @v7, @v8)", aluno, turma, nivel, situacao, transita, ee, cei, reduzTurma, New Date(ano, 9, 1))
    End Function

    ''' <summary>The Fk_Aluno values of the rows that are among the given pupils, in ascending order.</summary>
    Public Shared Function AlunosEntre(dt As DataTable, alunos As IEnumerable(Of Integer)) As Integer()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Fk_Aluno"))).Where(Function(a) alunos.Contains(a)).Distinct().OrderBy(Function(a) a).ToArray()
    End Function
End Class
