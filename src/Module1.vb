' Helpers that turn raw readings into dates, time spans and degrees, and that write and read times
' as text in the yyyy-MM-ddTHH:mm:ssZ form.
Imports System.Runtime.Serialization.Json


Module Module1
    Public Function getTimestamp(ByVal timeStamp As UInteger) As DateTime
        Const strTimestamp As String = "1989/12/31 0:0:0"
        Return DateTime.Parse(strTimestamp).AddSeconds(timeStamp)
    End Function

    Public Function getTimeSpan(ByVal timeSecond As Single) As TimeSpan
        Return New TimeSpan(0, 0, CInt(timeSecond))
    End Function

    Public Function getSemicirclesToDegree(ByVal semicircles As Integer) As Double
        ' 2^31 semicircles make 180 degrees, so -2147483648 gives -180.
        Return semicircles * 180.0 / 2 ^ 31
    End Function

    Public Function chgTime(ByVal t As DateTime) As String
        Return t.ToString("yyyy-MM-ddTHH\:mm\:ssZ")
    End Function

    Public Function strToTime(ByVal xmlTime As String) As DateTime
        Dim indexT As Integer = xmlTime.IndexOf("T")
        Dim indexZ As Integer
        indexZ = xmlTime.IndexOf("Z")
        ' The input must hold both T and Z; the two parts are joined as date, space, time and
        ' parsed in the current culture.
        Return CDate(xmlTime.Substring(0, indexT) & " " & xmlTime.Substring(indexT + 1, indexZ - indexT - 1))
    End Function
End Module
