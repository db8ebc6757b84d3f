' Thins a track. The constructor receives the track, and the OK button builds a new one that keeps
' the first point and then each point whose time gap and distance from the last kept point both
' reach the limits set in the form. GetValue hands back the result. The window position, check
' boxes and text boxes are read from a current-user registry key on Load and written back after
' each thinning.
Imports Microsoft.Win32
Public Class frmMabiki
    Private records As New trkClass
    Private mabikiRecords As New trkClass

    Public Sub New(rec As trkClass)

        ' この呼び出しはデザイナーで必要です。

        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        records = rec
    End Sub

    Private Sub RegLoad()
        ' OpenSubKey returns Nothing when the key does not exist yet, so a first run keeps the
        ' designer defaults; each value is also checked on its own.
        Using winKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("software\Fenix3Anlyzer")
            If Not IsNothing(winKey) Then
                If Not IsNothing(winKey.GetValue("frmMabikiTop")) Then
                    Me.Top = CInt(winKey.GetValue("frmMabikiTop"))
                End If
                If Not IsNothing(winKey.GetValue("frmMabikiLeft")) Then
                    Me.Left = CInt(winKey.GetValue("frmMabikiLeft"))
                End If
                If Not IsNothing(winKey.GetValue("frmMabikiChkTime")) Then
                    chkTime.Checked = CBool(winKey.GetValue("frmMabikiChkTime"))
                End If
                If Not IsNothing(winKey.GetValue("frmMabikiChkDistance")) Then
                    chkDistance.Checked = CBool(winKey.GetValue("frmMabikiChkDistance"))
                End If
                If Not IsNothing(winKey.GetValue("frmMabikiTextBox1")) Then
                    TextBox1.Text = CStr(winKey.GetValue("frmMabikiTextBox1"))
                End If
                If Not IsNothing(winKey.GetValue("frmMabikiTextBox2")) Then
                    TextBox2.Text = CStr(winKey.GetValue("frmMabikiTextBox2"))
                End If
            End If
        End Using
    End Sub

    Private Sub RegSave()
        Using winKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("software\Fenix3Anlyzer")
            ' Restoring the normal state first makes Location the position of the normal window
            ' rather than that of a minimized or maximized one.
            Me.WindowState = FormWindowState.Normal
            winKey.SetValue("frmMabikiTop", Me.Location.Y)
            winKey.SetValue("frmMabikiLeft", Me.Location.X)

            Try
                winKey.SetValue("frmMabikiChkTime", chkTime.Checked)
                winKey.SetValue("frmMabikiChkDistance", chkDistance.Checked)
                winKey.SetValue("frmMabikiTextBox1", TextBox1.Text)
                winKey.SetValue("frmMabikiTextBox2", TextBox2.Text)
            Catch ex As Exception

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first, listing each control just before its descendants.
    ''' </summary>
    Private Function GetAllControls(ByVal top As Control) As Control()
        Dim al As New ArrayList()
        For Each c As Control In top.Controls
            al.Add(c)
            al.AddRange(GetAllControls(c))
        Next c
        Return DirectCast(al.ToArray(GetType(Control)), Control())
    End Function
    Private Sub lockControl()
        Dim cons() As Control = GetAllControls(Me)
        Dim myControl As Control
        For Each myControl In cons
            myControl.Enabled = False
        Next
    End Sub

    Private Sub unlockControl()
        Dim cons() As Control = GetAllControls(Me)
        Dim myControl As Control
        For Each myControl In cons
            myControl.Enabled = True
        Next
    End Sub


    ''' <summary>
    ''' Items stays Nothing until OK has been clicked.
    ''' </summary>
    Public Function GetValue() As trkClass
        Return mabikiRecords
    End Function

    Private Sub frmMabiki_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RegLoad()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        mabikiRecords.Items = New ArrayList
        ' Zero limits let through every point whose time does not go backwards, so an unchecked
        ' box or non-numeric text turns that test off.
        Dim minSpan As New TimeSpan(0, 0, 0)
        Dim distanceM As Integer
        distanceM = 0
        lockControl()

        ' The text is a number of seconds; CInt rounds it, so 2.5 becomes 2.
        If chkTime.Checked And IsNumeric(TextBox1.Text) Then
            minSpan = New TimeSpan(0, 0, CInt(TextBox1.Text))
        End If

        If chkDistance.Checked And IsNumeric(TextBox2.Text) Then
            distanceM = CInt(TextBox2.Text)
        End If

        Dim pre As gpx
        Dim g As gpx
        ' The first point is always kept, and the track must not be empty.
        g = records.Items(0)
        pre = records.Items(0)

        mabikiRecords.Items.Add(g)

        ' Each point is compared with the last kept point, not with the one before it: with a 10 s
        ' limit and points at 0, 4, 8, 12 and 16 s, only 0 and 12 are kept.
        For i = 1 To records.Items.Count - 1
            g = records.Items(i)
            ' A point whose comparison throws is dropped, and pre stays unchanged.
            Try
                Dim t As TimeSpan = g.localTime - pre.localTime
                Dim d As Integer = pre.diffDistance(g)
                If t >= minSpan And d >= distanceM Then
                    mabikiRecords.Items.Add(g)
                    pre = g
                End If
            Catch ex As Exception

            End Try

        Next
        RegSave()
        unlockControl()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

    End Sub

    Private Sub chkTime_CheckedChanged(sender As Object, e As EventArgs) Handles chkTime.CheckedChanged
        ' This toggles the text box instead of copying Checked, so every change of the box,
        ' including one made by RegLoad, flips it; the two stay in step only if they start in
        ' step.
        TextBox1.Enabled = Not TextBox1.Enabled
    End Sub

    Private Sub chkDistance_CheckedChanged(sender As Object, e As EventArgs) Handles chkDistance.CheckedChanged
        TextBox2.Enabled = Not TextBox2.Enabled
    End Sub
End Class
