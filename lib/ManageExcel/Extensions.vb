Imports System.Globalization
Imports MiniExcelLibs

Namespace ManageExcel
    Public Module Extensions

        ''' <summary>
        ''' The first sheet of an .xlsx file: the first row gives the column names exactly as
        ''' written, every other row a DataRow of text columns. Empty cells are null, dates read
        ''' as "yyyy-MM-dd" (with the time when it has one), numbers in invariant notation. A
        ''' column whose head is empty or repeated is named by its letter.
        ''' </summary>
        Public Function ExportFirstSheetToDataTable(path As String) As DataTable
            Dim dt As New DataTable()
            Dim columns As New Dictionary(Of String, String)
            Dim first As Boolean = True
            For Each row As IDictionary(Of String, Object) In MiniExcel.Query(path, useHeaderRow:=False, excelType:=ExcelType.XLSX)
                If first Then
                    For Each cell In row
                        Dim name As String = CellText(cell.Value)
                        If String.IsNullOrEmpty(name) OrElse dt.Columns.Contains(name) Then name = cell.Key
                        dt.Columns.Add(name, GetType(String))
                        columns(cell.Key) = name
                    Next
                    first = False
                    Continue For
                End If
                Dim dr As DataRow = dt.NewRow()
                For Each cell In row
                    Dim text As String = CellText(cell.Value)
                    If columns.ContainsKey(cell.Key) AndAlso Not String.IsNullOrEmpty(text) Then dr(columns(cell.Key)) = text
                Next
                dt.Rows.Add(dr)
            Next
            Return dt
        End Function

        Private Function CellText(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            If TypeOf value Is Date Then
                Dim d As Date = CDate(value)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

    End Module
End Namespace
