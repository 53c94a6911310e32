Namespace Global.oziTarget

    ''' <summary>
    ''' The program's shared state, which StopwatchFrm and MathsExt read and write, and its start.
    ''' </summary>
    Public Module Main
        ''' <summary>The program's open windows, e.g. "Stopwatch" → "Open".</summary>
        Public hsh As New Hashtable
        ''' <summary>The primary screen's size in pixels.</summary>
        Public winW, winH As Integer
        ''' <summary>The map's datum and its length, as the API gives them.</summary>
        Public mapdatum As String = ""
        Public dataLength As Integer
        ''' <summary>The current position in the map's datum, and the same in WGS 84.</summary>
        Public _Lat, _Lon, _wgsLat, _wgsLon As Double
        ''' <summary>Degrees of latitude and longitude per km, set by Calibration.</summary>
        Public _latScale, _lonScale As Double
        ''' <summary>The origin of the last calibration.</summary>
        Public mapKnown As Boolean
        Public mapZone, mapNS As String
        Public mapEasting, mapNorthing, mapLat, mapLon As Double
        ''' <summary>Whether the OziExplorer API answered at the start.</summary>
        Public OEfound As Boolean
        ''' <summary>The last fix and the navigation values that navTransit draws from.</summary>
        Public LastLat, LastLon As Double
        Public _Track, _Bearing, _Dist, _turnVal As Double
        Public _Turn As String = ""
        ''' <summary>The map track that navTransit draws on.</summary>
        Public T07 As Integer = 7

        Public Sub Main()
            winW = Screen.PrimaryScreen.Bounds.Width
            winH = Screen.PrimaryScreen.Bounds.Height
            OEfound = oziGetMapDatum(mapdatum, dataLength) = 0
            Application.Run(New Global.StopwatchExt.StopwatchFrm)
        End Sub
    End Module

    Public Module Maths
        ''' <summary>
        ''' Gives the point at which to place a window from its saved location. The window's own
        ''' code then centres it on any axis where that point lies off the winW/winH screen.
        ''' </summary>
        Public Function reposition(ByVal location As Point) As Point
            Return location
        End Function
    End Module

End Namespace
