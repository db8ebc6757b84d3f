''' <summary>
''' Reads a FIT binary activity file and turns its positioned record messages into gpx track points.
''' chkFitHeader opens the file only to check the header size byte (12 or 14) and four signature
''' bytes at file offsets 8 to 11. It returns that size, which analyzeFitFile uses as the offset of
''' the first record. analyzeFitFile then loads the whole file and walks records up to the data size
''' stated in the header, keeping the latest definition for each local message type. It decodes each
''' data message against that definition with readFitValue and adds a gpx to records.Items when a
''' message of global number 20 carries both latitude and longitude.
''' </summary>
Module FitHeaderRead
    Function chkFitHeader(path As String) As Integer
        'The function checks if the first encountered 12 or 14 byte Fit header is valid, and outputs the header size if valid, 0 otherwise.

        Dim bytestream As IO.FileStream
        bytestream = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)

        Dim firstbyteArray As Byte()
        ReDim firstbyteArray(0)

        bytestream.Read(firstbyteArray, 0, 1)

        ' The first byte is the header size, so any value other than 12 or 14 rejects the file
        ' before more is read.
        If firstbyteArray(0) <> 14 And firstbyteArray(0) <> 12 Then
            bytestream.Close()
            Return 0
        End If

        Dim restOfbyteArray As Byte()
        ' The upper bound is size minus 2, so the array holds the remaining size minus 1 header
        ' bytes (13 for a 14-byte header), and index k is file offset k+1.
        ReDim restOfbyteArray(firstbyteArray(0) - 2)
        bytestream.Read(restOfbyteArray, 0, restOfbyteArray.Length)

        bytestream.Close()

        ' Indices 7 to 10 are file offsets 8 to 11, which lie inside even the 12-byte header.
        If Not (restOfbyteArray(7) = &H2E And restOfbyteArray(8) = &H46 And restOfbyteArray(9) = &H49 And restOfbyteArray(10) = &H54) Then
            Return 0
        End If

        Return firstbyteArray(0)

    End Function

    Function analyzeFitFile(path As String, records As trkClass) As Integer
        'The function walks the records of the Fit file, reads the architecture byte of each definition message and adds a gpx point for each positioned record message
        Dim headeroffset As Integer = chkFitHeader(path)

        ' On an invalid header no Return is reached, so the function yields Integer's default of
        ' 0.
        If headeroffset <> 0 Then

            Dim fitStream As IO.FileStream
            fitStream = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)

            Dim fitFile As Byte()
            ReDim fitFile(fitStream.Length - 1)

            fitStream.Read(fitFile, 0, fitStream.Length)
            fitStream.Close()

            Dim byteOffset As UInt32

            byteOffset = headeroffset

            Dim littleEndian As Boolean

            ' Header bytes 4 to 7 hold the size of the records, which the file's CRC follows.
            Dim dataEnd As Long = headeroffset + readFitValue(fitFile, 4, 4, True)

            ' The last definition of each local message type: architecture, global message number,
            ' 3 bytes a field (number, size, base type) and the size of its developer fields.
            Dim defLittleEndian(15) As Boolean
            ' Local message types are 4 bits wide, so 16 slots cover every one.
            Dim defGlobal(15) As Integer
            Dim defFields(15)() As Byte
            Dim defDevSize(15) As Integer
            Dim lastTimestamp As Long
            Dim localType As Integer
            records.Items = New ArrayList

            While byteOffset < dataEnd
                Dim recordHeader As Byte = fitFile(byteOffset)
                Dim point As gpx = Nothing
                ' Bit 7 set marks a compressed timestamp header. Bits 5 and 6 give the local type
                ' and bits 0 to 4 a 5-bit time offset.
                If recordHeader And &H80 Then
                    ' Compressed timestamp header: a data message whose time is an offset from the
                    ' last timestamp.
                    localType = (recordHeader >> 5) And &H3
                    Dim timeOffset As Integer = recordHeader And &H1F
                    ' This handles rollover of the 5-bit counter. With lastTimestamp 1000 (low
                    ' bits 8) and offset 3, it rises to 1032 and is then masked to 1024 Or 3 =
                    ' 1027.
                    If timeOffset < (lastTimestamp And &H1F) Then
                        lastTimestamp += 32
                    End If
                    lastTimestamp = (lastTimestamp And Not &H1FL) Or timeOffset
                    If defGlobal(localType) = 20 Then
                        point = New gpx
                        point.time = lastTimestamp
                    End If
                ElseIf recordHeader And &H40 Then
                    localType = recordHeader And &HF
                    ' This skips the header and reserved bytes to reach the architecture byte,
                    ' where 0 means little endian.
                    byteOffset += 2
                    If fitFile(byteOffset) = 0 Then
                        littleEndian = True 'Little Endian format
                    Else
                        littleEndian = False 'Big Endian format
                    End If
                    byteOffset += 1
                    defLittleEndian(localType) = littleEndian
                    defGlobal(localType) = readFitValue(fitFile, byteOffset, 2, littleEndian)
                    ' The byte after the 2-byte global number is the field count. With 0 fields
                    ' the array is empty, so data messages of this type read no fields.
                    ReDim defFields(localType)(3 * fitFile(byteOffset + 2) - 1)
                    Array.Copy(fitFile, byteOffset + 3, defFields(localType), 0, defFields(localType).Length)
                    ' This steps past the global number, the count byte and the 3-byte field
                    ' entries.
                    byteOffset += 3 + defFields(localType).Length
                    defDevSize(localType) = 0
                    If recordHeader And &H20 Then
                        Dim devFieldCount As Integer = fitFile(byteOffset)
                        For i = 0 To devFieldCount - 1
                            ' The size is the middle byte of each 3-byte developer field entry.
                            ' Only the total is kept, so those bytes can be skipped.
                            defDevSize(localType) += fitFile(byteOffset + 3 * i + 2)
                        Next
                        byteOffset += 1 + 3 * devFieldCount
                    End If
                    ' A definition has no data to decode, and byteOffset already points at the
                    ' next record.
                    Continue While
                Else
                    localType = recordHeader And &HF
                    If defGlobal(localType) = 20 Then
                        point = New gpx
                    End If
                End If
                ' This steps past the one-byte record header to the first field value.
                byteOffset += 1

                Dim hasLat As Boolean = False, hasLon As Boolean = False
                Dim fields As Byte() = defFields(localType)
                For i = 0 To fields.Length - 1 Step 3
                    Dim size As Integer = fields(i + 1)
                    Dim baseType As Byte = fields(i + 2)
                    Dim value As Long = readFitValue(fitFile, byteOffset, size, defLittleEndian(localType))
                    byteOffset += size
                    ' All bits set is invalid, or all but the sign bit for signed types.
                    Dim invalid As Long = (1L << (8 * size)) - 1
                    If baseType = &H1 Or baseType = &H83 Or baseType = &H85 Or baseType = &H8E Then
                        invalid >>= 1
                        If value > invalid Then
                            value -= 1L << (8 * size)
                        End If
                    End If
                    If value = invalid Then
                        Continue For
                    End If
                    ' Timestamps from any message type, not only records, update the base used by
                    ' later compressed headers.
                    If fields(i) = 253 Then
                        lastTimestamp = value
                    End If
                    If point Is Nothing Then
                        Continue For
                    End If
                    Select Case fields(i)
                        Case 253
                            point.time = value
                        Case 0
                            point.lat = value
                            hasLat = True
                        Case 1
                            point.lon = value
                            hasLon = True
                        Case 2
                            ' Altitude is stored scaled by 5 with an offset of 500, so a raw 2600
                            ' gives 20.
                            point.ele = value / 5 - 500
                        Case 3
                            point.hr = value
                        Case 5
                            point.distance = value / 100
                        Case 6
                            point.speed = value / 1000
                        Case 13
                            point.temp = value
                        Case 78
                            point.enhancedAltitude = value / 5 - 500
                        Case 73
                            point.enhancedSpeed = value / 1000
                    End Select
                Next
                ' Developer field bytes are not decoded but must be skipped to reach the next
                ' record header.
                byteOffset += defDevSize(localType)

                ' A track point needs a position.
                If hasLat And hasLon Then
                    records.Items.Add(point)
                End If

            End While

            Return records.Items.Count
        End If
    End Function

    ''' <summary>
    ''' Bytes are accumulated high first. For little endian the loop reads from the last byte
    ''' backwards, so bytes 01 02 give &amp;H0201 = 513, and big endian gives &amp;H0102.
    ''' </summary>
    Private Function readFitValue(fitFile As Byte(), offset As Long, size As Integer, littleEndian As Boolean) As Long
        Dim value As Long = 0
        For i = 0 To size - 1
            value = (value << 8) Or fitFile(If(littleEndian, offset + size - 1 - i, offset + i))
        Next
        Return value
    End Function
End Module
