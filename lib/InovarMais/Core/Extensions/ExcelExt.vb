Imports System.IO
Imports System.Runtime.CompilerServices
Imports MiniExcelLibs
Imports MiniExcelLibs.OpenXml

Namespace InovarMais.Core.Extensions
    Public Module ExcelExt

        ''' <summary>
        ''' The table as a new .xlsx workbook in memory: the column names in the first row, then
        ''' one row per DataRow. An empty sheet name gives "Sheet1".
        ''' </summary>
        <Extension>
        Public Function ExportToNewXLSXByteArrayExcel(dt As DataTable, autoFilter As Boolean, sheetName As String) As Byte()
            Using ms As New MemoryStream()
                ms.SaveAs(dt, sheetName:=If(String.IsNullOrEmpty(sheetName), "Sheet1", sheetName),
                          configuration:=New OpenXmlConfiguration With {.AutoFilter = autoFilter})
                Return ms.ToArray()
            End Using
        End Function

    End Module
End Namespace
