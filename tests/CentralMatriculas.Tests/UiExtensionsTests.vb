Imports Gizmox.WebGUI.Forms

' The rules of UiExtensions the forms rest on (combos, grids, school and course names).
Public Class UiExtensionsTests

    ''' <summary>A grid with text columns of these headers, in a shown form.</summary>
    Private Shared Function Grelha(f As Form, ParamArray cabecalhos As String()) As DataGridView
        Dim dg As New DataGridView
        For Each c In cabecalhos
            ' Each column is named from the count before it is added (col0, col1, col2 for three
            ' headers), so headers may repeat while names stay distinct.
            dg.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "col" & dg.Columns.Count, .HeaderText = c})
        Next
        f.Controls.Add(dg)
        f.Show()
        Return dg
    End Function

    <Fact>
    Public Sub SetDataSource_ComboMostraValueEDevolveKey()
        Using f As New Form
            Dim cmb As New ComboBox
            f.Controls.Add(cmb)
            f.Show()
            ' The dictionary pairs key 7 with "Sete" and key 9 with "Nove"; the combo is expected
            ' to show the text and answer the key.
            cmb.SetDataSource(New Dictionary(Of Integer, String) From {{7, "Sete"}, {9, "Nove"}}.ToDataTable())
            cmb.SelectedIndex = 1
            ' Index 1 is the second pair, so the selected value is the key 9 and the text is
            ' "Nove".
            Assert.Equal(9, cmb.SelectedValue)
            Assert.Equal("Nove", cmb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IsIn_IsBetween()
        Assert.True(15.IsIn({14, 15, 16}))
        ' IsIn takes the values either as an array or as separate arguments.
        Assert.False(13.IsIn(14, 15, 16))
        Assert.True("anulado".IsIn({"eliminado", "anulado"}))
        ' A list is counted as in when at least one of its items is among the values, as 4 is
        ' here; {3, 5} shares none.
        Assert.True({3, 4}.ToList().IsIn(1, 4))
        Assert.False({3, 5}.ToList().IsIn(1, 4))
        ' Both bounds belong to the range (CandidaturasController: years 1-4, 5-8).
        Assert.True(1.IsBetween(1, 4))
        Assert.True(4.IsBetween(1, 4))
        Assert.False(5.IsBetween(1, 4))
    End Sub

    <Fact>
    Public Sub ReduzNome_AbreviaEscolaECursoETiraOMunicipioFinal()
        ' The trailing ", Cascais" equals the municipality passed in, so it goes, and "Jardim de
        ' Infância" shortens to "JI".
        Assert.Equal("JI de Alcabideche", "Jardim de Infância de Alcabideche, Cascais".ReduzNomeEscolaMunicipio("Cascais"))
        Assert.Equal("ES de São João", "Escola Secundária de São João".ReduzNomeEscolaMunicipio("Cascais"))
        ' ", Norte" is not the municipality, so it stays after the name is shortened.
        Assert.Equal("EB de Cascais, Norte", "Escola Básica de Cascais, Norte".ReduzNomeEscolaMunicipio("Cascais"))
        ' Course names lose the "Ensino Secundário, " prefix, the leading "Ensino " and the " do
        ' Ensino Básico" suffix.
        Assert.Equal("Ciências e Tecnologias", "Ensino Secundário, Ciências e Tecnologias".ReduzNomeCursoMunicipio())
        Assert.Equal("Pré-Escolar", "Ensino Pré-Escolar".ReduzNomeCursoMunicipio())
        Assert.Equal("1.º Ciclo", "1.º Ciclo do Ensino Básico".ReduzNomeCursoMunicipio())
    End Sub

    <Fact>
    Public Sub LastRowEMoveRow_UltimaLinhaDeDadosSobeAoTopo()
        Using f As New Form
            Dim dg = Grelha(f, "Nome")
            ' With adding allowed, the grid keeps a placeholder row after the three data rows.
            dg.AllowUserToAddRows = True
            For Each n In {"a", "b", "c"}
                dg.Rows.Add(n)
            Next
            ' The new-row placeholder is not the last row (JPesquisaIrmaos puts the added sibling first).
            Assert.Equal("c", dg.LastRow().Cells(0).Value)
            ' Moving index 2 to 0 puts "c" first and pushes "a" and "b" down one place.
            dg.MoveRow(dg.LastRow.Index, 0)
            Assert.Equal({"c", "a", "b"}, Enumerable.Range(0, 3).Select(Function(i) CStr(dg.Rows(i).Cells(0).Value)))
        End Using
    End Sub

    <Fact>
    Public Sub CheckUncheckAll_SaltaLinhasSoDeLeitura()
        Using f As New Form
            Dim dg As New DataGridView With {.AllowUserToAddRows = False}
            Dim col As New DataGridViewCheckBoxColumn
            dg.Columns.Add(col)
            f.Controls.Add(dg)
            f.Show()
            dg.Rows.Add(False)
            dg.Rows.Add(False)
            ' Only the second row is read-only, so only the first may be checked.
            dg.Rows(1).ReadOnly = True
            dg.CheckUncheckAll(col, True, True)
            Assert.Equal(True, dg.Rows(0).Cells(0).Value)
            Assert.Equal(False, dg.Rows(1).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub SkipCellClick_CabecalhoSaltaLinhaNao()
        Using f As New Form
            Dim dg = Grelha(f, "Nome")
            ' Before any row is added, a click on row 0 is skipped; once a row exists and is
            ' current, only the header click (row -1) is.
            Assert.True(dg.SkipCellClick(New DataGridViewCellEventArgs(0, 0)))
            dg.Rows.Add("a")
            dg.CurrentCell = dg.Rows(0).Cells(0)
            Assert.True(dg.SkipCellClick(New DataGridViewCellEventArgs(0, -1)))
            Assert.False(dg.SkipCellClick(New DataGridViewCellEventArgs(0, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub ToDataTableByHeaderText_CabecalhosRepetidosImagensEOcultas()
        Using f As New Form
            Dim dg = Grelha(f, "Nome", "Nome", "Id")
            dg.AllowUserToAddRows = False
            ' The image column goes in at index 1, so the columns become Nome, image, Nome, Id,
            ' and index 3 is Id.
            dg.Columns.Insert(1, New DataGridViewImageColumn)
            dg.Columns(3).Visible = False
            dg.Rows.Add("Ana", Nothing, "Rui", "7")
            ' With True the hidden Id stays, the image column is dropped and the second "Nome"
            ' becomes "Nome_2".
            Dim dt = dg.ToDataTableByHeaderText(True, Nothing)
            Assert.Equal({"Nome", "Nome_2", "Id"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
            Assert.Equal(New Object() {"Ana", "Rui", "7"}, dt.Rows(0).ItemArray)
            ' With False the hidden Id column is left out as well, leaving the two Nome columns.
            Assert.Equal(2, dg.ToDataTableByHeaderText(False).Columns.Count)
        End Using
    End Sub
End Class
