' Stand-in for the API of OziExplorer, the mapping program that MathsExt drives. OziExplorer
' can't be had here, so this keeps a map of its own, with just the calls MathsExt makes: the
' map's datum is WGS 84, grid 1 is UTM (projected by ProjNET), and the map holds the tracks and
' waypoints it is given. Each change to the map prints one line on standard output, so a run
' shows what the map would show. Each call returns 0 when done and -1 when it can't be done.
Imports System.Globalization
Imports System.IO
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Public Module Api
    Private Const MapDatum As String = "WGS 84"
    Private ReadOnly Tracks As New Dictionary(Of Integer, List(Of Double()))
    Private ReadOnly ShownTracks As New HashSet(Of Integer)
    Private ReadOnly Waypoints As New List(Of Tuple(Of String, Double, Double, String))

    Public Function oziGetMapDatum(ByRef datum As String, ByRef length As Integer) As Integer
        datum = MapDatum
        length = datum.Length
        Return 0
    End Function

    ''' <summary>
    ''' The map knows only WGS 84, so a point converted from it to itself stays as it is and any
    ''' other datum can't be converted.
    ''' </summary>
    Public Function oziConvertDatum(ByVal fromDatum As String, ByVal toDatum As String,
                                    ByRef lat As Double, ByRef lon As Double) As Integer
        If fromDatum = MapDatum AndAlso toDatum = MapDatum Then Return 0
        Return -1
    End Function

    ''' <summary>
    ''' Grid 1 is UTM: gives the zone number as text, and the easting and northing in metres.
    ''' </summary>
    Public Function oziConvertLL2Grid(ByVal gridNumber As Integer, ByVal lat As Double, ByVal lon As Double,
                                      ByVal arg4 As String, ByRef zone As String,
                                      ByRef easting As Double, ByRef northing As Double,
                                      ByVal arg8 As Double, ByVal arg9 As Double, ByVal arg10 As Double,
                                      ByVal arg11 As Double, ByVal arg12 As Double, ByVal arg13 As Double,
                                      ByVal arg14 As Double) As Integer
        If gridNumber <> 1 Then Return -1
        Dim zoneNumber As Integer = Math.Min(60, CInt(Math.Floor((lon + 180) / 6)) + 1)
        Dim grid() As Double = Utm(zoneNumber, lat >= 0).MathTransform.Transform({lon, lat})
        easting = grid(0)
        northing = grid(1)
        zone = CStr(zoneNumber)
        Return 0
    End Function

    ''' <summary>
    ''' Turns a UTM zone, hemisphere ("N" or "S"), easting and northing back into a latitude and
    ''' longitude in the datum asked for.
    ''' </summary>
    Public Function oziConvertGrid2LL(ByVal gridNumber As Integer, ByVal zone As String, ByVal ns As String,
                                      ByVal easting As Double, ByVal northing As Double, ByVal datum As String,
                                      ByRef lat As Double, ByRef lon As Double,
                                      ByVal arg9 As Double, ByVal arg10 As Double, ByVal arg11 As Double,
                                      ByVal arg12 As Double, ByVal arg13 As Double, ByVal arg14 As Double,
                                      ByVal arg15 As Double) As Integer
        If gridNumber <> 1 Then Return -1
        Dim point() As Double = Utm(Integer.Parse(zone), ns <> "S").MathTransform.Inverse().Transform({easting, northing})
        lon = point(0)
        lat = point(1)
        Return oziConvertDatum(MapDatum, datum, lat, lon)
    End Function

    Private Function Utm(ByVal zone As Integer, ByVal north As Boolean) As ICoordinateTransformation
        Return New CoordinateTransformationFactory().CreateFromCoordinateSystems(
            GeographicCoordinateSystem.WGS84, ProjectedCoordinateSystem.WGS84_UTM(zone, north))
    End Function

    ''' <summary>
    ''' Reads a track point file at once (the caller may delete it straight after) and holds its
    ''' points, after the six header lines, under the track number.
    ''' </summary>
    Public Function oziLoadTrackFile(ByVal trackNumber As Integer, ByVal fileName As String) As Integer
        If Not File.Exists(fileName) Then Return -1
        Dim points As New List(Of Double())
        For Each line As String In File.ReadAllLines(fileName).Skip(6)
            Dim fields() As String = line.Split(","c)
            If fields.Length < 2 Then Continue For
            points.Add({Double.Parse(fields(0), CultureInfo.InvariantCulture),
                        Double.Parse(fields(1), CultureInfo.InvariantCulture)})
        Next
        Tracks(trackNumber) = points
        Console.WriteLine("track {0}: {1} points loaded", trackNumber, points.Count)
        Return 0
    End Function

    Public Function oziShowTrack(ByVal trackNumber As Integer) As Integer
        If Not Tracks.ContainsKey(trackNumber) Then Return -1
        If ShownTracks.Add(trackNumber) Then Console.WriteLine("track {0} shown", trackNumber)
        Return 0
    End Function

    Public Function oziClearTrack(ByVal trackNumber As Integer) As Integer
        ShownTracks.Remove(trackNumber)
        If Tracks.Remove(trackNumber) Then Console.WriteLine("track {0} cleared", trackNumber)
        Return 0
    End Function

    ''' <summary>
    ''' There is no screen to redraw: the printed lines are the map's picture.
    ''' </summary>
    Public Function oziRefreshMap() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Adds a waypoint with its name, position and description; the stand-in uses no other
    ''' argument. Returns how many waypoints the map holds.
    ''' </summary>
    Public Function oziCreateWP(ByVal name As String, ByVal symbol As Integer, ByVal lat As Double, ByVal lon As Double,
                                ByVal altitude As Double, ByVal arg6 As Double, ByVal arg7 As Integer,
                                ByVal arg8 As Integer, ByVal arg9 As Integer, ByVal arg10 As Integer,
                                ByVal arg11 As Integer, ByVal arg12 As Integer, ByVal description As String,
                                ByVal arg14 As Integer, ByVal arg15 As Integer, ByVal arg16 As Integer) As Integer
        Waypoints.Add(Tuple.Create(name, lat, lon, description))
        Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "waypoint {0} at {1:0.00000},{2:0.00000} ""{3}""",
                                        name, lat, lon, description))
        Return Waypoints.Count
    End Function

    Public Function oziDeleteWpByName(ByVal name As String) As Integer
        If Waypoints.RemoveAll(Function(w) w.Item1 = name) > 0 Then Console.WriteLine("waypoint {0} deleted", name)
        Return 0
    End Function
End Module
