Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Zip archives in memory (the callers name the class alone, so it is in the global namespace).
''' </summary>
Public NotInheritable Class Zip

    ''' <summary>
    ''' A zip holding each stream, from its start, under the name at the same position.
    ''' </summary>
    Public Shared Function CompressStreamsToByteArray(streams As List(Of MemoryStream), names As List(Of String)) As Byte()
        Using ms As New MemoryStream()
            Using archive As New ZipArchive(ms, ZipArchiveMode.Create, True)
                For i As Integer = 0 To streams.Count - 1
                    Using entry As Stream = archive.CreateEntry(names(i)).Open()
                        streams(i).Position = 0
                        streams(i).CopyTo(entry)
                    End Using
                Next
            End Using
            Return ms.ToArray()
        End Using
    End Function

End Class
