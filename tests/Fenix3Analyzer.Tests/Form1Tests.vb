''' <summary>
''' The jobs through the main window. The Friend methods are those that the buttons' handlers hand
''' the chosen path to; a modal dialog is answered from a timer that ticks in its loop.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Call this before the call that blocks in a modal loop. A Windows Forms timer ticks on the UI
    ''' thread, so it still runs every 100 ms inside that dialog's loop until a modal form is open.
    ''' </summary>
    Private Shared Sub OnDialog(answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   If dialog IsNot Nothing Then
                                       ' The timer is disposed before answer runs, so answer runs
                                       ' only once.
                                       timer.Dispose()
                                       answer(dialog)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Gives one string per grid row, in row order, for the named column.
    ''' </summary>
    Private Shared Function Column(form As Form1, name As String) As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    <Fact>
    Public Sub OpenShowsThePointsAndKeepsThemWhenTheFileIsRejected()
        Using form As New Form1
            form.Show()
            form.OpenFit(WriteTrack(2))
            Assert.Equal({"2021-09-08T01:46:40Z", "2021-09-08T01:46:41Z"}, Column(form, "time"))
            ' The second latitude is 45 + 1193 × 180 / 2^31, which shows as 45.0000999961048.
            Assert.Equal({"45", "45.0000999961048"}, Column(form, "lat"))
            Assert.Equal("1234.56", Column(form, "distance")(0))

            ' The empty temp file fails chkFitHeader, so OpenFit shows a message box, and the
            ' timer closes it.
            OnDialog(Sub(box) box.Close())
            form.OpenFit(IO.Path.GetTempFileName())
            Assert.Equal(2, form.DataGridView1.Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Thins an 11-point track running from 01:46:40 to 01:46:50 and returns the seconds of each
    ''' point that is kept.
    ''' </summary>
    Private Shared Function Thin(byTime As Boolean, seconds As String, byDistance As Boolean, metres As String) As String()
        Using form As New Form1
            form.Show()
            form.OpenFit(WriteTrack(11))
            OnDialog(Sub(dialog)
                         Dim mabiki As frmMabiki = dialog
                         mabiki.chkTime.Checked = byTime
                         mabiki.TextBox1.Text = seconds
                         mabiki.chkDistance.Checked = byDistance
                         mabiki.TextBox2.Text = metres
                         mabiki.btnOk.PerformClick()
                     End Sub)
            form.btnThin.PerformClick()
            ' Characters 17 and 18 of "2021-09-08T01:46:40Z" are the seconds, "40".
            Return Column(form, "time").Select(Function(t) t.Substring(17, 2)).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ThinKeepsPointsByTimeSpanAndByDistance()
        Assert.Equal({"40", "45", "50"}, Thin(True, "5", False, "0"))
        ' The points are about 11 m apart, and the expected points are kept three steps apart:
        ' three steps make about 33 m, while two make only about 22 m, short of 30.
        Assert.Equal({"40", "43", "46", "49"}, Thin(False, "0", True, "30"))
    End Sub

    <Fact>
    Public Sub SaveWritesTheTrackAsGpx()
        Dim path As String = IO.Path.GetTempFileName()
        ' Finnish writes decimals with a comma and times with dots; the GPX keeps points and colons.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fi-FI")
        Try
            Using form As New Form1
                form.Show()
                form.OpenFit(WriteTrack(2))
                form.SaveGpx(path)
            End Using
        Finally
            ' The culture is restored in Finally, so a failed save does not leave later tests on
            ' this thread in Finnish.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        ' A plain StringWriter reports utf-16 in this declaration, so the expected utf-8 matches
        ' the encoding the file is written in.
        Assert.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?>", IO.File.ReadAllText(path))
        Dim doc As New Xml.XmlDocument
        doc.Load(path)
        Dim points As Xml.XmlNodeList = doc.SelectNodes("/gpx/trk/trkseg/trkpt")
        Assert.Equal(2, points.Count)
        Dim first As Xml.XmlNode = points(0)
        Assert.Equal("45", first.Attributes("lat").Value)
        Assert.Equal("-90", first.Attributes("lon").Value)
        Assert.Equal("45.0000999961048", points(1).Attributes("lat").Value)
        Assert.Equal("2021-09-08T01:46:40Z", first("time").InnerText)
        Assert.Equal("101", first("ele").InnerText)
        ' The hr, distance, speed and temp values sit under each point's extensions element, not
        ' beside ele.
        Assert.Equal("150", first("extensions")("hr").InnerText)
        Assert.Equal("1234.56", first("extensions")("distance").InnerText)
        Assert.Equal("2.5", first("extensions")("speed").InnerText)
        Assert.Equal("-5", first("extensions")("temp").InnerText)
    End Sub
End Class
