Module FitHeaderRead
    Function chkFitHeader(path As String) As Integer
        'The function checks if the first encountered 12 or 14 byte Fit header is valid, and outputs the header size if valid, 0 otherwise.

        Dim bytestream As IO.FileStream
        bytestream = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)

        Dim firstbyteArray As Byte()
        ReDim firstbyteArray(0)
        Dim bytesRead As Integer

        bytesRead = bytestream.Read(firstbyteArray, 0, 1)

        ' An empty file leaves 0 here and is rejected.
        If firstbyteArray(0) <> 14 And firstbyteArray(0) <> 12 Then
            bytestream.Close()
            Return 0
        End If

        Dim restOfbyteArray As Byte()
        ' ReDim gives size-1 elements, so the rest of the header after the size byte is read. For
        ' a 14-byte header that is indexes 0 to 12. A short file leaves zeros, which fail the
        ' signature check.
        ReDim restOfbyteArray(firstbyteArray(0) - 2)
        bytesRead = bytestream.Read(restOfbyteArray, 0, restOfbyteArray.Length)

        bytestream.Close()

        ' Indexes 7 to 10 are header bytes 8 to 11, which must hold ".FIT" in ASCII.
        If Not (restOfbyteArray(7) = &H2E And restOfbyteArray(8) = &H46 And restOfbyteArray(9) = &H49 And restOfbyteArray(10) = &H54) Then
            Return 0
        End If

        ' The header size is also the offset of the first record.
        Return firstbyteArray(0)

    End Function

    Function analyzeFitFile(path As String) As Integer
        'The function walks the records of the Fit file and reads the architecture byte of each definition message
        Dim headeroffset As Integer = chkFitHeader(path)

        If headeroffset <> 0 Then

            Dim fitStream As IO.FileStream
            fitStream = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)

            Dim fitFile As Byte()
            ReDim fitFile(fitStream.Length - 1)

            Dim bytesRead As Integer

            bytesRead = fitStream.Read(fitFile, 0, fitStream.Length)

            Dim byteOffset As UInt32

            byteOffset = headeroffset

            Dim currentRecordType As Boolean

            While byteOffset >= fitFile.Length
                If fitFile(byteOffset) And &H40 Then
                    ' Skips the record header and the reserved byte to reach the architecture
                    ' byte.
                    byteOffset += 2
                    If fitFile(byteOffset) = 0 Then
                        currentRecordType = &H1 'Little Endian format
                    Else
                        currentRecordType = &H0 'Big Endian format
                    End If
                    byteOffset += 1



                End If

            End While

        End If
    End Function
End Module
