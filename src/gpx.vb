' Models one track point and the track that holds it, for XML export. Readings live in typed
' private fields, while the public properties are strings. Setters take raw forms, such as a count
' of seconds or semicircles, and convert them; getters return formatted text, and several setters
' also copy their value into extensions. SetRawValue and the SetRaw functions write the fields
' directly, and diffDistance measures the meters between two points. gpxClass and trkClass give
' XmlSerializer the gpx, trk, trkseg and trkpt layout.
Imports System.Xml
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Xml.Serialization

<DataContract()>
Public Class gpx
    Private _ele As Double = 0
    ''' <summary>
    ''' Until time is set, a point carries the base time of getTimestamp.
    ''' </summary>
    Private _time As DateTime = getTimestamp(0)
    Private _lat As Double
    Private _lon As Double
    Private _distance As Double
    Private _speed As Double
    Private _hr As UInteger
    Private _temp As Integer
    Private _enhAlt As Double
    Private _enhSpeed As Double

    Public Property ele() As String
        Get
            Return _ele
        End Get
        Set(ByVal sv As String)
            ' Rounds to a whole number using the round-to-even rule of Math.Round: "123.6" gives
            ' 124 and "2.5" gives 2.
            _ele = Math.Round(CDbl(sv))
        End Set
    End Property

    Public Property time() As String
        Get
            Return chgTime(_time)
        End Get
        Set(value As String)
            ' Takes a count of seconds after the base time, as text: "60" gives one minute after
            ' it. The getter writes the time with a trailing Z.
            _time = getTimestamp(value)
        End Set
    End Property

    <XmlIgnore()>
    Public ReadOnly Property localTime() As DateTime
        Get
            ' ToLocalTime treats a time that is not marked as local as UTC, so the stored times
            ' are read as UTC.
            Return _time.ToLocalTime
        End Get
    End Property


    ''' <summary>
    ''' The setter takes semicircles and stores degrees, which the getter returns with a decimal
    ''' point in any culture: 1073741824 becomes 90.
    ''' </summary>
    <XmlAttribute("lat")>
    Public Property lat() As String
        Get
            Return _lat.ToString(Globalization.CultureInfo.InvariantCulture)
        End Get
        Set(ByVal sv As String)
            _lat = getSemicirclesToDegree(sv).ToString
        End Set
    End Property

    <XmlAttribute("lon")>
    Public Property lon() As String
        Get
            Return _lon.ToString(Globalization.CultureInfo.InvariantCulture)
        End Get
        Set(ByVal sv As String)
            _lon = getSemicirclesToDegree(sv).ToString
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones below also copy their converted value into extensions, which is the
    ''' copy written to XML, decimals with a point in any culture.
    ''' </summary>
    <XmlIgnore()>
    Public Property distance() As String
        Get
            Return _distance
        End Get
        Set(ByVal sv As String)
            _distance = sv
            extensions.distance = _distance.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    <XmlIgnore()>
    Public Property speed() As String
        Get
            Return _speed
        End Get
        Set(ByVal sv As String)
            _speed = sv
            extensions.speed = _speed.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    <XmlIgnore()>
    Public Property hr() As String
        Get
            Return _hr
        End Get
        Set(ByVal sv As String)
            _hr = sv
            ' Heart rate and temperature are whole numbers, so their extension copies need no
            ' culture-neutral formatting.
            extensions.hr = _hr
        End Set
    End Property

    <XmlIgnore()>
    Public Property temp() As String
        Get
            Return _temp
        End Get
        Set(ByVal sv As String)
            _temp = sv
            extensions.temp = _temp
        End Set
    End Property

    <XmlIgnore()>
    Public Property enhancedAltitude() As String
        Get
            Return _enhAlt
        End Get
        Set(ByVal sv As String)
            _enhAlt = sv
            extensions.enhancedAltitude = _enhAlt.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    <XmlIgnore()>
    Public Property enhancedSpeed() As String
        Get
            Return _enhSpeed
        End Get
        Set(ByVal sv As String)
            _enhSpeed = sv
            extensions.enhancedSpeed = _enhSpeed.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    <DataContract()>
    Public Class extension
        Public localTime As String
        Public distance As String
        Public speed As String
        Public hr As String
        Public temp As String
        Public enhancedAltitude As String
        Public enhancedSpeed As String
    End Class
    Public extensions As extension

    Public Sub New()
        ' Every copying setter writes into extensions, so it must exist before any of them runs,
        ' including when XmlSerializer fills a new point.
        extensions = New extension
    End Sub


    ''' <summary>
    ''' Returns a property's text by name. localTime comes out in the current culture, and any
    ''' unknown name gives "1".
    ''' </summary>
    Public Function getValue(ByVal name As String) As String
        Select Case name
            Case "time"
                Return time
            Case "localTime"
                Return localTime
            Case "lat"
                Return lat
            Case "lon"
                Return lon
            Case "ele"
                Return ele
            Case "distance"
                Return distance
            Case "speed"
                Return speed
            Case "hr"
                Return hr
            Case "temp"
                Return temp
            Case "enhancedAltitude"
                Return enhancedAltitude
            Case "enhancedSpeed"
                Return enhancedSpeed
            Case Else
                Return 1
        End Select
    End Function

    Public Function GetRawTime() As DateTime
        Return _time
    End Function
    ''' <summary>
    ''' Stores values that are already converted, as they are: there is no semicircle conversion and
    ''' no rounding of ele, and extensions is not updated. Unknown names, localTime among them,
    ''' return False.
    ''' </summary>
    Public Function SetRawValue(ByVal name As String, ByVal value As Object) As Boolean
        Select Case name
            Case "time"
                _time = CDate(value)
            Case "lat"
                _lat = CDbl(value)
            Case "lon"
                _lon = CDbl(value)
            Case "ele"
                _ele = CDbl(value)
            Case "distance"
                _distance = CDbl(value)
            Case "speed"
                _speed = CDbl(value)
            Case "hr"
                _hr = CUInt(value)
            Case "temp"
                _temp = CInt(value)
            Case "enhancedAltitude"
                _enhAlt = CDbl(value)
            Case "enhancedSpeed"
                _enhSpeed = CDbl(value)
            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function SetStringTime(ByVal strTime As String) As Boolean
        ' Expects text like that produced by the time getter; it either returns True or throws.
        _time = strToTime(strTime)
        Return True
    End Function

    ''' <summary>
    ''' Takes degrees, unlike the lat setter, which takes semicircles.
    ''' </summary>
    Public Function SetRawLat(ByVal lat As Double) As Boolean
        _lat = lat
        Return True
    End Function

    Public Function SetRawLon(ByVal lon As Double) As Boolean
        _lon = lon
        Return True
    End Function

    ''' <summary>
    ''' Computes the haversine distance with a radius in kilometers and combines it by Pythagoras
    ''' with the elevation gap converted to kilometers. The result is returned in meters, rounded to
    ''' a whole number. Two points 0.001 degrees of latitude apart at the same elevation are about
    ''' 0.1112 km apart, which gives 111; with a 30 m height gap the result is 115.
    ''' </summary>
    Public Function diffDistance(ByVal g As gpx) As Integer
        Dim a, c, d As Double
        Dim dy, dx As Double
        Const earthRadius As Double = 6370

        dy = ToRadian(Math.Abs(_lat - g._lat))
        dx = ToRadian(Math.Abs(_lon - g._lon))

        a = Math.Sin(dy / 2) * Math.Sin(dy / 2) + Math.Cos(ToRadian(_lat)) * Math.Cos(ToRadian(g._lat)) * Math.Sin(dx / 2) * Math.Sin(dx / 2)
        c = Math.Asin(Math.Sqrt(a)) * 2 * earthRadius
        d = Math.Sqrt(c * c + (Math.Abs(_ele - g.ele) / 1000) * (Math.Abs(_ele - g.ele) / 1000))
        Return d * 1000

    End Function
    Private Function ToRadian(ByVal Degrees As Double) As Double
        Return Degrees * Math.PI / 180
    End Function

End Class

''' <summary>
''' The root element is named gpx and holds the track as a trk child.
''' </summary>
<XmlRoot("gpx")> _
Public Class gpxClass
    Public trk As trkClass
End Class

Public Class trkClass
    Public name As String
    ''' <summary>
    ''' Items is written as a trkseg element that holds a trkpt for each gpx and a string element
    ''' for each String.
    ''' </summary>
    <XmlArray("trkseg")> _
    <XmlArrayItem("trkpt", GetType(gpx))> _
    <XmlArrayItem(GetType(String))> _
    Public Items As ArrayList
End Class

Public Class StringWriterForUTF8
    Inherits StringWriter

    ''' <summary>
    ''' StringWriter reports UTF-16 by default; reporting UTF-8 makes an XmlWriter over it declare
    ''' utf-8 in the XML header.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return System.Text.Encoding.UTF8
        End Get
    End Property
End Class
