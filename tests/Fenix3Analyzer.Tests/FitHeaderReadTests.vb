''' <summary>
''' Checks analyzeFitFile and chkFitHeader against files built byte by byte with FitBytes. Each test
''' reads its file into a new trkClass. The expected strings follow from the FIT encodings:
''' semicircles for position, seconds since the FIT epoch for time, hundredths of a metre for
''' distance and thousandths of a metre per second for speed.
''' </summary>
Public Class FitHeaderReadTests
    <Fact>
    Public Sub ReadsPositionedRecordsAndStepsOverOtherMessages()
        ' An event message (local type 1, global 21) stands between the records; the last record
        ' has an invalid latitude.
        Dim path As String = WriteFit(RecordDefinition,
                                      Record(1000000000, 536870912, -1073741824, 3003, 150, 123456, 2500, -5),
                                      {&H41, 0, 0, 21, 0, 2, 253, 4, &H86, 0, 1, 0}, {1, 0, 0, 0, 0, 3},
                                      Record(1000000001, 536870912, -1073741824, &HFFFF, &HFF, 123556, 2500, -5),
                                      Record(1000000002, &H7FFFFFFF, -1073741824, 3003, 150, 123656, 2500, -5))
        Dim records As New trkClass

        ' Three records go in, but the one with latitude &H7FFFFFFF is dropped, and the event
        ' message between them adds no point.
        Assert.Equal(2, analyzeFitFile(path, records))
        Dim first As gpx = records.Items(0)
        ' Timestamp 1000000000 is that many seconds after the FIT epoch, 1989-12-31T00:00:00Z.
        Assert.Equal("2021-09-08T01:46:40Z", first.time)
        ' 536870912 semicircles × 180 / 2^31 = 45 degrees, and -1073741824 gives -90 the same way.
        Assert.Equal("45", first.lat)
        Assert.Equal("-90", first.lon)
        Assert.Equal("101", first.ele)
        Assert.Equal("150", first.hr)
        ' 123456 / 100 = 1234.56 m, and 2500 / 1000 = 2.5 m/s.
        Assert.Equal("1234.56", first.distance)
        Assert.Equal("2.5", first.speed)
        Assert.Equal("-5", first.temp)
        Dim second As gpx = records.Items(1)
        Assert.Equal("2021-09-08T01:46:41Z", second.time)
        ' The markers &HFFFF and &HFF become zero, and the point itself is kept.
        Assert.Equal("0", second.ele)
        Assert.Equal("0", second.hr)
    End Sub

    <Fact>
    Public Sub ReadsBigEndianDeveloperFieldsAndCompressedTimestamps()
        ' An event sets the last timestamp, whose low 5 bits are 30. Local type 2 is big-endian with
        ' a 3-byte developer field; the compressed header &HC2 gives it the time offset 2, which
        ' rolls over to 4 s after the event.
        Dim path As String = WriteFit({&H41, 0, 0, 21, 0, 1, 253, 4, &H86}, {1, 30, &HCA, &H9A, &H3B},
                                      {&H62, 0, 1, 0, 20, 2, 0, 4, &H85, 1, 4, &H85, 1, 0, 3, 0},
                                      {2, &H20, 0, 0, 0, &HC0, 0, 0, 0, 9, 9, 9},
                                      {&HC2, &H10, 0, 0, 0, &HE0, 0, 0, 0, 9, 9, 9})
        Dim records As New trkClass

        ' Both data messages of local type 2 count, and the developer field's three bytes are
        ' stepped over by their size.
        Assert.Equal(2, analyzeFitFile(path, records))
        Dim first As gpx = records.Items(0)
        Assert.Equal("45", first.lat)
        Assert.Equal("-90", first.lon)
        Dim second As gpx = records.Items(1)
        Assert.Equal("22.5", second.lat)
        Assert.Equal("-45", second.lon)
        ' The offset 2 is below the last low bits 30, so it rolls over: 1000000030 − 30 + 32 + 2 =
        ' 1000000034, which is 34 s after 01:46:40.
        Assert.Equal("2021-09-08T01:47:14Z", second.time)
    End Sub

    <Fact>
    Public Sub RejectsFilesThatAreNotFit()
        Dim empty As String = IO.Path.GetTempFileName()
        Dim text As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(text, "<?xml version=""1.0""?><gpx></gpx>")
        Dim records As New trkClass

        Assert.Equal(0, chkFitHeader(empty))
        Assert.Equal(0, analyzeFitFile(empty, records))
        Assert.Equal(0, analyzeFitFile(text, records))
        ' After a rejected file, Items is still Nothing, as in a new trkClass.
        Assert.Null(records.Items)
    End Sub
End Class
