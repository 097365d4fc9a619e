' Lets the user choose a school and course from the offers for a curricular year, list the
' applications for that choice, and send the ticked ones to a remote comparator. Populate must run
' first, because it stores the year and creates the controller and offer list that the combo
' handlers read. Choosing a school rebuilds the course combo. Choosing a course reloads the grid,
' and each row keeps its application in Tag. The compare button reads those tags back, sends them
' as JSON, and shows the reply either as a warning or as lines in a separate form.
Imports EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarSisoDal
Imports InovarDal
Imports ServiceStack.Text
Imports Gizmox.WebGUI.Forms

Public Class JSeleccaoDeCandidaturasComparacao
    ''' <summary>
    ''' Replaced each time a course is chosen; the grid rows are built from it.
    ''' </summary>
    Private lCandidaturas As New List(Of CentralCandidaturas.CandidaturaLinha)
    Private ofertas As List(Of OfertasCentral)
    Private candidaturas As CandidaturasController
    ''' <summary>
    ''' Curricular year given to Populate; it is sent as AnoCurricular and gates both PodeContinuar
    ''' and the course handler.
    ''' </summary>
    Private _idAno As Integer

    Private Sub JSeleccaoDeCandidaturasComparacao_Load(sender As Object, e As EventArgs) Handles Me.Load
        colPrioridade.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        colNIF.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub

    Public Sub Populate(ByVal idAno As Integer)
        Me._idAno = idAno
        candidaturas = New CandidaturasController()
        PreencheCombos(idAno)
    End Sub

    Private Sub PreencheCombos(idAno As Integer)
        dgCandidaturas.Rows.Clear()

        ' Carrega ofertas
        ofertas = candidaturas.getOfertasComparador(idAno)

        Dim escolasDaTutela = ofertas.Select(Function(oferta) Tuple.Create(oferta.CodigoEscola, oferta.NomeEscola)).ToList()
        ' The placeholder with code -1 sits at index 0, so a SelectedIndex of 0 or less means no
        ' school is chosen.
        escolasDaTutela.Insert(0, Tuple.Create(-1, "<Selecione uma escola>"))
        cmbEscolas.ValueMember = "Item1"
        cmbEscolas.DisplayMember = "Item2"
        cmbEscolas.DataSource = escolasDaTutela

        ' Until a school is picked, the course combo holds only its placeholder.
        Dim cursos = New List(Of Tuple(Of Integer, String))
        cursos.Add(Tuple.Create(-1, "<Selecione um curso>"))
        cmbCurso.ValueMember = "Item1"
        cmbCurso.DisplayMember = "Item2"
        cmbCurso.DataSource = cursos

        cmbEscolas.SelectedIndex = 0
        cmbCurso.SelectedIndex = 0

    End Sub

    Private Sub btnComparar_Click(sender As Object, e As EventArgs) Handles btnComparar.Click
        If PodeContinuar() Then
            Dim dadosComparador = New InovarSisoDal.CentralMatriculas.DadosComparador()
            dadosComparador.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
            dadosComparador.AnoCurricular = _idAno
            dadosComparador.CodigoEscola = CInt(cmbEscolas.SelectedValue)
            dadosComparador.CodigoMunicipio = SharedFunctions.GetCodMunicipio()

            For Each row As DataGridViewRow In dgCandidaturas.Rows
                ' Only rows whose selection checkbox is ticked are sent.
                If row.Cells(colSelCan.Name).Value Then
                    Dim c As CentralCandidaturas.CandidaturaLinha = row.Tag
                    ' CodigoInterno and NIF both receive the application's identification number.
                    dadosComparador.Alunos.Add(New InovarSisoDal.CentralMatriculas.AlunosComparador() With {.CodigoInterno = c.NumeroDeIdentificacao, .NIF = c.NumeroDeIdentificacao})
                End If
            Next

            Dim result As String = CentralCandidaturasService.EnviaPedidoComparador(dadosComparador.CodigoMunicipio, dadosComparador.AnoLetivo, SharedFunctions.GetCodAgrupamento(), dadosComparador.ToJson())

            If String.IsNullOrEmpty(result) Then
                MyMsg.W("Não foi possível fazer a comparação.")
            Else
                ' Literal two-character "\n" text is removed and carriage returns become line
                ' breaks before the reply is split into lines.
                Dim resultSplited As String() = result.Replace("\n", "").Replace("\r", Environment.NewLine).Split(Environment.NewLine)
                ' A single line is shown as a message rather than opened in the comparison form.
                If resultSplited.Length = 1 Then
                    MyMsg.W(resultSplited.First())
                Else
                    Using form = New JComparadorCandidaturas()
                        form.csv = resultSplited
                        form.ShowDialog()
                    End Using
                End If
            End If
        End If
    End Sub

    'PODE EXECUTAR O CANDIDATURAR
    Public Function PodeContinuar() As Boolean
        ' Returns False without telling the user which condition failed.
        If _idAno < 0 Then Return False
        If cmbEscolas.SelectedIndex <= 0 Then Return False

        Dim i As Integer = 0
        For Each linha As DataGridViewRow In dgCandidaturas.Rows
            If linha.Cells(colSelCan.Name).Value Then i += 1
        Next
        If i = 0 Then Return False

        Return True
    End Function

    Private Sub cmbCurso_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCurso.SelectedValueChanged
        ' And does not short-circuit, so Focus() is called on every value change; the grid reloads
        ' only when a real course is chosen, focus succeeds and the year is above zero.
        If cmbCurso.SelectedIndex > 0 And cmbCurso.Focus() AndAlso _idAno > 0 Then
            dgCandidaturas.Rows.Clear()
            btnComparar.Enabled = True
            Dim idEscola As Object = cmbEscolas.SelectedValue
            Dim curso As Object = cmbCurso.SelectedValue
            Dim idAnoCurricular As Integer = _idAno
            lCandidaturas = candidaturas.getCandidaturasComparador(idAnoCurricular, CInt(idEscola), CInt(curso))


            For Each Candidatura As CentralCandidaturas.CandidaturaLinha In lCandidaturas
                Dim NDI As String = Candidatura.NumeroDeIdentificacao
                dgCandidaturas.Rows.Add(Candidatura.NomeAluno, NDI, Candidatura.OrdemPreferencia & ".ª")
                ' The Tag lets btnComparar_Click recover the application for each ticked row.
                dgCandidaturas.LastRow.Tag = Candidatura
            Next
        End If
    End Sub

    Private Sub cmbEscolas_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbEscolas.SelectedValueChanged
        If cmbEscolas.SelectedIndex > 0 And cmbEscolas.Focus() Then
            Dim escolaValue As Object = cmbEscolas.SelectedValue
            ' Takes the courses of the first offer whose school code equals the selected value.
            Dim cursosDaEscola = ofertas.Where(Function(x) x.CodigoEscola = escolaValue).First().Cursos
            Dim cursos = cursosDaEscola.Select(Function(curso) Tuple.Create(curso.CodigoCurso, curso.NomeCurso)).ToList()
            cursos.Insert(0, Tuple.Create(-1, "<Selecione um curso>"))
            cmbCurso.ValueMember = "Item1"
            cmbCurso.DisplayMember = "Item2"
            cmbCurso.DataSource = cursos
            ' Resetting to the placeholder keeps the course handler from reloading the grid until
            ' a real course is picked.
            cmbCurso.SelectedIndex = 0
        End If
    End Sub

End Class
