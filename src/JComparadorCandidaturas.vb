' Shows a semicolon-separated table, supplied through csv before the form loads, as a read-only
' grid that compares entries side by side. The first string gives the headers and each later
' string becomes a row. Load adds the columns through criaColuna before filling rows, tints cells
' that begin with "Sim" or "Não", then styles the first column and locks the grid.
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarAlunos.EmbeddedResources
Public Class JComparadorCandidaturas
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Lines of the table; must be filled before Load runs, with the first line holding the
    ''' headers.
    ''' </summary>
    Public csv() As String

    Private Sub JComparadorCandidaturas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With no lines there is nothing to show, so the form closes at once.
        If csv.Length = 0 Then
            Me.Close()
            Exit Sub
        End If
        Dim colunas() As String = csv(0).Split(New Char() {";"c})

        Dim nrcolunas = colunas.Length

        ' Width left for the first column out of 981 after 100 per column, e.g. 4 headers give 581
        ' and 8 give 181.
        Dim tamcoluna As Integer = (981 - (nrcolunas * 100))
        ' A header line without a semicolon gives no comparison columns, and the grid is left
        ' untouched.
        If nrcolunas <> 1 Then


            ' Header 0 is skipped; only headers from index 1 get a new 100-wide column.
            For i As Integer = 1 To nrcolunas - 1
                criaColuna(colunas(i), "", 100, False)
            Next

            For i As Integer = 1 To csv.Length - 1
                Dim linha() As String = csv(i).Split(New Char() {";"c})
                ' Lines without a semicolon, such as blank ones, add no row.
                If linha.Length <> 1 Then
                    dgComparador.Rows.Add()

                    Dim Linhainserida = dgComparador.Rows.Count - 1
                    For j As Integer = 0 To linha.Length - 1
                        dgComparador.Rows(Linhainserida).Cells(j).Value = linha(j).Trim
                        ' The first cell is a label and is never tinted.
                        If j > 0 Then
                            If linha(j).Trim.StartsWith("Sim") Then
                                dgComparador.Rows(Linhainserida).Cells(j).Style.BackColor = Color.LightGreen
                            End If
                            If linha(j).Trim.StartsWith("Não") Then
                                dgComparador.Rows(Linhainserida).Cells(j).Style.BackColor = Color.LightPink
                            End If
                        End If
                    Next

                End If
            Next

            ' Only when the leftover width is under 300, as with 181, is the first column fixed at
            ' 300 and taken off auto-sizing.
            If (tamcoluna < 300) Then
                tamcoluna = 300
                dgComparador.Columns(0).AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.NotSet
                dgComparador.Columns(0).Width = tamcoluna
            End If

            dgComparador.RowHeadersVisible = False
            dgComparador.EnableHeadersVisualStyles = False

            dgComparador.ColumnHeadersHeight = 50

            dgComparador.Columns(0).DefaultCellStyle.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
            dgComparador.Columns(0).Frozen = True

            dgComparador.AllowUserToAddRows = False
            dgComparador.AllowUserToDeleteRows = False
            dgComparador.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Appends a text column with a centred header; the only caller here passes an empty name.
    ''' </summary>
    Private Sub criaColuna(ByVal texto As String, ByVal nome As String, ByVal tamanho As Integer, ByVal criterios As Boolean)

        Dim Coluna As New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn

        Coluna.HeaderCell.Style.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        Coluna.HeaderText = texto
        Coluna.Name = nome
        Coluna.Width = tamanho
        Me.dgComparador.Columns.Add(Coluna)
    End Sub

End Class
