''' <summary>
''' Calls MathsExt as the program's other parts do, with the OziExplorer API stand-in's map behind
''' it; what the map shows is read from the lines the stand-in prints. The position is 51N 1W,
''' calibrated there.
''' </summary>
Public Class MathsExtTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one: it puts the
    ''' position at 51N 1W, calibrates there and converts that point with WGS, so every test starts
    ''' from the same shared fields in Main.
    ''' </summary>
    Public Sub New()
        Main._Lat = 51
        Main._Lon = -1
        MathsExt.Calibration2()
        MathsExt.WGS(51, -1)
    End Sub

    ''' <summary>
    ''' Swaps standard output for a StringWriter while draw runs, so each line the Api module prints
    ''' for a map change comes back as one array element.
    ''' </summary>
    Private Shared Function MapLines(draw As Action) As String()
        Dim printed As New IO.StringWriter
        Dim console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(printed)
        Try
            draw()
        Finally
            ' The Finally puts the console back even when draw throws, so later output doesn't go
            ' on filling this test's writer.
            System.Console.SetOut(console)
        End Try
        ' RemoveEmptyEntries drops the empty piece after the last newline, so a call that prints
        ' nothing gives an empty array.
        Return printed.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>Points in plotStr after its six header lines.</summary>
    Private Shared Function Points() As Integer
        ' Takes off the six header lines that prepPlot writes; a header plus two point lines gives
        ' 8 - 6 = 2.
        Return MathsExt.plotStr.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length - 6
    End Function

    <Fact>
    Public Sub DistancesBetweenTwoPoints()
        Assert.Equal(111194.93, MathsExt.distHalversine(51, -1, 52, -1), 2)
        ' The ellipsoid distance for one degree of latitude here is about 63 m longer than the
        ' haversine's 111194.93 m, and the two Vincenty functions are expected to differ by 1 mm.
        Assert.Equal(111257.827, MathsExt.distVincenty(51, -1, 52, -1))
        ' fwdAz is read after distVincenty, so it holds the azimuth of that last call: due north,
        ' 0.
        Assert.Equal(0, MathsExt.fwdAz)
        Assert.Equal(111257.828, MathsExt.distVincenty2(51, -1, 52, -1))
        Assert.Equal(0, MathsExt.distHalversine(51, -1, 51, -1))
        Assert.Equal(0, MathsExt.distVincenty(51, -1, 51, -1))
        Assert.Equal(0, MathsExt.distVincenty2(51, -1, 51, -1))
        ' Along the equator the distance is the equatorial radius times the longitude difference.
        Assert.Equal(1113194.908, MathsExt.distVincenty(0, 0, 0, 10))
        Assert.Equal(1113194.908, MathsExt.distVincenty2(0, 0, 0, 10))
    End Sub

    <Fact>
    Public Sub NearlyAntipodalPointsGiveTheFailureValue()
        ' On a thread of its own, so that a loop that never ends fails the test instead of hanging it.
        Dim results() As Double = Nothing
        ' These points are 0.5 degrees from antipodal; both functions are expected to return 1.0
        ' there instead of a distance.
        Dim worker As New Threading.Thread(Sub() results = {MathsExt.distVincenty(0, 0, 0.5, 179.7), MathsExt.distVincenty2(0, 0, 0.5, 179.7)}) With {.IsBackground = True}
        worker.Start()
        ' Join returns False if the worker is still busy after 5 s; IsBackground lets the test run
        ' finish even then.
        Assert.True(worker.Join(5000))
        Assert.Equal({1.0, 1.0}, results)
    End Sub

    <Fact>
    Public Sub BearingsRunFromAboveZeroTo360()
        ' A due-east great circle from 51N starts at 89.61 rather than 90, and due north gives
        ' 360, not 0.
        Assert.Equal(89.61, MathsExt.gcbearing(51, -1, 51, 0), 2)
        Assert.Equal(360, MathsExt.gcbearing(51, -1, 52, -1))
        Assert.Equal(180, MathsExt.gcbearing(90, 0, 50, 0))
        ' A negative course is wrapped up by 2π: -π/2 becomes 3π/2.
        Assert.Equal(3 * Math.PI / 2, MathsExt.Modcrs(-Math.PI / 2), 12)
        Assert.Equal(330, MathsExt.md(-30, 360))
        Assert.Equal(30, MathsExt.radtodeg(MathsExt.degtorad(30)), 12)
        ' The reciprocal of 10 is 190, and of 180 is 0 rather than 360.
        Assert.Equal(190, MathsExt.calcRecip(10))
        Assert.Equal(0, MathsExt.calcRecip(180))
    End Sub

    <Fact>
    Public Sub TrackPointFilesHoldHeaderAndPoints()
        Dim nl = Environment.NewLine
        Dim header = "OziExplorer Track Point File Version 2.0" & nl & "WGS 84" & nl & "Altitude is in Feet" & nl &
                     "Reserved 3" & nl & "0,2,255,Wind,0" & nl & "1" & nl
        ' The header's fifth line carries the width 2, the colour 255 and the name; each point
        ' line is lat, lon, the third argument, then -777.
        MathsExt.prepPlot("Wind", 2, 255)
        MathsExt.writePlot(51.5, -1.25, 1)
        MathsExt.prepPlot2("Wind", 2, 255)
        MathsExt.writePlot2(0.00001, 2, 0)
        Assert.Equal(header & "51.5,-1.25,1, -777" & nl, MathsExt.plotStr)
        Assert.Equal(header & "0.00001,2,0, -777" & nl, MathsExt.plotStr2)
        ' Emptying mapdatum shows that prepPlot3 fills it again from the API, which answers "WGS
        ' 84".
        Main.mapdatum = ""
        MathsExt.prepPlot3("Wind", 2, 255)
        Assert.Equal(header, MathsExt.plotStr)
        Assert.Equal("WGS 84", Main.mapdatum)
        Assert.Throws(Of OverflowException)(Sub() MathsExt.writePlot(Double.NaN, 0, 0))
    End Sub

    <Fact>
    Public Sub CalibrationSetsScalesAndOrigin()
        ' These are degrees per km, negative here: at 51N a km is about 0.009 degrees of latitude
        ' and 0.009 / cos 51° ≈ 0.0143 of longitude.
        Assert.InRange(Main._latScale, -0.0091, -0.0089)
        Assert.InRange(Main._lonScale, -0.0145, -0.014)
        Assert.Equal("30", Main.mapZone)
        Main._latScale = 0
        ' Zeroing _latScale first shows that Calibration, given the origin's zone, easting and
        ' northing, sets the scale again by itself.
        MathsExt.Calibration(51, -1, "30", Main.mapEasting, Main.mapNorthing)
        Assert.InRange(Main._latScale, -0.0091, -0.0089)
        Assert.Equal("N", Main.mapNS)
        ' South of the equator the hemisphere becomes "S", and the zone is floor((151.2 + 180) /
        ' 6) + 1 = 56.
        Main._Lat = -33.9
        Main._Lon = 151.2
        MathsExt.Calibration2()
        Assert.Equal("S", Main.mapNS)
        Assert.Equal("56", Main.mapZone)
        Assert.InRange(Main._latScale, -0.0091, -0.0089)
    End Sub

    <Fact>
    Public Sub DatumConversionsThroughTheMapDatum()
        ' With WGS 84 on both sides, each conversion returns the point unchanged; toMAP leaves
        ' _wgsLat at the constructor's 51.
        Dim ll = MathsExt.toMAP(51.5, -1.25)
        Assert.Equal(51.5, ll.lat)
        Assert.Equal(51, Main._wgsLat)
        MathsExt.WGStoMap(51.5, -1.25)
        Assert.Equal(-1.25, Main._wgsLon)
        ll = MathsExt.WGS(52, -2)
        Assert.Equal(-2, ll.lon)
        Assert.Equal(52, Main._wgsLat)
    End Sub

    <Fact>
    Public Sub WindArrowIsLoadedShownAndItsFileDeleted()
        ' The track file is loaded as track 3 and shown, then deleted; colour 255 shows as
        ' 16711680 (&HFF0000) in its header.
        Dim lines = MapLines(Sub() MathsExt.lineCalc(3, "Wind", 2, 270, 255, 2))
        Assert.Equal({"track 3: 4 points loaded", "track 3 shown"}, lines)
        Assert.False(IO.File.Exists(Application.StartupPath & "/tempWind.plt"))
        Assert.Contains(",2,16711680,Wind,", MathsExt.plotStr)
        Assert.Equal({"track 4: 4 points loaded", "track 4 shown"}, MapLines(Sub() MathsExt.lineCalcCurrent(4, "Now", 2, 90, 255, 3)))
        Assert.Contains(Environment.NewLine & "51,-1,1, -777", MathsExt.plotStr)
    End Sub

    <Fact>
    Public Sub LegsCirclesAndWaypointsReachTheMap()
        Dim lines = MapLines(Sub() MathsExt.drawLRN(51, -1, 1, 90, 1, 180, 5, "LRN", 255, 2))
        ' One km east is -1 + 0.01424 = -0.98576, and one km south is 51 - 0.00899 = 50.99101.
        Assert.StartsWith("waypoint LRN1 at 51.00000,-0.98576 ", lines(0))
        Assert.StartsWith("waypoint LRN2 at 50.99101,-0.98576 ", lines(1))
        Assert.Equal("track 5: 3 points loaded", lines(2))
        ' Single() fails if drawCircle prints anything besides loading its track.
        Assert.Equal("track 6: 9 points loaded", MapLines(Sub() MathsExt.drawCircle(8, 51, -1, 1, 6, 255, 2)).Single())
        lines = MapLines(Sub() MathsExt.wptCircle(4, 51, -1, 1))
        Assert.Equal(5, lines.Length)
        Assert.StartsWith("waypoint C5 at ", lines(4))
    End Sub

    <Fact>
    Public Sub ArcsAppendPointsByTheirSpan()
        ' Bigger arcs get fewer points: 0.5 km gives 42, 2 km 22, 4 km 12 and 1 km only 2; the
        ' last printed line ends with the radius in metres, such as "500m".
        For Each arc In {New With {.Dist = 0.5, .Points = 42}, New With {.Dist = 2.0, .Points = 22},
                         New With {.Dist = 4.0, .Points = 12}, New With {.Dist = 1.0, .Points = 2}}
            MathsExt.prepPlot("Arc", 2, 255)
            Dim lines = MapLines(Sub() MathsExt.drawArc(51, -1, arc.Dist, 90))
            Assert.Equal(arc.Points, Points())
            Assert.EndsWith("""" & arc.Dist * 1000 & "m""", lines.Last())
        Next
        MathsExt.prepPlot("Task", 2, 255)
        MathsExt.drawTaskArc(51, -1, 1, 0)
        MathsExt.drawWptId(51, -1, 1)
        MathsExt.lineCalc2(1, "Wind", 2, 270, 255, 2)
        ' drawTaskArc, drawWptId and lineCalc2 each add their points to the same plotStr: 40, 5
        ' and 4.
        Assert.Equal(40 + 5 + 4, Points())
    End Sub

    <Fact>
    Public Sub TransitIsDrawnOnlyWhenTheApiAnswered()
        Main.LastLat = 51
        Main.LastLon = -1
        Main._Track = 90
        Main._Bearing = 90
        Main._Dist = 500
        Main._turnVal = 30
        Main._Turn = "R"
        Main.OEfound = False
        ' Without the API answering, navTransit changes nothing on the map.
        Assert.Empty(MapLines(AddressOf MathsExt.navTransit))
        Main.OEfound = True
        Dim lines = MapLines(AddressOf MathsExt.navTransit)
        ' The latitude rises 0.00225, which is 0.25 km at 0.009 degrees per km; the name shows
        ' half of _Dist.
        Assert.Equal("waypoint Transit at 51.00225,-0.99288 ""250m""", lines.First(Function(l) l.StartsWith("waypoint Transit at")))
        ' The transit arc goes onto track 7, the value of T07.
        Assert.Equal({"track 7: 42 points loaded", "track 7 shown"}, lines.Skip(lines.Length - 2))
    End Sub

    <Fact>
    Public Sub GridReferencesAndColours()
        ' Digits two to five of the whole metres: 534567 gives "3456"; four digits are too few and
        ' throw.
        Assert.Equal("3456", MathsExt.eightFigGrid(534567.4))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() MathsExt.eightFigGrid(1234))
        ' The first two of seven digits: 5345678 gives "53".
        Assert.Equal("53", MathsExt.preGrid(5345678))
        Assert.Throws(Of InvalidCastException)(Function() MathsExt.preGrid(12345))
        ' Red and blue bytes trade places and the top byte is dropped: &H12345678 becomes
        ' &H785634, and then &H345678.
        Assert.Equal(&HFF0000, MathsExt.ColourToRGB(255))
        Assert.Equal(&H345678, MathsExt.ColourToRGB(MathsExt.ColourToRGB(&H12345678)))
        ' Each of the low three bytes is inverted: &HFF0000 becomes &HFFFF.
        Assert.Equal(&HFFFF, MathsExt.invRGB(&HFF0000))
    End Sub
End Class
