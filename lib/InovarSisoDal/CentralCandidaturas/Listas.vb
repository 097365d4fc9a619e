Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>The central's catalogues: courses and curricular years.</summary>
    Public Class Listas

        ''' <summary>
        ''' Returns the whole course catalogue as (code, name) pairs in the written order, which is
        ''' neither by code nor by name. A new list is built on every call, so callers may sort or
        ''' filter the result without touching later calls. Names are not unique: 278 and 635 both
        ''' read "Ensino Secundário, Ciências e Tecnologias", and 340 and 639 both read "Curso de
        ''' Design de Comunicação". Lookups and selections must therefore go by Item1.
        ''' </summary>
        Public Shared Function Cursos() As List(Of Tuple(Of Integer, String))
            ' The codes fall in groups: 480, 521 and 276 to 281 come first, then 340 to 347 and
            ' 635 to 646 with names repeated across those two ranges, then codes above 5000.
            ' CursosPorAno takes every entry above 5000 for the secondary years. A course added
            ' here with such a code therefore appears there with no further change, while one
            ' added below 5000 needs a matching case there.
            Return New List(Of Tuple(Of Integer, String)) From {
                Tuple.Create(480, "Ensino Pré-Escolar"),
                Tuple.Create(521, "1.º Ciclo do Ensino Básico"),
                Tuple.Create(276, "2.º Ciclo do Ensino Básico"),
                Tuple.Create(277, "3.º Ciclo do Ensino Básico"),
                Tuple.Create(278, "Ensino Secundário, Ciências e Tecnologias"),
                Tuple.Create(279, "Ensino Secundário, Ciências Socioeconómicas"),
                Tuple.Create(280, "Ensino Secundário, Línguas e Humanidades"),
                Tuple.Create(281, "Ensino Secundário, Artes Visuais"),
                Tuple.Create(635, "Ensino Secundário, Ciências e Tecnologias"),
                Tuple.Create(636, "Ensino Secundário, Ciências Socioeconómicas"),
                Tuple.Create(637, "Ensino Secundário, Línguas e Humanidades"),
                Tuple.Create(638, "Ensino Secundário, Artes Visuais"),
                Tuple.Create(340, "Curso de Design de Comunicação"),
                Tuple.Create(341, "Curso de Design de Produto"),
                Tuple.Create(342, "Curso de Produção Artistica"),
                Tuple.Create(343, "Curso de Comunicação Audio-Visual"),
                Tuple.Create(344, "Curso Secundário de Dança"),
                Tuple.Create(345, "Curso Secundário de Música"),
                Tuple.Create(346, "Curso Secundário de Canto"),
                Tuple.Create(347, "Curso Secundário de Canto Gregoriano"),
                Tuple.Create(639, "Curso de Design de Comunicação"),
                Tuple.Create(640, "Curso de Design de Produto"),
                Tuple.Create(641, "Curso de Produção Artistica"),
                Tuple.Create(642, "Curso de Comunicação Audio-Visual"),
                Tuple.Create(643, "Curso Secundário de Dança"),
                Tuple.Create(644, "Curso Secundário de Música"),
                Tuple.Create(645, "Curso Secundário de Canto"),
                Tuple.Create(646, "Curso Secundário de Canto Gregoriano"),
                Tuple.Create(5452, "Acompanhante de Turismo Equestre"),
                Tuple.Create(5212, "Animador Sociocultural"),
                Tuple.Create(5213, "Assistente de Arqueólogo"),
                Tuple.Create(5215, "Assistente de Conservação e Restauro - Azulejo, Pedra, Pintura Mural, Metais e Madeiras"),
                Tuple.Create(5214, "Assistente de Conservação e Restauro - Conservação do Património Cultural"),
                Tuple.Create(5216, "Assistente de Conservação e Restauro - Conservação e Restauro de Pintura"),
                Tuple.Create(5193, "Contramestre (Marinha Mercante)"),
                Tuple.Create(5416, "Esteticista"),
                Tuple.Create(5359, "Modelista de Vestuário"),
                Tuple.Create(5333, "Técnico Auxiliar de Saúde"),
                Tuple.Create(5418, "Técnico de Animação de Turismo"),
                Tuple.Create(5341, "Técnico de Administração Naval"),
                Tuple.Create(5160, "Técnico de Análise Laboratorial"),
                Tuple.Create(5221, "Técnico de Animação 2D e 3D"),
                Tuple.Create(5334, "Técnico de Apoio à Gestão Desportiva"),
                Tuple.Create(5222, "Técnico de Apoio à Infância"),
                Tuple.Create(5223, "Técnico de Apoio Psicossocial"),
                Tuple.Create(5228, "Técnico de Artes Gráficas"),
                Tuple.Create(5229, "Técnico de Audiovisuais"),
                Tuple.Create(5233, "Técnico de Auxiliar Protésico - Auditiva"),
                Tuple.Create(5232, "Técnico de Auxiliar Protésico - Orbitocraneal"),
                Tuple.Create(5234, "Técnico de Auxiliar Protésico - Ortopédica"),
                Tuple.Create(5230, "Técnico de Auxiliar Protésico - Prótese Dentária"),
                Tuple.Create(5231, "Técnico de Auxiliar Protésico - Prótese Maxilo-Facial"),
                Tuple.Create(5343, "Técnico de Banca e Seguros"),
                Tuple.Create(5235, "Técnico de Biblioteca, Arquivo e Documentação"),
                Tuple.Create(5338, "Técnico de Cantaria Artística"),
                Tuple.Create(5237, "Técnico de Cartografia"),
                Tuple.Create(5206, "Técnico de Cerâmica Artística"),
                Tuple.Create(5337, "Técnico de Comércio"),
                Tuple.Create(5238, "Técnico de Comunicação, Marketing, Relações Públicas e Publicidade"),
                Tuple.Create(5330, "Técnico de Construção Civil / Desenho de Construção Civil"),
                Tuple.Create(5178, "Técnico de Construção Civil / Organização e Preparação de Obra - Construção Civil"),
                Tuple.Create(5180, "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos"),
                Tuple.Create(5179, "Técnico de Construção Civil / Organização e Preparação de Obra - Topografia"),
                Tuple.Create(5176, "Técnico de Construção Civil / Técnico de Obra - Construção Tradicional Ecoambiental"),
                Tuple.Create(5175, "Técnico de Construção Civil / Técnico de Obra - Edifícios"),
                Tuple.Create(5177, "Técnico de Construção Civil / Técnico de Obra - Infra-estrutura Urbanas"),
                Tuple.Create(5194, "Técnico de Construção Naval / Embarcações de Recreio"),
                Tuple.Create(5346, "Técnico de Contabilidade"),
                Tuple.Create(5239, "Técnico de Coordenação de Produção de Moda"),
                Tuple.Create(5275, "Técnico de Desenho Digital 3D"),
                Tuple.Create(5356, "Técnico de Desenho de Calçado e Marroquinaria"),
                Tuple.Create(5196, "Técnico de Desenho de Construções Mecânicas - Modelação Gráfica de Moldes"),
                Tuple.Create(5195, "Técnico de Desenho de Construções Mecânicas - Moldes"),
                Tuple.Create(5419, "Técnico de Desenho Gráfico"),
                Tuple.Create(5245, "Técnico de Design Gráfico"),
                Tuple.Create(5408, "Técnico de Desporto"),
                Tuple.Create(5186, "Técnico de Electrónica e Telecomunicações"),
                Tuple.Create(5182, "Técnico de Electrónica, Áudio, Vídeo e TV"),
                Tuple.Create(5183, "Técnico de Electrónica, Automação e Comando"),
                Tuple.Create(5185, "Técnico de Electrónica, Automação e Instrumentação"),
                Tuple.Create(5181, "Técnico de Electricidade Naval"),
                Tuple.Create(5187, "Técnico de Electrotecnia"),
                Tuple.Create(5352, "Técnico de Eletrónica, Automação e Computadores"),
                Tuple.Create(5198, "Técnico de Energias Renováveis - Sistemas Eólicos"),
                Tuple.Create(5197, "Técnico de Energias Renováveis - Sistemas Solares"),
                Tuple.Create(5199, "Técnico de Energias Renováveis - Sistemas de Bioenergia"),
                Tuple.Create(5247, "Técnico de Fotografia"),
                Tuple.Create(5200, "Técnico de Frio e Climatização"),
                Tuple.Create(5201, "Técnico de Gás"),
                Tuple.Create(5156, "Técnico de Gestão Cinegética"),
                Tuple.Create(5348, "Técnico de Gestão Desportiva"),
                Tuple.Create(5340, "Técnico de Gestão Equina"),
                Tuple.Create(5191, "Técnico de Gestão de Equipamentos Informáticos"),
                Tuple.Create(5208, "Técnico de Gestão de Produção Têxtil e Vestuário"),
                Tuple.Create(5204, "Técnico de Gestão do Ambiente"),
                Tuple.Create(5192, "Técnico de Gestão e Programação de Sistemas Informáticos"),
                Tuple.Create(5332, "Técnico de Gestão"),
                Tuple.Create(5205, "Técnico de Higiene e Segurança do Trabalho"),
                Tuple.Create(5345, "Técnico de Informática de Gestão"),
                Tuple.Create(5188, "Técnico de Instalações Eléctricas"),
                Tuple.Create(5151, "Técnico de Jardinagem e Espaços Verdes"),
                Tuple.Create(5354, "Técnico de Joalharia/Cravador"),
                Tuple.Create(5358, "Técnico de Logística"),
                Tuple.Create(5252, "Técnico de Manutenção Industrial - Aeronaves"),
                Tuple.Create(5249, "Técnico de Manutenção Industrial - Electromecânica"),
                Tuple.Create(5251, "Técnico de Manutenção Industrial - Mecatrónica Automóvel"),
                Tuple.Create(5250, "Técnico de Manutenção Industrial - Mecatrónica"),
                Tuple.Create(5202, "Técnico de Manutenção Industrial / Electromecânica"),
                Tuple.Create(5344, "Técnico de Marketing"),
                Tuple.Create(5203, "Técnico de Mecânica Naval"),
                Tuple.Create(5158, "Técnico de Mecânica/Manutenção Industrial"),
                Tuple.Create(5409, "Técnico de Mecatrónica Automóvel"),
                Tuple.Create(5189, "Técnico de Mecatrónica"),
                Tuple.Create(5254, "Técnico de Multimédia"),
                Tuple.Create(5355, "Técnico de Museografia e Gestão do Património"),
                Tuple.Create(5326, "Técnico de Organização de Eventos"),
                Tuple.Create(5347, "Técnico de Ótica Ocular"),
                Tuple.Create(5257, "Técnico de Pedreiras"),
                Tuple.Create(5325, "Técnico de Processamento e Controlo de Qualidade Alimentar"),
                Tuple.Create(5152, "Técnico de Produção Agrária - Produção Animal"),
                Tuple.Create(5161, "Técnico de Produção Agrária - Produção Vegetal"),
                Tuple.Create(5162, "Técnico de Produção Agrária - Transformação"),
                Tuple.Create(5259, "Técnico de Produção em Metalomecânica - Controle da Qualidade"),
                Tuple.Create(5258, "Técnico de Produção em Metalomecânica - Programação e Maquinação"),
                Tuple.Create(5331, "Técnico de Protecção Civil"),
                Tuple.Create(5327, "Técnico de Química Industrial"),
                Tuple.Create(5261, "Técnico de Qualidade / Calçado e Marroquinaria"),
                Tuple.Create(5339, "Técnico de Recepção"),
                Tuple.Create(5262, "Técnico de Recuperação do Património Edificado"),
                Tuple.Create(5166, "Técnico de Recursos Florestais e Ambientais"),
                Tuple.Create(5263, "Técnico de Restauração - Cozinha - Pastelaria"),
                Tuple.Create(5264, "Técnico de Restauração - Restaurante - Bar"),
                Tuple.Create(5342, "Técnico de Secretariado"),
                Tuple.Create(5265, "Técnico de Segurança e Salvamento em Meio Aquático"),
                Tuple.Create(5266, "Técnico de Serviços Jurídicos"),
                Tuple.Create(5267, "Técnico de Sistemas de Informação Geográfica"),
                Tuple.Create(5268, "Técnico de Som"),
                Tuple.Create(5210, "Técnico de Termalismo"),
                Tuple.Create(5209, "Técnico de Tinturaria, Estamparia e Acabamentos"),
                Tuple.Create(5271, "Técnico de Transformação de Plásticos"),
                Tuple.Create(5272, "Técnico de Transportes"),
                Tuple.Create(5336, "Técnico de Turismo Ambiental e Rural"),
                Tuple.Create(5269, "Técnico de Turismo"),
                Tuple.Create(5273, "Técnico de Vídeo"),
                Tuple.Create(5173, "Técnico de Vendas"),
                Tuple.Create(5207, "Técnico de Vidro Artístico"),
                Tuple.Create(5167, "Técnico de Viticultura e Enologia"),
                Tuple.Create(5174, "Técnico de Vitrinismo"),
                Tuple.Create(5274, "Topógrafo-Geómetra"),
                Tuple.Create(5454, "Técnico de Refrigeração e Climatização"),
                Tuple.Create(5414, "Técnico Administrativo"),
                Tuple.Create(5445, "Técnico de Ação Educativa"),
                Tuple.Create(5425, "Técnico de Informática - Instalação e Gestão de Redes"),
                Tuple.Create(5386, "Técnico de Design de Moda"),
                Tuple.Create(5406, "Técnico de Geriatria"),
                Tuple.Create(5432, "Técnico de Informática - Sistemas"),
                Tuple.Create(5435, "Programador de Informática")
            }
        End Function

        ''' <summary>Code 1 is pre-school and 5 to 16 are 1.º to 12.º ano.</summary>
        Public Shared Function AnosCurricularesV2() As List(Of Tuple(Of Integer, String))
            ' Curricular-year codes with their display text, built as a new list per call. The
            ' codes are not contiguous: after 1 comes 5, so 2 to 4 have no entry. CursosPorAno
            ' uses the same codes. Codes 5 to 8 are 1.º to 4.º ano, 9 and 10 are 5.º and 6.º, 11
            ' to 13 are 7.º to 9.º, and 14 to 16 are 10.º to 12.º. This is how its ranges line up
            ' with the 1.º, 2.º and 3.º ciclo and secondary courses.
            Return New List(Of Tuple(Of Integer, String)) From {
                Tuple.Create(1, "Ensino Pré-Escolar"),
                Tuple.Create(5, "1.º Ano, Ensino Básico"),
                Tuple.Create(6, "2.º Ano, Ensino Básico"),
                Tuple.Create(7, "3.º Ano, Ensino Básico"),
                Tuple.Create(8, "4.º Ano, Ensino Básico"),
                Tuple.Create(9, "5.º Ano, Ensino Básico"),
                Tuple.Create(10, "6.º Ano, Ensino Básico"),
                Tuple.Create(11, "7.º Ano, Ensino Básico"),
                Tuple.Create(12, "8.º Ano, Ensino Básico"),
                Tuple.Create(13, "9.º Ano, Ensino Básico"),
                Tuple.Create(14, "10.º Ano, Ensino Secundário"),
                Tuple.Create(15, "11.º Ano, Ensino Secundário"),
                Tuple.Create(16, "12.º Ano, Ensino Secundário")
            }
        End Function

        ''' <summary>
        ''' Courses a curricular year may carry: pre-school 480, 1.º ciclo 521, 2.º ciclo 276,
        ''' 3.º ciclo 277, secondary the general courses 278 to 281 and the professional ones
        ''' (codes above 5000). Other years give an empty list.
        ''' </summary>
        Public Shared Function CursosPorAno(ano As Integer) As List(Of Tuple(Of Integer, String))
            ' Builds the full catalogue fresh and filters it by code only. FindAll returns a new
            ' list in catalogue order, so the caller may change the result freely.
            Dim cursos = Listas.Cursos()
            ' The To ranges are inclusive at both ends and no two cases overlap, so each ano value
            ' reaches at most one filter.
            Select Case ano
                ' Code 2 is mapped to pre-school too, although AnosCurricularesV2 lists only code
                ' 1 for it. Both give a one-item list holding (480, "Ensino Pré-Escolar").
                Case 1, 2
                    Return cursos.FindAll(Function(t) t.Item1 = 480)
                ' 1.º to 4.º ano; for example, ano 7, the 3.º ano, gives the single entry 521.
                Case 5 To 8
                    Return cursos.FindAll(Function(t) t.Item1 = 521)
                ' 5.º and 6.º ano, codes 9 and 10, give the single entry 276.
                Case 9, 10
                    Return cursos.FindAll(Function(t) t.Item1 = 276)
                ' 7.º to 9.º ano, codes 11 to 13, give the single entry 277.
                Case 11 To 13
                    Return cursos.FindAll(Function(t) t.Item1 = 277)
                Case 14 To 16
                    ' For 10.º to 12.º ano the filter keeps 278 to 281 and every code above 5000.
                    ' So ano 15 yields 278, 279, 280 and 281, followed by the professional courses
                    ' in catalogue order, starting with 5452. Codes 340 to 347 and 635 to 646 pass
                    ' neither test, so no curricular year offers them; they reach callers only
                    ' through Cursos.
                    Return cursos.FindAll(Function(t) (t.Item1 >= 278 AndAlso t.Item1 <= 281) OrElse t.Item1 > 5000)
                Case Else
                    ' Codes 3 and 4, zero, negatives and anything above 16 fall here. They get an
                    ' empty list, never Nothing, so callers can bind or loop over the result
                    ' without a null check.
                    Return New List(Of Tuple(Of Integer, String))
            End Select
        End Function

        ''' <summary>The municipality (concelho) code of a MISI agrupamento; 0 when unknown.</summary>
        Public Shared Function DevolveCodigoMunicipioDoAgrupamento(codAgrupamento As Integer) As Integer
            ' Builds the MISI agrupamento object from column Cod_Agrupamento and the given code.
            ' Each call does this afresh, since this method keeps no cache. It is the only member
            ' of this class that goes beyond fixed in-code lists.
            Dim agr As New InovarDal.DALMISI.Agrupamentos_Misi(InovarDal.DALMISI.Agrupamentos_Misi.Columns.Cod_Agrupamento, codAgrupamento)
            Dim codigo As Integer
            ' Zero covers both failures: an object that reports IsNew, and a Concelho value that
            ' Integer.TryParse rejects, such as Nothing, "" or letters. A text with leading zeros
            ' or surrounding spaces still parses; for example, " 0312 " gives 312. Callers cannot
            ' tell a missing agrupamento from an unreadable code.
            If agr.IsNew OrElse Not Integer.TryParse(agr.Concelho, codigo) Then Return 0
            Return codigo
        End Function

    End Class

End Namespace
