''' <summary>
''' Main window: opens a FIT file into a track, shows its points, thins them through frmMabiki and
''' saves the track as GPX. The handlers only show the dialogs; the Friend methods do the work.
''' </summary>
Public Class Form1
    ' One grid column for each name that gpx.getValue answers.
    Private ReadOnly columnNames As String() = {"time", "localTime", "lat", "lon", "ele", "distance", "speed", "hr", "temp", "enhancedAltitude", "enhancedSpeed"}
    Private track As trkClass

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        For Each name As String In columnNames
            DataGridView1.Columns.Add(name, name)
        Next
    End Sub

    ''' <summary>
    ''' A file that chkFitHeader rejects gets a message and leaves the current track as it was.
    ''' </summary>
    Friend Sub OpenFit(path As String)
        If chkFitHeader(path) = 0 Then
            MessageBox.Show(Me, "FITファイルではありません。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim records As New trkClass
        analyzeFitFile(path, records)
        track = records
        FillGrid()
    End Sub

    ''' <summary>
    ''' On OK the dialog's thinned copy becomes the track; Cancel changes nothing.
    ''' </summary>
    Friend Sub ThinTrack(dialog As frmMabiki)
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            track = dialog.GetValue()
            FillGrid()
        End If
    End Sub

    Friend Sub SaveGpx(path As String)
        Dim gpxData As New gpxClass
        gpxData.trk = track
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(gpxClass))
        Using writer As New StringWriterForUTF8
            serializer.Serialize(writer, gpxData)
            IO.File.WriteAllText(path, writer.ToString, System.Text.Encoding.UTF8)
        End Using
    End Sub

    Private Sub FillGrid()
        DataGridView1.Rows.Clear()
        For Each point As gpx In track.Items
            DataGridView1.Rows.Add(Array.ConvertAll(columnNames, Function(name) point.getValue(name)))
        Next
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            OpenFit(OpenFileDialog1.FileName)
        End If
    End Sub

    Private Sub btnThin_Click(sender As Object, e As EventArgs) Handles btnThin.Click
        ' The dialog reads the first point, so it opens only on a track that has one.
        If track IsNot Nothing AndAlso track.Items.Count > 0 Then
            Using dialog As New frmMabiki(track)
                ThinTrack(dialog)
            End Using
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If track IsNot Nothing AndAlso SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            SaveGpx(SaveFileDialog1.FileName)
        End If
    End Sub
End Class
