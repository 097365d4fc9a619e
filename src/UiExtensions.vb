Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Style
Imports ServiceStack.Text
Imports SubSonic

Public Module UiExtensions

    ''' <summary>
    ''' Sets the selection column of every row to the same Boolean, for example to tick all rows.
    ''' When ignoreReadonlyRows is True, read-only rows keep their current value. A missing grid or
    ''' column raises ArgumentException before anything changes.
    ''' </summary>
    <Extension>
    Public Sub CheckUncheckAll(grid As DataGridView, colSelect As DataGridViewColumn, checked As Boolean, ignoreReadonlyRows As Boolean)
        If grid Is Nothing Then
            Throw New ArgumentException("Source must have a value")
        End If
        If colSelect Is Nothing Then
            Throw New ArgumentException("Column to select must have a value")
        End If
        ' The grid is hidden while the cells are written and shown again afterwards, so the
        ' row-by-row changes are not displayed one at a time.
        grid.Visible = False
        For Each row As DataGridViewRow In grid.Rows
            If ignoreReadonlyRows AndAlso row.ReadOnly Then Continue For
            row.Cells(colSelect.Index).Value = checked
        Next
        grid.Visible = True
    End Sub


    ''' <summary>
    ''' Empties the grid's rows but keeps its columns.
    ''' </summary>
    <Extension()>
    Public Sub Clear(grid As DataGridView)
        grid.Update()
        ' EndEdit runs before the rows are removed, so any cell still being edited is committed or
        ' closed first and no edit is left pointing at a row that no longer exists.
        grid.EndEdit()
        grid.ClearSelection()
        grid.Rows.Clear()
        grid.Update()
    End Sub

    ''' <summary>
    ''' Removes every item from the list view and then refreshes it with Update.
    ''' </summary>
    <Extension()>
    Public Sub ClearRows(ByRef lv As Gizmox.WebGUI.Forms.ListView)
        lv.Items.Clear()
        lv.Update()
    End Sub


    ''' <summary>
    ''' <para>Utiliza-se, por exemplo, na BibliotecaForm: ApplyObjectFilters</para>
    ''' </summary>
    <Extension()>
    Public Function Clone(Of T)(list As List(Of T)) As List(Of T)
        Return New List(Of T)(list.ToArray())
    End Function

    ''' <summary>
    ''' <para>Utiliza-se, por exemplo, na DivergenciaClasseForm: DeserializeState,</para>
    ''' </summary>
    <Extension()>
    Public Function Clone(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)
        Dim temp As New Dictionary(Of TKey, TValue)
        For Each kv In dic
            temp(kv.Key) = kv.Value
        Next
        Return temp
    End Function

    ''' <summary>
    ''' Moves a grid row from index Origem to index Destino. Destino counts positions after the row
    ''' has been taken out: with rows A, B, C, D, moving 0 to 2 removes A to give B, C, D, then
    ''' inserts A at index 2, giving B, C, A, D.
    ''' </summary>
    <Extension()>
    Public Sub MoveRow(DGV As DataGridView, Origem As Integer, Destino As Integer)
        'Remove linha da origem
        DGV.CurrentCell = Nothing
        ' The same row object is kept and inserted again, so its cell values and Tag survive the
        ' move.
        Dim mtrLinha = DGV.Rows(Origem)
        DGV.Rows.RemoveAt(Origem)

        'Insere linha no destino
        DGV.Rows.Insert(Destino, mtrLinha)
    End Sub


    ''' <summary>
    ''' After the move, the first cell of the destination row becomes the current cell and that row
    ''' is marked selected. Destino must therefore be a valid row index in the grid that has at
    ''' least one column.
    ''' </summary>
    <Extension()>
    Public Sub MoveRowAndSelect(DGV As DataGridView, Origem As Integer, Destino As Integer)
        MoveRow(DGV, Origem, Destino)

        DGV.CurrentCell = DGV.Rows(Destino).Cells(0)
        DGV.CurrentRow.Selected = True
    End Sub

    ''' <summary>
    ''' Does the same as MoveRowAndSelect and then always shows page 1 of the paged grid, whatever
    ''' page the destination row falls on.
    ''' </summary>
    <Extension()>
    Public Sub MoveRowAndSelectWithPagging(DGV As DataGridView, Origem As Integer, Destino As Integer)

        MoveRowAndSelect(DGV, Origem, Destino)

        DGV.CurrentPage = 1 '' Vai para primeira página uma vez que linha movida na primeira página

    End Sub

    ''' <summary>
    ''' Insere em nova linha, na posição específica (DT.Rows.Insert(Destino, row))
    ''' mas muito mais pratico que o modo convencional
    ''' </summary>
    ''' <param name="DT"></param>
    ''' <param name="Destino"></param>
    ''' <param name="values"></param>
    <Extension()>
    Public Sub InsertInNewRowAtPosition(ByRef DT As DataTable, Destino As Integer, ParamArray values() As Object)
        ' Values are assigned by column ordinal, so values(0) goes to the first column. Passing
        ' more values than the table has columns throws, and columns with no value keep their
        ' defaults.
        Dim row As DataRow
        row = DT.NewRow
        For I = 0 To values.Length - 1
            row.Item(I) = values(I)
        Next
        ' InsertAt places the row at index Destino; an index past the end appends it.
        ' AcceptChanges then marks it Unchanged, so GetChanges and data adapters do not see it as
        ' an added row.
        DT.Rows.InsertAt(row, Destino)
        DT.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Returns the last data row. When AllowUserToAddRows is on, the final entry in Rows is the
    ''' blank new-row placeholder, so the index steps back one more. Example: 5 entries including
    ''' the placeholder gives index 3.
    ''' </summary>
    <Extension()>
    Public Function LastRow(grid As DataGridView) As DataGridViewRow
        Dim i = grid.Rows.Count - 1
        If grid.AllowUserToAddRows Then i -= 1
        Return grid.Rows(i)
    End Function

    ''' <summary>
    ''' Delegates to the shared UtilService implementation, so this has the same casing rules as
    ''' that service.
    ''' </summary>
    <Extension()>
    Public Function ToProperCase(text As String) As String
        Return InovarServices.GLOBAL_.UtilService.ToProperCase(text)
    End Function

    ''' <summary>
    ''' Sets the page size to how many rows fit in the visible height. The limit is the grid height
    ''' minus the column header and the 26 pixels reserved for the pager button.
    ''' </summary>
    <Extension()>
    Public Sub SetAutoItensPerPage(grid As DataGridView)
        'Auto Resize para o grid calcular a height dos items

        Dim height As Integer = 0
        Dim counter As Integer = 1
        ' Worked example: a grid 300 high with a 24-pixel header gives a limit of 250. With
        ' 25-pixel rows, counter reaches 10 after nine rows totalling 225, and the tenth row
        ' brings the total to 250, which ends the loop, so ItemsPerPage becomes 10. With no rows
        ' at all, counter stays at 1.
        Dim limit As Integer = grid.Height - grid.ColumnHeadersHeight - 26 ' -26 é a altura do button paginador, manualmente
        For Each row As DataGridViewRow In grid.Rows
            height += row.Height
            If height >= limit Then Exit For
            counter += 1
        Next

        ' Internal paging has to be switched on for ItemsPerPage to split the rows into pages.
        grid.UseInternalPaging = True
        grid.ItemsPerPage = counter

    End Sub

    ''' <summary>
    ''' Recursively disposes every child control, depth first, and then empties the parent's
    ''' Controls collection.
    ''' </summary>
    <Extension()>
    Public Sub DisposeChildren(control As Control)
        Try
            ' The children are copied into a list first, so disposing a child does not change the
            ' collection that the loop is going through.
            For Each c In control.Controls.Cast(Of Control).Select(Function(ctl) ctl).ToList()
                Dim tab = TryCast(c, TabControl)
                ' For a tab control, SelectedIndexChanged handlers are removed before the
                ' selection is reset to -1, so resetting it does not run form code on a control
                ' that is being torn down.
                If tab IsNot Nothing Then
                    RemoveSelectedIndexChangedEventHandlers(tab)
                    tab.SelectedIndex = -1
                End If
                If c.HasChildren Then c.DisposeChildren()
                ' Errors from a single child are swallowed so the remaining children are still
                ' processed. Setting c to Nothing only clears the loop variable.
                Try
                    c.UnregisterClientAction()
                    c.Dispose()
                    c = Nothing
                Catch
                End Try
            Next
            control.Controls.Clear()
            control.Update()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Detaches every SelectedIndexChanged handler from the tab control, using the reflection
    ''' lookup in RemoveEventHandlers.
    ''' </summary>
    <Extension()>
    Public Sub RemoveSelectedIndexChangedEventHandlers(tab As TabControl)
        RemoveEventHandlers(tab, "SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Removes all handlers of an event through reflection. It expects the object's type to have a
    ''' method named get_&lt;event&gt;Handler, matched case-insensitively and searched among public
    ''' and non-public, static and instance members, which returns the combined delegate. If any
    ''' lookup fails, or if the delegate is not a plain EventHandler, nothing is removed.
    ''' </summary>
    <Extension>
    Public Sub RemoveEventHandlers(obj As Object, eventName As String)

        If obj Is Nothing Then Exit Sub

        Dim objType As Type = obj.GetType()
        ' Example: eventName "SelectedIndexChanged" makes the method looked up
        ' "get_SelectedIndexChangedHandler".
        Dim fieldName As String = String.Format("get_{0}Handler", eventName)

        Dim flags As BindingFlags = BindingFlags.IgnoreCase Or
        BindingFlags.Instance Or
        BindingFlags.Static Or
        BindingFlags.Public Or
        BindingFlags.NonPublic

        Dim fieldInfo = objType.GetMethod(fieldName, flags)
        If fieldInfo Is Nothing Then Exit Sub

        Dim eventHandlers = TryCast(fieldInfo.Invoke(obj, Nothing), EventHandler)
        If eventHandlers Is Nothing Then Exit Sub

        ' Each delegate in the invocation list is removed on its own through EventInfo. Removing
        ' the combined delegate in one call would only work if it exactly matched what is stored.
        Dim eventHandlerList As [Delegate]() = eventHandlers.GetInvocationList()
        If eventHandlerList Is Nothing Then Exit Sub

        Dim eventInfo As EventInfo = objType.GetEvent(eventName, flags)
        If eventInfo Is Nothing Then Exit Sub

        For Each eventHandler In eventHandlerList
            eventInfo.RemoveEventHandler(obj, eventHandler)
        Next

    End Sub

    ''' <summary>
    ''' Returns a new table that has the source's column names and types, but not its constraints or
    ''' expressions, and holds only the rows that match the DataTable.Select filter expression.
    ''' </summary>
    <Extension()>
    Public Function SelectToDT(datatable As DataTable, selection As String) As DataTable
        Dim result = New DataTable()

        For Each Column As DataColumn In datatable.Columns
            result.Columns.Add(Column.ColumnName, Column.DataType)
        Next

        result.AcceptChanges()

        For Each Row As DataRow In datatable.Select(selection)
            ' ImportRow copies each row's values into the new table. The AcceptChanges that
            ' follows marks every copied row Unchanged.
            result.ImportRow(Row)
        Next

        result.AcceptChanges()

        Return result
    End Function

    ''' <summary>
    ''' Returns ifCant for a Nothing or empty source; otherwise the LINQ Max. Count() walks the
    ''' whole sequence once before Max walks it again.
    ''' </summary>
    <Extension()>
    Public Function GetMax(Of T)(source As IEnumerable(Of T), ifCant As T) As T
        If source Is Nothing Then Return ifCant
        If source.Count() = 0 Then Return ifCant
        Return source.Max()
    End Function

    ''' <summary>
    ''' Returns ifCant for a Nothing or empty source; otherwise the LINQ Min. Count() walks the
    ''' whole sequence once before Min walks it again.
    ''' </summary>
    <Extension()>
    Public Function GetMin(Of T)(source As IEnumerable(Of T), ifCant As T) As T
        If source Is Nothing Then Return ifCant
        If source.Count() = 0 Then Return ifCant
        Return source.Min()
    End Function

    ''' <summary>
    ''' A SortCompare handler that orders cells numerically, so 9 comes before 10. Convert.ToString
    ''' turns a Nothing cell into an empty string, which fails to parse. If either value is not an
    ''' integer, Handled stays False and the grid falls back to its default comparison.
    ''' </summary>
    <Extension()>
    Public Sub SortCompareInt(sender As Object, e As DataGridViewSortCompareEventArgs)
        Dim n1 As Integer
        Dim n2 As Integer
        If Integer.TryParse(Convert.ToString(e.CellValue1), n1) AndAlso Integer.TryParse(Convert.ToString(e.CellValue2), n2) Then
            If n1 = n2 Then e.SortResult = 0
            If n1 > n2 Then e.SortResult = 1
            If n1 < n2 Then e.SortResult = -1
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A SortCompare handler that orders cells as dates. It sets SortResult from DateTime.Compare
    ''' only when both cell texts parse; otherwise the default comparison applies.
    ''' </summary>
    <Extension()>
    Public Sub SortCompareDate(sender As Object, e As DataGridViewSortCompareEventArgs)

        Dim d1 As DateTime
        Dim d2 As DateTime
        If DateTime.TryParse(e.CellValue1.ToString(), d1) AndAlso DateTime.TryParse(e.CellValue2.ToString(), d2) Then
            e.SortResult = DateTime.Compare(d1, d2)
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Adds each object array in the list as a new row; each array's items fill the columns in
    ''' order.
    ''' </summary>
    <Extension()>
    Public Sub AddRange(row As DataRowCollection, cell As List(Of Object()))
        For Each cl In cell
            row.Add(cl)
        Next
    End Sub

    ''' <summary>
    ''' Casts the interface to a concrete Dictionary before delegating. The instance passed in must
    ''' therefore really be a Dictionary(Of TKey, TValue).
    ''' </summary>
    <Extension()>
    Public Function ToDataTable(Of TKey, TValue)(dict As IDictionary(Of TKey, TValue)) As DataTable
        Return ToDataTable(CType(dict, Dictionary(Of TKey, TValue)))
    End Function

    ''' <summary>
    ''' Builds a two-column table named Key and Value, typed from the generic arguments, with one
    ''' row per pair in enumeration order. All rows are left Unchanged.
    ''' </summary>
    <Extension()>
    Public Function ToDataTable(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue)) As DataTable
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("Key", GetType(TKey))
        dt.Columns.Add("Value", GetType(TValue))
        dt.AcceptChanges()
        For Each kv In dict
            dt.Rows.Add(New Object() {kv.Key, kv.Value})
        Next
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Gives callers with an Integer-to-String dictionary a non-generic entry point that goes to
    ''' the generic overload.
    ''' </summary>
    <Extension()>
    Public Function ToDataTable(dict As Dictionary(Of Integer, String)) As DataTable
        Return ToDataTable(Of Integer, String)(dict)
    End Function

    ''' <summary>
    ''' Removes each given row from the collection one by one. DataRowCollection.Remove takes the
    ''' row out of the table at once instead of marking it Deleted.
    ''' </summary>
    <Extension()>
    Public Sub RemoveRange(ByRef rows As DataRowCollection, toremove As DataRow())
        For i = 0 To toremove.Count() - 1
            rows.Remove(toremove(i))
        Next
    End Sub


    ''' <summary>
    ''' <para>Retorna um array sem o valor especificado</para>
    ''' <para>Usado, por exemplo, no EnturmacoesForm.vb: EfectuaInscricaoTurma'</para>
    ''' </summary>
    <Extension()>
    Public Function Remove(Of T)(array As Array, value As T) As T()
        Dim temp = New ArrayList(array)
        temp.Remove(value)
        Return temp.ToArray(value.GetType())
    End Function

    <Extension()>
    Public Sub RemoveAll(Of T)(ByRef array As Array, value As T())
        Dim tmp = array
        For Each v In value
            tmp = tmp.Remove(v)
        Next
        array = tmp
    End Sub

    <Extension()>
    Public Sub RemoveAll(Of T)(ByRef array As T(), predicate As Func(Of T, Boolean))
        Dim temp As Array = array
        temp.RemoveAll(array.Where(predicate).ToArray())
        array = temp
    End Sub

    ''' <summary>
    ''' <para>Não ordena DT e sim retorna DV, basta adicionar o .ToTable()</para>
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="column"></param>
    ''' <returns>
    ''' <para>Usa-se: dt = dt.OrderBy(column, asc);</para>
    ''' <para>Também usa-se, por exemplo, no RelAssinaturasForm.vb: OrdenaFaltosos</para>
    ''' </returns>
    <Extension()>
    Public Function Sort(dt As DataTable, column As String, Optional orderByAsc As Boolean = True) As DataView
        ' The column argument goes straight into the DataView sort expression with ASC or DESC
        ' appended, so "Nome" becomes "Nome ASC". The source table itself is not reordered.
        Return New DataView(dt) With {
            .Sort = column & If(orderByAsc, " ASC", " DESC")
        }
    End Function


    ''' <summary>
    ''' Replaces the caller's table variable with a new, sorted copy made by DataView.ToTable.
    ''' References to the old table held elsewhere keep the old order.
    ''' </summary>
    <Extension()>
    Public Sub OrderBy(ByRef dt As DataTable, column As String, asc As Boolean)
        dt = dt.Sort(column, asc).ToTable()
        dt.AcceptChanges()
    End Sub


    ''' <summary>
    ''' <para>Retorna a Tags das linhas selecionadas de um Datagrid</para>
    ''' <para>Usado, por exemplo, no ConstituicaoTurmaForm.vb: AlteraLocalidade'</para>
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="rows"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function GetTags(Of T)(rows As DataGridViewRowCollection) As List(Of T)
        Dim tags As New List(Of T)
        For Each row As DataGridViewRow In rows
            tags.Add(CType(row.Tag, T))
        Next
        Return tags
    End Function

    ''' <summary>
    ''' <para>Usado, por exemplo, no RegistoMatriculaForm.vb: CreateContextMenu's_onclick</para>
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="cells"></param>
    ''' <returns>
    ''' </returns>
    <Extension()>
    Public Function GetTags(Of T)(cells As DataGridViewSelectedCellCollection) As List(Of T)
        Dim tags As New List(Of T)
        For Each cell As DataGridViewCell In cells
            Dim row = cell.OwningRow
            tags.Add(CType(row.Tag, T))
        Next
        Return tags
    End Function

    ''' <summary>
    ''' <para>Substitui o IsIn</para>
    ''' <para>Ver exemplos em RelocaAlunoForm.vb: DoMove()</para>
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="val"></param>
    ''' <param name="values"></param>
    ''' <returns></returns>
    <Extension>
    Public Function IsIn(Of T)(val As T, ParamArray values As T()) As Boolean
        Return values.Contains(val)
    End Function

    ''' <summary>
    ''' Retorna True se pelo menos um item da lista val estiver contido no values
    ''' </summary>
    <Extension>
    Public Function IsIn(Of T)(val As List(Of T), ParamArray values As T()) As Boolean
        Return val.Intersect(values).Count > 0
    End Function

    ''' <summary>
    ''' Both bounds are inclusive: 5.IsBetween(1, 5) is True.
    ''' </summary>
    <Extension>
    Public Function IsBetween(int As Integer, min As Integer, max As Integer) As Boolean
        Return int >= min AndAlso int <= max
    End Function

    ''' <summary>
    ''' Both bounds are inclusive, as in the Integer overload.
    ''' </summary>
    <Extension>
    Public Function IsBetween(int As Double, min As Double, max As Double) As Boolean
        Return int >= min AndAlso int <= max
    End Function

    ''' <summary>
    ''' Both bounds are inclusive, as in the Integer overload.
    ''' </summary>
    <Extension>
    Public Function IsBetween(int As Long, min As Long, max As Long) As Boolean
        Return int >= min AndAlso int <= max
    End Function

    ''' <summary>
    ''' Both bounds are inclusive and the time of day is included in the comparison.
    ''' </summary>
    <Extension>
    Public Function IsBetween(int As Date, min As Date, max As Date) As Boolean
        Return int >= min AndAlso int <= max
    End Function

    ''' <summary>
    ''' Returns True when at least one of the values occurs in the list, and False when either
    ''' argument is Nothing.
    ''' </summary>
    <Extension>
    Public Function Contains(Of T)(list As IEnumerable(Of T), ParamArray values As T()) As Boolean
        If IsNothing(list) OrElse IsNothing(values) Then
            Return False
        End If
        Return list.Intersect(values).Count > 0
    End Function

    ''' <summary>
    ''' Same test as Contains but takes a sequence. Any stops at the first shared element instead of
    ''' counting them all.
    ''' </summary>
    <Extension>
    Public Function ContainsAny(Of T)(list As IEnumerable(Of T), values As IEnumerable(Of T)) As Boolean
        If IsNothing(list) OrElse IsNothing(values) Then
            Return False
        End If
        Return list.Intersect(values).Any()
    End Function

    ''' <summary>
    ''' Intersect yields distinct elements, so the count is compared with the number of values.
    ''' Example: list {1, 2} with values (1, 2) gives 2 = 2, True. Values (1, 1) give 1 against 2,
    ''' False.
    ''' </summary>
    <Extension>
    Public Function ContainsAll(Of T)(list As IEnumerable(Of T), ParamArray values As T()) As Boolean
        Return list.Intersect(values).Count = values.Count
    End Function

    ''' <summary>
    ''' Retorna zero linhas uma única linha em branco, caso haja alguma linha
    ''' retorna linha(0)
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    <Extension>
    Public Function GetFirstRow(dt As DataTable) As DataRow
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        Else
            Return dt.NewRow()
        End If
    End Function

    ''' <summary>
    ''' Replaces every occurrence of each string in find with replacement, in the order given, and
    ''' writes the result back through ByRef. Because the passes run in sequence, text produced by
    ''' an earlier replacement can be matched by a later one.
    ''' </summary>
    <Extension>
    Public Sub ChangeToChar(ByRef str As String, replacement As String, ParamArray find As String())
        For Each obj In find
            str = Replace(str, obj, replacement)
        Next
    End Sub
    <Extension>
    Public Function ReplaceMany(str As String, replacement As String, ParamArray find As String()) As String
        ' The ByRef extension updates the local copy str, which is then returned; the caller's
        ' string is not changed.
        str.ChangeToChar(replacement, find)
        Return str
    End Function

    ''' <summary>
    ''' usado na GeraFicheirosForm, coloquei nas Extesions para evitar usar o Util class
    ''' </summary>
    ''' <param name="text"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function NormComp(text As String) As String
        Dim u = New InovarServices.GLOBAL_.UtilService
        Return u.NormComp(text)
    End Function

    ''' <summary>
    ''' Turns text into a single-quoted formula literal in which quotes and line breaks become chr()
    ''' concatenations. Example: it's becomes 'it' + chr(39) + 's'. With ComPlicas False the outer
    ''' quotes are left off. Empty or Nothing text gives '' or an empty string.
    ''' </summary>
    <Extension>
    Public Function ToCrystal(text As String, Optional ComPlicas As Boolean = True) As String
        If String.IsNullOrEmpty(text) Then
            Return If(ComPlicas, "''", "")
        Else
            Dim str As String = text
            str = Replace(str, "'", "' + chr(39) + '")
            str = Replace(str, """", "' + chr(34) + '")
            ' A space followed by a line feed collapses to one space before any other line-break
            ' handling.
            str = Replace(str, " " & vbLf, " ")
            ' CRLF is replaced before lone CR and LF, so one Windows line break becomes a single
            ' chr(13) + chr(10) piece instead of two separate ones.
            str = Replace(str, vbCrLf, "' + chr(13) + chr(10) + '")
            str = Replace(str, vbCr, "' + chr(13) + '")
            str = Replace(str, vbLf, "' + chr(10) + '")
            Return If(ComPlicas, "'" & str & "'", str)
        End If
    End Function

    ''' <summary>
    ''' Adds a column of type T and fills it with value in every existing row, leaving the rows
    ''' Unchanged.
    ''' </summary>
    <Extension>
    Public Sub AddColumn(Of T)(ByRef dt As DataTable, columnName As String, value As T)
        dt.Columns.Add(columnName, GetType(T))
        dt.AcceptChanges()
        SetValue(dt, columnName, value)
    End Sub

    ''' <summary>
    ''' Writes the same value into the named column of every row and accepts the changes. A Nothing
    ''' table is ignored.
    ''' </summary>
    <Extension>
    Public Sub SetValue(ByRef dt As DataTable, column As String, value As Object)
        If Not dt Is Nothing Then
            For Each r As DataRow In dt.Rows
                r(column) = value
            Next
            dt.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Same as the previous overload, but only rows matching the DataTable.Select filter expression
    ''' are written.
    ''' </summary>
    <Extension>
    Public Sub SetValue(ByRef dt As DataTable, column As String, value As Object, filter As String)
        If Not dt Is Nothing Then
            For Each r As DataRow In dt.Select(filter)
                r(column) = value
            Next
            dt.AcceptChanges()
        End If
    End Sub


    <Extension()>
    Public Sub SetPage(ByRef dg As DataGridView, line As Integer)
        If dg.UseInternalPaging Then
            dg.CurrentPage = line \ dg.ItemsPerPage + 1
            dg.Update()
        End If
    End Sub


    ''' <summary>
    ''' Makes a cell current only if the grid has rows and columns and both indexes are within the
    ''' last valid index; otherwise the call does nothing.
    ''' </summary>
    <Extension()>
    Public Sub CellSelect(ByRef dg As DataGridView, column As Integer, row As Integer)
        Dim maxRow As Integer = dg.Rows.Count - 1
        Dim maxColumn As Integer = dg.Columns.Count - 1
        If maxRow >= 0 AndAlso maxColumn >= 0 AndAlso column <= maxColumn AndAlso row <= maxRow Then
            dg.CurrentCell = dg(column, row)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing table counts as having no rows.
    ''' </summary>
    <Extension>
    Public Function HasRows(dt As DataTable) As Boolean
        If dt Is Nothing Then
            Return False
        End If
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Removes from the text every character that occurs in the mask, then checks whether only
    ''' whitespace is left. Example: mask 00/00/0000 with text showing just the separators and
    ''' blanks gives an empty string, so the box counts as empty.
    ''' </summary>
    <Extension()>
    Public Function IsEmpty(masked As MaskedTextBox) As Boolean
        Dim str = masked.Text

        For Each ch In masked.Mask
            str = Replace(str, ch.ToString(), "")
        Next

        Return Trim(str) = ""
    End Function

    ''' <summary>
    ''' <para>Afirma se deve saltar o SelectedValueChanged.</para>
    ''' <para>Usa-se quando: (exemplo em AlocaEscolasForm.vb)</para>
    ''' <para>- Evento SelectedValueChanged é disparado várias vezes como nos combos</para>
    ''' <para>  de filtro Escola, Curso, Ano e Turma, existindo uma marca que evita</para>
    ''' <para>  o repetir desnecessário, sem que haja uma mudança efectiva.</para>
    ''' <para>- Quando o item selecionado é preenchido na load</para>
    ''' </summary>
    <Extension>
    Public Function SkipSelectedValueChanged(Of T)(ByRef combo As ComboBox, Optional canRepeatEvent As Boolean = False) As Boolean
        If Not combo.Enabled Then Return True
        If combo.SelectedItem Is Nothing Then Return True
        If Not TypeOf combo.SelectedValue Is T Then Return True


        Dim tag = combo.Tag
        ' The "-100" string stands in for a missing Tag or a forced run. It never equals a value
        ' of type T, so the handler is not skipped.
        If tag Is Nothing OrElse canRepeatEvent Then tag = "-100"

        Dim result As Boolean = Object.Equals(combo.SelectedValue, tag)
        combo.Tag = combo.SelectedValue
        Return result

    End Function

    ''' <summary>
    ''' Returns the index of the last row shown on the current page. Example: 10 per page on page 2
    ''' gives 19, capped at 14 when the grid has only 15 rows.
    ''' </summary>
    <Extension>
    Public Function LastDisplayedRowIndex(dgv As DataGridView) As Integer
        Dim max = dgv.Rows.Count() - 1
        Dim itemCount = dgv.ItemsPerPage() * dgv.CurrentPage() - 1
        Return Math.Min(max, itemCount)
    End Function

    ''' <summary>
    ''' Returns True when a cell-click handler should skip: a header click has RowIndex -1, which is
    ''' out of range, or there is no current row, or the grid is empty.
    ''' </summary>
    <Extension>
    Public Function SkipCellClick(dg As DataGridView, e As DataGridViewCellEventArgs) As Boolean
        Dim rowOutOfRange = Not IsBetween(e.RowIndex, 0, dg.Rows.Count - 1)
        Dim noCurrentRow = dg.CurrentRow Is Nothing
        Dim noRows = dg.Rows.Count = 0
        Return rowOutOfRange OrElse noCurrentRow OrElse noRows
    End Function

    ''' <summary>
    ''' Rebuilds the grid's columns from the table's columns, dividing the width equally, and then
    ''' copies the table's rows into the grid.
    ''' </summary>
    <Extension>
    Public Sub ToDataGrid(dt As DataTable, ByRef grid As DataGridView)
        grid.Columns.Clear()
        grid.Clear()

        ' The division gives a Double, which is rounded when assigned to each column's Width.
        ' Example: 500 pixels over 3 columns gives 166.67, so each column is set to 167.
        Dim width = grid.Width / dt.Columns.Count
        For Each col As DataColumn In dt.Columns
            Dim c = New DataGridViewTextBoxColumn() With {
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet,
                .DefaultHeaderCellType = GetType(DataGridViewColumnHeaderCell),
                .Frozen = False,
                .HeaderText = col.ColumnName,
                .Name = "dgt" & Replace(col.ColumnName, " ", ""),
                .ReadOnly = True,
                .Resizable = DataGridViewTriState.[False],
                .SortMode = DataGridViewColumnSortMode.NotSortable
            }
            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            c.Width = width
            grid.Columns.Add(c)
        Next

        grid.Update()

        For Each dr As DataRow In dt.Rows
            ' ItemArray is added by position, so the table's column order must match the grid
            ' columns just created.
            grid.Rows.Add(dr.ItemArray)
        Next
    End Sub


    ''' <summary>
    ''' Hides the control for timeout milliseconds on a separate thread, so the caller returns at
    ''' once. The two arguments are packed into an Object array because a parameterized thread start
    ''' takes a single argument.
    ''' </summary>
    <Extension>
    Public Sub DisableItAWhile(ByRef ctrl As Control, Optional timeout As Integer = 5000)
        Dim t As New Thread(AddressOf DisableItAWhile_Run)
        t.Start(New Object() {ctrl, timeout})

    End Sub


    ''' <summary>
    ''' Unpacks the control and timeout, hides the control, sleeps, then shows it again. Each change
    ''' is followed by Update.
    ''' </summary>
    Private Sub DisableItAWhile_Run(args As Object())
        Dim ctrl As Control = args(0)
        Dim timeout As Integer = args(1)

        ctrl.Visible = False
        ctrl.Update()

        Thread.Sleep(timeout)

        ctrl.Visible = True
        ctrl.Update()
    End Sub

    ''' <summary>
    ''' Splits the width not used by other visible columns equally among the listed column indexes.
    ''' Example: a 800-pixel grid with visible unlisted columns of 100 and 150 leaves 550; two
    ''' listed columns get 275 each.
    ''' </summary>
    <Extension()> Public Sub SetColumnsAutoSize(ByRef dgv As Gizmox.WebGUI.Forms.DataGridView, ParamArray columns As Integer())

        Dim width = 0
        Dim columnWidth = 0

        'nao executar metodo se as colunas nao forem configuradas
        If columns.Count() = 0 Then Exit Sub

        'obtem o tamanho das colums que não serão ajustadas
        width = dgv.Width
        For Each column As Gizmox.WebGUI.Forms.DataGridViewColumn In dgv.Columns
            If column.Visible = True Then
                If Not columns.Contains(column.Index) Then width -= column.Width
            End If
        Next

        ' The divisor is the number of listed indexes, including any that are hidden. Hidden
        ' listed columns are not resized, but they still reduce the share each visible listed
        ' column gets.
        columnWidth = width / columns.Count

        'aplica o novo width as columns configuradas
        For Each column As Gizmox.WebGUI.Forms.DataGridViewColumn In dgv.Columns
            If column.Visible = True Then
                If columns.Contains(column.Index) Then column.Width = columnWidth
            End If
        Next

        dgv.Update(True)

    End Sub


    ''' <summary>
    ''' DisplayMember and ValueMember are set before DataSource, so the source is bound using the
    ''' chosen members. The defaults, Key and Value, match the tables built by ToDataTable and
    ''' SetStructure.
    ''' </summary>
    <Extension>
    Public Sub SetDataSource(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, source As Object, Optional value As String = "Key", Optional display As String = "Value")
        cmb.DisplayMember = display
        cmb.ValueMember = value
        cmb.DataSource = source
    End Sub

    ''' <summary>
    ''' Same order and defaults as the ComboBox overload, applied to a grid combo column.
    ''' </summary>
    <Extension>
    Public Sub SetDataSource(ByVal cmb As Gizmox.WebGUI.Forms.DataGridViewComboBoxColumn, source As Object, Optional value As String = "Key", Optional display As String = "Value")
        cmb.DisplayMember = display
        cmb.ValueMember = value
        cmb.DataSource = source
    End Sub

    ''' <summary>
    ''' Same order and defaults as the ComboBox overload, applied to a checked list box.
    ''' </summary>
    <Extension>
    Public Sub SetDataSource(ByRef chklst As Gizmox.WebGUI.Forms.CheckedListBox, source As Object, Optional value As String = "Key", Optional display As String = "Value")
        chklst.DisplayMember = display
        chklst.ValueMember = value
        chklst.DataSource = source
    End Sub

    ''' <summary>
    ''' Reads the named column of the selected item as a String, or an empty string if it cannot.
    ''' </summary>
    <Extension>
    Public Function GetSelectedItem(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, column As String) As String
        Return cmb.GetSelectedItem(Of String)(column, "")
    End Function

    ''' <summary>
    ''' Reads the Key column of the selected item as an Integer, or 0 if it cannot.
    ''' </summary>
    <Extension>
    Public Function GetSelectedItem(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox) As Integer
        Return cmb.GetSelectedItem(Of Integer)("Key", 0)
    End Function

    ''' <summary>
    ''' Handles selected items that are a DataRow or a DataRowView and reads the named column from
    ''' them. Any other item type, a missing column or a failed conversion makes it return ifnot,
    ''' because exceptions are swallowed.
    ''' </summary>
    <Extension>
    Public Function GetSelectedItem(Of T)(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, column As String, ifnot As T) As T
        Try

            Dim row As DataRow = TryCast(cmb.SelectedItem, DataRow)
            If Not row Is Nothing AndAlso row IsNot DBNull.Value Then Return CType(row.Item(column), T)

            Dim rv As DataRowView = TryCast(cmb.SelectedItem, DataRowView)
            If Not rv Is Nothing AndAlso rv IsNot DBNull.Value Then Return CType(rv.Item(column), T)

        Catch
        End Try

        Return ifnot
    End Function

    ''' <summary>
    ''' Finds the data-source row whose ValueMember equals the cell's value in the grid combo column
    ''' and returns another column of that row. A DataView source is first copied to a table with
    ''' ToTable.
    ''' </summary>
    <Extension>
    Public Function GetSelectedItem(Of T)(row As DataGridViewRow, cmb As DataGridViewComboBoxColumn, column As String, ifnot As T) As T
        Dim dt As DataTable = TryCast(cmb.DataSource, DataTable)
        If dt Is Nothing Then dt = TryCast(cmb.DataSource, DataView)?.ToTable()
        If dt Is Nothing Then Return ifnot

        Dim value = row.Cells(cmb.Index).Value

        Dim formatDataColumn As String = "{0} = {1}"
        ' String value columns need the value quoted in the filter. Example: ValueMember Id with
        ' value 5 gives Id = 5 for a numeric column and Id = '5' for a String column.
        If dt.Columns(cmb.ValueMember).DataType Is GetType(String) Then _
            formatDataColumn = "{0} = '{1}'"

        Dim rows = dt.Select(formatDataColumn.FormatWith(cmb.ValueMember, value))
        If rows.Length = 0 Then Return ifnot

        Return CType(rows(0).Item(column), T)

    End Function

    ''' <summary>
    ''' Retorna o DisplayValue automaticamente
    ''' </summary>
    ''' <returns></returns>
    <Extension>
    Public Function GetDisplayValue(Of TValue, TDisplay)(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, value As TValue, ifCant As TDisplay) As TDisplay

        Dim dataTable As DataTable = TryCast(cmb.DataSource, DataTable)

        If dataTable Is Nothing Then
            dataTable = TryCast(cmb.DataSource, DataView)?.ToTable()
        End If
        If dataTable Is Nothing Then Return ifCant

        For Each row As DataRow In dataTable.Rows
            If Object.Equals(row(cmb.ValueMember), value) Then Return CType(row(cmb.DisplayMember), TDisplay)
        Next
        Return ifCant
    End Function


    ''' <summary>
    ''' Copies the grid to a table that uses column Names. Repeated names get a numeric suffix: two
    ''' columns named Nome become Nome and Nome_2, and a third becomes Nome_3.
    ''' </summary>
    <Extension>
    Public Function ToDataTable(dgv As DataGridView, Optional hiddenColumnsToo As Boolean = True) As DataTable
        Dim dt As New DataTable

        ' Store count of same HeaderText
        Dim headers As New Dictionary(Of String, Integer)

        For Each dc As DataGridViewColumn In dgv.Columns

            If hiddenColumnsToo OrElse dc.Visible Then
                Dim columnName = dc.Name

                If headers.ContainsKey(columnName) Then
                    headers(columnName) += 1
                Else
                    headers(columnName) = 1
                End If

                If headers(columnName) > 1 Then columnName &= "_" & headers(columnName)

                ' A column with no ValueType is created as String.
                dt.Columns.Add(columnName, If(dc.ValueType Is Nothing, GetType(String), dc.ValueType))
            End If

        Next

        dt.AcceptChanges()

        For Each dgr As DataGridViewRow In dgv.Rows
            Dim row As New List(Of Object)
            For Each dgc As DataGridViewCell In dgr.Cells
                ' Cells use the same visibility test as the columns, so each row array lines up
                ' with the table's columns.
                If hiddenColumnsToo OrElse dgc.OwningColumn.Visible Then row.Add(dgc.Value)
            Next
            dt.Rows.Add(row.ToArray())
        Next

        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' Similar ao ToDataTable, contudo usa o HeaderText como nome das colunas. Também podemos
    ''' filtrar as colunas que desejar exclusão, como em caso de imagens, por exemplo.
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <param name="hiddenColumnsToo"></param>
    ''' <param name="toExcludeColumnNames">
    ''' List of ColumnNames
    ''' </param>
    ''' <returns></returns>
    <Extension>
    Public Function ToDataTableByHeaderText(dgv As DataGridView, Optional hiddenColumnsToo As Boolean = True, Optional toExcludeColumnNames As List(Of String) = Nothing) As DataTable
        Dim dt As New DataTable
        Dim headers As New Dictionary(Of String, Integer)

        If toExcludeColumnNames Is Nothing Then toExcludeColumnNames = New List(Of String)

        For Each vdc As DataGridViewColumn In dgv.Columns
            If Not hiddenColumnsToo AndAlso Not vdc.Visible Then Continue For
            If toExcludeColumnNames.Contains(vdc.Name) Then Continue For
            If TypeOf vdc Is DataGridViewImageColumn Then Continue For

            Dim columnName = vdc.HeaderText

            If headers.ContainsKey(columnName) Then
                headers(columnName) += 1
            Else
                headers(columnName) = 1
            End If

            If headers(columnName) > 1 Then columnName &= "_" & headers(columnName)

            dt.Columns.Add(columnName, If(vdc.ValueType Is Nothing, GetType(String), vdc.ValueType))
        Next

        dt.AcceptChanges()

        For Each dgr As DataGridViewRow In dgv.Rows
            Dim row As New List(Of Object)
            For Each dgc As DataGridViewCell In dgr.Cells
                ' Cells are filtered by the same three rules as the columns above, so each row
                ' array matches the column list.
                If TypeOf dgc Is DataGridViewImageCell Then Continue For

                Dim vdc = dgv.Columns(dgc.ColumnIndex)
                If Not hiddenColumnsToo AndAlso Not vdc.Visible Then Continue For
                If toExcludeColumnNames.Contains(vdc.Name) Then Continue For

                row.Add(dgc.Value)
            Next
            dt.Rows.Add(row.ToArray())
        Next

        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' <para>Retorna um DataTable dos ListView.SubItens em formato de String</para> 
    ''' </summary>
    ''' <param name="lstv">O controlo ListView</param>
    ''' <returns>Um DataTable string com títulos das Columns</returns>
    <Extension>
    Public Function ToDataTable(lstv As ListView) As DataTable
        Dim dt As New DataTable

        Dim headers As New Dictionary(Of String, Integer)

        For Each header As ColumnHeader In lstv.Columns
            Dim column As String = header.Text
            If headers.ContainsKey(column) Then
                headers(column) += 1
            Else
                headers(column) = 1
            End If

            If headers(column) > 1 Then column &= "_" & headers(column)
            dt.Columns.Add(column, GetType(String))
        Next

        dt.AcceptChanges()

        For Each lstvx As ListViewItem In lstv.Items
            Dim row As New List(Of String)

            For Each lstsub As ListViewItem.ListViewSubItem In lstvx.SubItems
                row.Add(lstsub.Text)
            Next

            dt.Rows.Add(row.ToArray())
        Next

        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' <para>Esta Extesion é útil para mapear os componentes existentes dentro do itemPanel de ListView</para> 
    ''' </summary>
    ''' <typeparam name="T">Tipo do controlo do panel</typeparam>
    ''' <param name="item">item da lista</param>
    ''' <returns></returns>
    <Extension()>
    Public Function TryCastObjectPanelTo(Of T As {Class, Gizmox.WebGUI.Forms.Control})(item As ListViewItem) As T

        Dim lp As ListViewPanelItem = TryCast(item, ListViewPanelItem)
        If lp Is Nothing Then Return Nothing
        Return TryCast(lp.Panel, T)

    End Function


    ''' <summary>
    ''' Merges all dictionaries into a new one. The dics are applied in order and later ones
    ''' overwrite earlier keys; dic is applied last, so its values always win. Example: dic {1: a}
    ''' with dics {1: b, 2: c} gives {1: a, 2: c}.
    ''' </summary>
    <Extension()>
    Public Function Union(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), ByVal ParamArray dics As Dictionary(Of TKey, TValue)()) As Dictionary(Of TKey, TValue)
        Dim temp As New Dictionary(Of TKey, TValue)
        For Each d In dics
            For Each kv In d
                temp(kv.Key) = kv.Value
            Next
        Next

        For Each kv In dic
            temp(kv.Key) = kv.Value
        Next

        Return temp
    End Function

    ''' <summary>
    ''' Reads pairValues as alternating column name and Type, for example {"Id", GetType(Integer),
    ''' "Nome", GetType(String)}, and returns an empty table with those columns.
    ''' </summary>
    <Extension()>
    Public Function BuildDataTable(pairValues() As Object) As DataTable
        Dim dt As New DataTable
        For x As Integer = 0 To pairValues.Count - 1 Step 2
            dt.Columns.Add(pairValues(x).ToString(), CType(pairValues(x + 1), Type))
        Next
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Builds an empty table with one column per name and Type pair, in sequence order.
    ''' </summary>
    <Extension()>
    Public Function ToDataTable(pairs As IEnumerable(Of Tuple(Of String, Type))) As DataTable
        Dim dt As New DataTable
        For Each p In pairs
            dt.Columns.Add(p.Item1, p.Item2)
        Next
        dt.AcceptChanges()
        Return dt
    End Function


    ''' <summary>
    ''' <para>Se Value iguais retorna selecionado</para>
    ''' <para>Usado, por exemplo, no ListasMatriculasForm:AplicaFiltros</para>
    ''' </summary>
    ''' <returns></returns>
    <Extension()>
    Public Function GetCheckedItemsValue(Of T)(ByVal chkListBox As CheckedListBox, column As String) As List(Of T)
        Dim checkedValues As New List(Of T)
        For Each itens As DataRowView In chkListBox.CheckedItems
            checkedValues.Add(itens.Item(column))
        Next
        Return checkedValues

    End Function

    ''' <summary>
    ''' <para>Usado, por exemplo, no LibraryForm:Load no evento de click do botão Filtra</para>
    ''' <para>Se não existir, for nulo ou db null retorna o valor de ifCant</para>
    ''' </summary>
    <Extension>
    Public Function [Try](Of T)(drv As DataRowView, column As String, ifCant As T) As T
        If drv Is Nothing Then Return ifCant
        If drv.Item(column) Is Nothing Then Return ifCant
        If drv.Item(column) Is DBNull.Value Then Return ifCant
        Return CType(drv.Item(column), T)
    End Function

    ''' <summary>
    ''' Returns ifCant when nothing is selected; otherwise SelectedValue converted to T.
    ''' </summary>
    <Extension>
    Public Function GetValue(Of T)(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, ifCant As T) As T
        If cmb.SelectedItem Is Nothing Then Return ifCant
        Return CType(cmb.SelectedValue, T)

    End Function

    ''' <summary>
    ''' Converte true ou false em numero para guardar em bd
    ''' </summary>
    ''' <param name="bool">boolean a ser convertido</param>
    ''' <returns>integer 0 ou 1</returns>
    <Extension()>
    Public Function ToInt(bool As Boolean) As Integer
        Return If(bool, 1, 0)
    End Function


    ''' <summary>
    ''' Closes and disposes every stream in the list, then empties the list so that none of the
    ''' disposed streams stay in it.
    ''' </summary>
    <Extension()>
    Public Sub Clean(ByRef list As List(Of IO.Stream))
        For Each str As System.IO.Stream In list
            str.Close()
            str.Dispose()
        Next
        list.Clear()
    End Sub

    ''' <summary>
    ''' Note the argument order: the row index comes first here, while the grid indexer takes the
    ''' column first.
    ''' </summary>
    <Extension()>
    Public Sub AddValue(ByRef dg As DataGridView, row As Integer, column As Integer, value As Object)
        dg.Item(column, row).Value = value
    End Sub

    ''' <summary>
    ''' Writes the same value into the given column index of every row.
    ''' </summary>
    <Extension()>
    Public Sub SetValue(ByRef dg As DataGridView, column As Integer, value As Object)
        For Each row As DataGridViewRow In dg.Rows
            row.Cells(column).Value = value
        Next
    End Sub

    ''' <summary>
    ''' Reads the named column from a DataRow or DataRowView selection; any other selection returns
    ''' ifnot. Unlike the combo version, conversion errors are not caught.
    ''' </summary>
    <Extension()>
    Public Function GetSelectedItem(Of T)(lb As ListBox, column As String, ifnot As T) As T

        Dim row As DataRow = TryCast(lb.SelectedItem, DataRow)
        If row IsNot Nothing Then
            Return CType(row.Item(column), T)
        End If

        Dim drw As DataRowView = TryCast(lb.SelectedItem, DataRowView)
        If drw IsNot Nothing Then
            Return CType(drw.Item(column), T)
        End If

        Return ifnot
    End Function

    ''' <summary>
    ''' <para>Automaticly dispose that needed</para>
    ''' </summary>
    <Extension>
    Public Sub [ForEach](Of T)(list As IEnumerable(Of T), action As Action(Of T))
        Using e = list.GetEnumerator()
            While e.MoveNext()
                action(e.Current)
            End While
        End Using
        action = Nothing
    End Sub

    ''' <summary>
    ''' Example: c.ToDictionary(Of Integer, String)()
    ''' </summary>
    <Extension>
    Public Function ToDictionary(Of TKey, TValue)(pairValues() As Object) As Dictionary(Of TKey, TValue)
        Dim d As New Dictionary(Of TKey, TValue)
        For x As Integer = 0 To pairValues.Count - 1 Step 2
            d(CType(pairValues(x), TKey)) = CType(pairValues(x + 1), TValue)
        Next
        Return d
    End Function


    ''' <summary>
    ''' Returns an empty table with the same columns and constraints as the source.
    ''' </summary>
    <Extension>
    Public Function GetSchema(dt As DataTable) As DataTable
        Dim dtClone = dt.Clone()
        dtClone.Rows.Clear()
        dtClone.AcceptChanges()
        Return dtClone
    End Function

    ''' <summary>
    ''' Returns the row at index Count - 1, so the table must have at least one row.
    ''' </summary>
    <Extension>
    Public Function GetLastRow(ByRef dt As DataTable) As DataRow
        Return dt.Rows(dt.Rows.Count - 1)
    End Function

    ''' <summary>
    ''' Merges each table of the data set into dt in order. When ignoreEmptys is True, tables
    ''' without rows are skipped.
    ''' </summary>
    <Extension>
    Public Sub Merge(ByRef dt As DataTable, ds As DataSet, Optional ignoreEmptys As Boolean = True)
        For Each table As DataTable In ds.Tables
            If ignoreEmptys AndAlso Not table.HasRows Then Continue For
            dt.Merge(table)
        Next
    End Sub


    <Extension>
    Public Sub AddItem(ByRef combo As ComboBox, item As String)
        combo.Items.Add(item)
    End Sub

    ''' <summary>
    ''' Sizes the grid to all its rows, taking the first row's height for every row, plus the header
    ''' and 5 pixels. Example: 4 rows of 22 with a 25-pixel header give 118. An empty grid shrinks
    ''' to header plus 5.
    ''' </summary>
    <Extension>
    Public Sub SetAutoHeight(ByRef dg As DataGridView)
        Dim rowHeight As Integer = 0
        If dg.Rows.Count > 0 Then rowHeight = dg.Rows(0).Height
        dg.Height = dg.Rows.Count * rowHeight + dg.ColumnHeadersHeight + 5
        dg.Update()
    End Sub

    ''' <summary>
    ''' Sets the panel's height to the sum of all child heights. Margins are not counted, and hidden
    ''' children are counted too.
    ''' </summary>
    <Extension>
    Public Sub SetAutoHeight(ByRef fpnl As FlowLayoutPanel)
        Dim sumControlsHeight As Integer = 0
        For Each ctrl As Control In fpnl.Controls
            sumControlsHeight += ctrl.Height
        Next
        fpnl.Height = sumControlsHeight
        fpnl.Update()
    End Sub

    ''' <summary>
    ''' Sets the panel's height to the sum of all child heights. Margins are not counted, and hidden
    ''' children are counted too.
    ''' </summary>
    <Extension>
    Public Sub SetAutoHeight(ByRef pnl As Panel)
        Dim sumControlsHeight As Integer = 0
        For Each ctrl As Control In pnl.Controls
            sumControlsHeight += ctrl.Height
        Next
        pnl.Height = sumControlsHeight
        pnl.Update()
    End Sub


    ''' <summary>
    ''' Sets the panel's width to its widest child. A panel with no children is left unchanged.
    ''' </summary>
    <Extension>
    Public Sub SetAutoWidth(ByRef fpnl As FlowLayoutPanel)
        Dim width As New List(Of Integer)
        For Each ctrl As Control In fpnl.Controls
            width.Add(ctrl.Width)
        Next
        If width.Any() Then
            fpnl.Width = width.Max()
            fpnl.Update()
        End If
    End Sub

    ''' <summary>
    ''' Only visible children count. Each adds its height and top and bottom margins, plus 2 pixels
    ''' for each of the three, so a 20-pixel control with margins of 3 adds 32.
    ''' </summary>
    <Extension>
    Public Sub SetAutoHeightControlsVisibles(ByRef fpnl As FlowLayoutPanel)
        Dim sumControlsHeight As Integer = 0
        For Each ctrl As Control In fpnl.Controls
            If ctrl.Visible Then sumControlsHeight += ctrl.Height + 2
            If ctrl.Visible Then sumControlsHeight += ctrl.Margin.Top + 2
            If ctrl.Visible Then sumControlsHeight += ctrl.Margin.Bottom + 2
        Next
        fpnl.Height = sumControlsHeight
        fpnl.Update()
    End Sub

    ''' <summary>
    ''' Returns the pairs as tuples in the dictionary's enumeration order.
    ''' </summary>
    <Extension>
    Public Function ToTuple(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue)) As List(Of Tuple(Of TKey, TValue))
        Dim items As New List(Of Tuple(Of TKey, TValue))
        For Each kv As KeyValuePair(Of TKey, TValue) In dict
            items.Add(Tuple.Create(kv.Key, kv.Value))
        Next
        Return items
    End Function


    ''' <summary>
    ''' The non-zero Integer is converted to its String form on return, so 7 gives "7".
    ''' </summary>
    <Extension>
    Public Function IfZeroReturnEmpty(val As Integer) As String
        If val = 0 Then Return ""
        Return val
    End Function

    ''' <summary>
    ''' Adds 50 to each channel, capped at 255, so (220, 100, 0) becomes (255, 150, 50). FromArgb
    ''' with three components makes the result fully opaque, whatever the input's alpha.
    ''' </summary>
    <Extension()>
    Public Function LightenColor(c As Drawing.Color) As Drawing.Color
        Dim r As Integer = Math.Min(c.R + 50, 255)
        Dim g As Integer = Math.Min(c.G + 50, 255)
        Dim b As Integer = Math.Min(c.B + 50, 255)
        Return Drawing.Color.FromArgb(r, g, b)
    End Function

    ''' <summary>
    ''' Selects the first tab page, in TabPages order, whose Visible is True. If none is visible,
    ''' the selection is not changed.
    ''' </summary>
    <Extension>
    Public Sub SelectedFirstVisibleItem(ByRef tab As TabControl)
        For Each tabpage As TabPage In tab.TabPages
            If tabpage.Visible Then
                tab.SelectedItem = tabpage
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selects the first tab page, in TabPages order, whose Enabled is True. If none is enabled,
    ''' the selection is not changed.
    ''' </summary>
    <Extension>
    Public Sub SelectedFirstEnabledItem(ByRef tab As TabControl)
        For Each tabpage As TabPage In tab.TabPages
            If tabpage.Enabled Then
                tab.SelectedItem = tabpage
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nothing gives an empty string; otherwise the date is formatted by the Dates helper.
    ''' </summary>
    <Extension>
    Public Function To_ddmmyyyyhhmmss(data As Date?) As String
        If data Is Nothing Then Return ""
        Dim d As Date
        Date.TryParse(data.Value, d)
        Return InovarMais.Core.Extensions.Dates.To_ddmmyyyyhhmmss(d)
    End Function

    ''' <summary>
    ''' Returns an empty string for dates the Dates helper rejects and for any time on 1900-01-01.
    ''' Only the date part is compared, so 1900-01-01 08:00 is also treated as empty.
    ''' </summary>
    <Extension>
    Public Function IfDefaultDateReturnEmpty(data As Date) As String

        If Not InovarMais.Core.Extensions.Dates.IsDate(data) Then Return ""

        Dim d As Date
        Date.TryParse(data, d)

        Dim newDate As New Date(d.Year, d.Month, d.Day)
        If newDate = New Date(1900, 1, 1) Then Return ""

        Return InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(d)

    End Function

    ''' <summary>
    ''' For an empty source, Nothing is returned as an Integer, which is 0. Otherwise the result is
    ''' the largest selector value.
    ''' </summary>
    <Extension>
    Public Function GetMax(Of TSource)(source As IEnumerable(Of TSource), selector As Func(Of TSource, Integer)) As Integer
        If source.Count() = 0 Then Return Nothing
        Return source.Max(selector)
    End Function

    ''' <summary>
    ''' Starts with one copy and then appends counter more, so the result holds counter + 1 copies:
    ''' Repeat("ab", 2) gives "ababab".
    ''' </summary>
    <Extension>
    Public Function Repeat(value As String, counter As Integer) As String
        Dim rtn As String = value
        For i As Integer = 1 To counter
            rtn &= value
        Next
        Return rtn
    End Function

    ''' <summary>
    ''' Reads the named column of the first row. An empty sequence or a Nothing cell returns ifCant.
    ''' </summary>
    <Extension>
    Public Function TryFirstCell(Of T)(dr As IEnumerable(Of DataRow), column As String, ifCant As T) As T
        If dr.Count = 0 Then Return ifCant
        Dim row As DataRow = dr.First()
        If row(column) Is Nothing Then Return ifCant
        Return CType(row(column), T)
    End Function

    ''' <summary>
    ''' Creates the default Key as Integer and Value as String columns used by the SetDataSource
    ''' defaults.
    ''' </summary>
    <Extension>
    Public Sub SetStructure(ByRef dt As DataTable)
        dt.SetStructure(Of Integer, String)()
    End Sub

    <Extension>
    Public Sub SetStructure(Of TKey, TValue)(ByRef dt As DataTable)
        dt.Columns.Add("Key", GetType(TKey))
        dt.Columns.Add("Value", GetType(TValue))
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Sets the ReadOnly flag of every column named by the Dates helper's DataTables.ColumnNames,
    ''' then accepts changes.
    ''' </summary>
    <Extension>
    Public Sub ColumnsAsReadOnly(ByRef dt As DataTable, Optional [readOnly] As Boolean = True)
        For Each c In InovarMais.Core.Extensions.Data.DataTables.ColumnNames(dt)
            dt.Columns(c).ReadOnly = [readOnly]
        Next
        dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Returns the tag from the current row from a datagridview, optionally you can set the direct row index
    ''' </summary>
    <Extension>
    Public Function CurrentTag(Of T)(dg As DataGridView, Optional rowIndex As Integer = -1) As T
        If dg.Rows.Count = 0 Then Return Nothing
        If Not rowIndex.IsBetween(-1, dg.Rows.Count - 1) Then Return Nothing
        Dim row As DataGridViewRow = dg.CurrentRow
        If rowIndex >= 0 Then row = dg.Rows(rowIndex)
        If row Is Nothing Then Return Nothing
        If row.Tag Is Nothing Then Return Nothing
        Return CType(row.Tag, T)
    End Function

    ''' <summary>
    ''' Replaces the caller's reference with the record built by NewFromXML from the XML text.
    ''' </summary>
    <Extension>
    Public Sub FromXML(Of T As {RecordBase(Of T), New})(ByRef table As RecordBase(Of T), xml As String)
        table = CType(table.NewFromXML(xml), RecordBase(Of T))
    End Sub

    ''' <summary>
    ''' Returns an empty string when start is below 1 or length exceeds the whole string's length.
    ''' Otherwise Mid returns up to length characters, so TryMid("abcdef", 5, 4) gives "ef".
    ''' </summary>
    <Extension>
    Public Function TryMid(str As String, start As Integer, length As Integer) As String
        If start < 1 Then Return ""
        If length > str.Length Then Return ""
        Return Mid(str, start, length)
    End Function

    ''' <summary>
    ''' On (value as T, ...) values is reversed
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="values"></param>
    ''' <returns></returns>
    <Extension>
    Public Function ToStack(Of T)(values As IEnumerable(Of T)) As Stack(Of T)
        Dim temp As New Stack(Of T)
        For i As Integer = values.Count - 1 To 0 Step -1
            temp.Push(values(i))
        Next
        Return temp
    End Function

    ''' <summary>
    ''' Pops up to length items in top-first order and stops early when the stack runs out, so the
    ''' result can be shorter than length.
    ''' </summary>
    <Extension>
    Public Function Pop(Of T)(ByRef stack As Stack(Of T), Optional length As Integer = 1) As IEnumerable(Of T)
        Dim temp As New List(Of T)
        For index As Integer = 1 To length
            If stack.Count = 0 Then Exit For
            temp.Add(stack.Pop())
        Next
        Return temp
    End Function


    ''' <summary>
    ''' Nota:
    ''' Deve registar __doPostBack('my-id-', '');
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="postBackId"></param>
    ''' <param name="work"></param>
    <Extension>
    Public Sub IfCustomPostBackDo(page As System.Web.UI.Page, postBackId As String, work As Action)
        If GetPostBackEventArgument(page) = postBackId AndAlso Not work Is Nothing Then work()
    End Sub


    ''' <summary>
    ''' Nota:
    ''' deve registar __doPostBack('my-id-', '');
    ''' </summary>
    <Extension>
    Public Sub IfCustomPostBackDo(page As System.Web.UI.Page, postBackSource As String, work As Action(Of String))
        If GetPostBackEventTarget(page) = postBackSource AndAlso Not work Is Nothing Then
            work(GetPostBackEventArgument(page))
        End If
    End Sub

    ''' <summary>
    ''' Page.Request(key) searches the query string, form, cookies and server variables. A missing
    ''' value becomes an empty string.
    ''' </summary>
    <Extension>
    Public Function GetPostBackEventArgument(page As System.Web.UI.Page) As String
        If page.Request("__EVENTARGUMENT") Is Nothing Then Return ""
        Return page.Request("__EVENTARGUMENT")
    End Function

    ''' <summary>
    ''' Same lookup for __EVENTTARGET; a missing value becomes an empty string.
    ''' </summary>
    <Extension>
    Public Function GetPostBackEventTarget(page As System.Web.UI.Page) As String
        If page.Request("__EVENTTARGET") Is Nothing Then Return ""
        Return page.Request("__EVENTTARGET")
    End Function

    ''' <summary>
    ''' When value already falls on weekDay, the search through the Dates helper starts from the
    ''' following day; otherwise it starts from value itself.
    ''' </summary>
    <Extension>
    Public Function GetOfNextWeek(value As Date, weekDay As System.DayOfWeek) As Date
        Return If(value.DayOfWeek = weekDay, InovarMais.Core.Extensions.Dates.GetNext(value.AddDays(1), weekDay), InovarMais.Core.Extensions.Dates.GetNext(value, weekDay))
    End Function

    ''' <summary>
    ''' T must be an enum type for Enum.GetName. A value with no named member returns Nothing.
    ''' </summary>
    <Extension>
    Public Function GetName(Of T)(item As T) As String
        Return [Enum].GetName(GetType(T), item)
    End Function

    ''' <summary>
    ''' Removes the row from the grid it belongs to and refreshes that grid. A Nothing row is
    ''' ignored.
    ''' </summary>
    <Extension>
    Public Sub Remove(ByRef row As DataGridViewRow)
        If row Is Nothing Then Return
        Dim dg = row.DataGridView
        dg.Rows.Remove(row)
        dg.Update()
    End Sub

    ''' <summary>
    ''' Replaces only the style of the header font and keeps its family, size and unit.
    ''' </summary>
    <Extension>
    Public Sub SetHeaderFontStyle(ByRef dg As DataGridView, style As FontStyle)
        Dim font As Font = dg.ColumnHeadersDefaultCellStyle.Font
        dg.ColumnHeadersDefaultCellStyle.Font = New Drawing.Font(font.FontFamily, font.Size, style, font.Unit)
        dg.Update()
    End Sub

    ''' <summary>
    ''' Shows message in the control, then a background thread clears and hides it after 3000
    ''' milliseconds, while the caller continues.
    ''' </summary>
    <Extension>
    Public Sub ShowToast(ByRef ctrl As Control, message As String)
        ctrl.Text = message
        ctrl.Visible = True
        Dim threadTask = New Thread(New ParameterizedThreadStart(AddressOf HideToast))
        threadTask.Start(ctrl)
    End Sub

    Private Sub HideToast(ctrl As Control)
        Thread.Sleep(3000)
        ctrl.Text = ""
        ctrl.Visible = False
    End Sub

    ''' <summary>
    ''' Joins the decimal character codes with no separator, so "AB" becomes "6566".
    ''' </summary>
    <Extension>
    Public Function ToASCII(value As String) As String
        Dim result As String = ""
        result = String.Join(result, value.[Select](Function(x) Convert.ToInt32(x)))
        Return result
    End Function

    <Extension>
    Public Sub Merge(Of Tkey, TValue)(ByRef item1 As Dictionary(Of Tkey, TValue), item2 As Dictionary(Of Tkey, TValue))
        For Each kv In item2
            'Quando da conflito de Keys, o valor do item2 prevalece sobre o do item1
            item1(kv.Key) = kv.Value
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when there is no current row.
    ''' </summary>
    <Extension>
    Public Sub RemoveCurrentRow(dg As DataGridView)
        If dg.CurrentRow Is Nothing Then Return
        dg.Rows.Remove(dg.CurrentRow)
        dg.Update()
    End Sub

    ''' <summary>
    ''' Splits text into pieces of at most charsCountLimitForEachItem characters, preferring to cut
    ''' just after the last !, ? or . in each window. The number of passes is fixed by the loop
    ''' step, and the final expected piece is always taken whole.
    ''' </summary>
    <Extension>
    Public Function MidToList(text As String, charsCountLimitForEachItem As Integer) As List(Of String)
        Dim charsCount = text.Length
        If charsCount <= charsCountLimitForEachItem Then Return {text}.ToList()
        Dim separators = {"!"c, "?"c, "."c}
        ' Example: "Ola. Tudo." with a limit of 6 has length 10, so 2 pieces are expected. The
        ' first window "Ola. T" is cut after the period to give "Ola.". The second pass takes "
        ' Tudo." whole because it is the last piece.
        Dim listsCount = Math.Ceiling(charsCount / charsCountLimitForEachItem)
        Dim prevEndIndex = 0
        Dim results As New List(Of String)
        For index = 0 To charsCount - 1 Step charsCountLimitForEachItem
            Dim temp As String = TryMid(text, prevEndIndex + 1, charsCountLimitForEachItem)
            Dim lastIndexOf = temp.LastIndexOfAny(separators) + 1
            If lastIndexOf < index + charsCountLimitForEachItem AndAlso
                results.Count + 1 < listsCount Then
                results.Add(TryMid(text, prevEndIndex + 1, lastIndexOf))
                prevEndIndex += lastIndexOf
            Else
                results.Add(temp)
                prevEndIndex += temp.Length
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Gives rows alternating backgrounds, white for even indexes and light grey for odd ones, with
    ''' dim grey text in the list view's font set to regular.
    ''' </summary>
    <Extension>
    Public Sub ApplyStyle(ByRef lv As Gizmox.WebGUI.Forms.ListView)
        For Each x As Gizmox.WebGUI.Forms.ListViewItem In lv.Items
            Dim bkColor = If(x.Index Mod 2 = 0, Color.White, Color.FromArgb(240, 240, 240))
            x.BackColor = bkColor
            x.ForeColor = Color.DimGray
            x.Font = New Drawing.Font(lv.Font, FontStyle.Regular)
        Next
    End Sub


    ''' <summary>
    ''' https://www.codeproject.com/Tips/580381/With-Index-Extension-method-for-Linq
    ''' </summary>
    '''<example>
    ''' <c>
    '''    For Each itm In lb.Where(Function(t) t = "1").WithIndex
    '''        lb.SelectedIndices.Add(itm.Item1)
    '''    Next
    '''  </c>
    '''</example>
    <Extension>
    Public Function WithIndex(Of T)(values As IEnumerable(Of T)) As List(Of Tuple(Of Integer, T))
        Dim results As New List(Of Tuple(Of Integer, T))

        Dim index As Integer = 0
        For Each item As T In values
            results.Add(Tuple.Create(index, item))
            index += 1
        Next

        Return results
    End Function

    ''' <summary>
    ''' <para>If dropwdown item wispers are greather than combo width chanche </para> 
    ''' <para>dropwdown not allowed more that 1000 pixels, </para> 
    ''' </summary>
    <Extension>
    Public Sub TrySetAutoDropDownWidth(cmb As ComboBox)
        Dim dt = TryCast(cmb.DataSource, DataTable)
        If dt Is Nothing Then
            Dim dv = TryCast(cmb.DataSource, DataView)
            If dv IsNot Nothing Then
                dt = dv.ToTable()
            End If
        End If
        If dt Is Nothing Then Return


        Dim maxTextLength As Integer = 0
        For Each dr As DataRow In dt.Rows
            Dim value = dr(cmb.DisplayMember).ToString().Trim()
            If value.Length > maxTextLength Then maxTextLength = value.Length
            ' The scan stops once a text reaches 170 characters, since the width is capped at 1000
            ' pixels anyway.
            If maxTextLength >= 170 Then Exit For
        Next

        ' calculate pixels*chars, as seen 1024/170cars=6.01 pixels por char
        Dim pixelWidth As Integer = maxTextLength * 6
        If pixelWidth > 1000 Then pixelWidth = 1000

        ' The drop-down is never narrower than the combo itself. Example: a longest text of 50
        ' characters gives 300 pixels, so a 200-pixel combo gets a 300-pixel drop-down.
        If pixelWidth <= cmb.Width Then
            cmb.DropDownWidth = cmb.Width
        Else
            cmb.DropDownWidth = pixelWidth
        End If
    End Sub

    ''' <summary>
    ''' FormatWith fills the {0}, {1} placeholders in the control's current text, so "Total: {0}"
    ''' with "5" becomes "Total: 5". Once filled, the placeholders are gone, so a second call has
    ''' nothing to replace.
    ''' </summary>
    <Extension>
    Public Sub SetFormatText(ctrl As Control, ParamArray args As String())
        ctrl.Text = ctrl.Text.FormatWith(args)
    End Sub

    ''' <summary>
    ''' Same as the Control overload, applied to a grid column's header text.
    ''' </summary>
    <Extension>
    Public Sub SetFormatText(ctrl As DataGridViewColumn, ParamArray args As String())
        ctrl.HeaderText = ctrl.HeaderText.FormatWith(args)
    End Sub


    ''' <summary>
    ''' Maps each public property of the object's runtime type by name to its PropertyInfo.
    ''' </summary>
    <Extension>
    Public Function ExtractProps(Of T)(obj As T) As Dictionary(Of String, PropertyInfo)
        Return obj.GetType.GetProperties.ToDictionary(Of String, PropertyInfo)(Function(x) x.Name, Function(v) v)
    End Function

    ''' <summary>
    ''' Reading index 0 of an empty collection throws, which is caught and returns False. A first
    ''' item that is Nothing also gives False.
    ''' </summary>
    <Extension>
    Public Function Any(objCol As ComboBox.ObjectCollection) As Boolean

        Try
            Return objCol(0) IsNot Nothing
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Set tooptip text to DATAGRIDVIEW.ROW's
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="text"></param>
    <Extension>
    Public Sub ToolTipText(ByRef row As DataGridViewRow, text As String)
        For Each cell As DataGridViewCell In row.Cells
            cell.ToolTipText = text
        Next
    End Sub

    ''' <summary>
    ''' Hides All TabPage Elements
    ''' </summary>
    <Extension>
    Public Sub HideAll(ByRef tc As TabControl)
        For Each tp As TabPage In tc.TabPages
            tp.Hide()
        Next
        tc.Update()
    End Sub

    ''' <summary>
    ''' Setar a template manualmente no servidor e forçar aplicação no cliente
    ''' Contudo essa Extensao tem a recursivdade de passar a css a todos os elementos do parent
    ''' </summary>
    <Extension>
    Public Sub ForceApplyCustomTemplate(control As Control, Optional ApplyToChildControls As Boolean = True)
        For Each c As Control In control.Controls
            If c.HasChildren AndAlso ApplyToChildControls Then c.ForceApplyCustomTemplate()
            If c.CustomTemplate.Trim() = "" Then Continue For
            Styler.ForceApply(c)
        Next
        If control.CustomTemplate = "" Then Return
        Styler.ForceApply(control)
    End Sub

    ''' <summary>
    ''' Converts a regular datatime into DateTime? with value if exists
    ''' </summary>
    <Extension>
    Public Function ToNullableDate(ByVal source As String) As Date?
        Dim res As Date?
        Dim parsed As Date
        If Date.TryParse(source, parsed) Then res = parsed
        Return res
    End Function

    ''' <summary>
    ''' Out-of-range row or column indexes return Nothing. The sub-item must be a control sub-item;
    ''' the hosted control is returned as T, or Nothing if it is another type.
    ''' </summary>
    <Extension>
    Public Function GetControlAt(Of T As {Class, Control})(lv As ListView, rowIndex As Integer, columnIndex As Integer) As T

        If Not rowIndex.IsBetween(0, lv.Items.Count - 1) OrElse
           Not columnIndex.IsBetween(0, lv.Columns.Count - 1) Then Return Nothing

        Return TryCast(CType(lv.Items(rowIndex).SubItems(columnIndex), ListViewItem.ListViewSubControlItem).Control, T)

    End Function


    ''' <summary>
    ''' Replaces known school-type prefixes with abbreviations and removes a trailing ", " plus the
    ''' municipality name. Example: "Escola Básica Integrada da Ponte, Ribeira" with municipality
    ''' "Ribeira" becomes "EBI da Ponte".
    ''' </summary>
    <Extension>
    Function ReduzNomeEscolaMunicipio(ByVal nomeEscola As String, ByVal nomeMunicipio As String) As String

        If nomeEscola.StartsWith("Jardim de infância") Then nomeEscola = nomeEscola.Replace("Jardim de infância", "JI")
        If nomeEscola.StartsWith("Jardim de Infância") Then nomeEscola = nomeEscola.Replace("Jardim de Infância", "JI")
        ' The Integrada prefix is checked before the plain Escola Básica one, so such names become
        ' EBI and not EB Integrada.
        If nomeEscola.StartsWith("Escola Básica Integrada") Then nomeEscola = nomeEscola.Replace("Escola Básica Integrada", "EBI")
        If nomeEscola.StartsWith("Escola Básica") Then nomeEscola = nomeEscola.Replace("Escola Básica", "EB")
        If nomeEscola.StartsWith("Escola Secundária") Then nomeEscola = nomeEscola.Replace("Escola Secundária", "ES")
        If nomeEscola.EndsWith(", " & nomeMunicipio) Then nomeEscola = nomeEscola.Replace(", " & nomeMunicipio, "")

        Return nomeEscola
    End Function

    ''' <summary>
    ''' Removes course-level wording. Example: "Ensino Secundário, Ciências" becomes "Ciências", and
    ''' "1.º Ciclo do Ensino Básico" becomes "1.º Ciclo".
    ''' </summary>
    <Extension>
    Function ReduzNomeCursoMunicipio(ByVal nomeCurso As String) As String

        ' The longer "Ensino Secundário, " prefix is removed before the generic "Ensino " so that
        ' its comma and space are removed along with it.
        If nomeCurso.StartsWith("Ensino Secundário, ") Then nomeCurso = nomeCurso.Replace("Ensino Secundário, ", "")
        If nomeCurso.StartsWith("Ensino ") Then nomeCurso = nomeCurso.Replace("Ensino ", "")
        If nomeCurso.EndsWith(" do Ensino Básico") Then nomeCurso = nomeCurso.Replace(" do Ensino Básico", "")

        Return nomeCurso
    End Function


End Module
