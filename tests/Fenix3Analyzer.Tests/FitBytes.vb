''' <summary>
''' Builds FIT files for the tests: a 14-byte header with ".FIT" and the size of the records, the
''' records, and two CRC bytes that nothing checks.
''' </summary>
Module FitBytes
    Function WriteFit(ParamArray messages As Byte()()) As String
        Dim records As Byte() = messages.SelectMany(Function(m) m).ToArray()
        Dim header As Byte() = {14, &H10, 0, 0, 0, 0, 0, 0, &H2E, &H46, &H49, &H54, 0, 0}
        BitConverter.GetBytes(records.Length).CopyTo(header, 4)
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(path, header.Concat(records).Concat({CByte(0), CByte(0)}).ToArray())
        Return path
    End Function

    ' Local type 0 as global message 20, little-endian: timestamp, lat, lon, altitude, hr,
    ' distance, speed and temperature.
    Friend ReadOnly RecordDefinition As Byte() = {&H40, 0, 0, 20, 0, 8, 253, 4, &H86, 0, 4, &H85, 1, 4, &H85, 2, 2, &H84, 3, 1, 2, 5, 4, &H86, 6, 2, &H84, 13, 1, 1}
    ReadOnly RecordSizes As Integer() = {4, 4, 4, 2, 1, 4, 2, 1}

    ' A data message of local type 0, its values in RecordDefinition's order.
    Function Record(ParamArray values As Long()) As Byte()
        Dim bytes As New List(Of Byte) From {0}
        For i = 0 To values.Length - 1
            bytes.AddRange(BitConverter.GetBytes(values(i)).Take(RecordSizes(i)))
        Next
        Return bytes.ToArray()
    End Function

    ' A track of points 1 s and 0.0001 degrees of latitude (about 11 m) apart.
    Function WriteTrack(count As Integer) As String
        Dim messages As New List(Of Byte()) From {RecordDefinition}
        For i = 0 To count - 1
            messages.Add(Record(1000000000 + i, 536870912 + 1193 * i, -1073741824, 3003, 150, 123456, 2500, -5))
        Next
        Return WriteFit(messages.ToArray())
    End Function
End Module
