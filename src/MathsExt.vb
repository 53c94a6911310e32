' Geodesy and drawing helpers for a map overlay. They convert between degrees and radians, and
' compute great-circle distance and bearing, distance on the WGS 84 ellipsoid, and the text of
' track-point files that the ozi* calls load as tracks. Calibration or Calibration2 should run
' first. They set _latScale and _lonScale, the degrees-per-kilometre factors the drawing routines
' multiply by to turn kilometre offsets into latitude and longitude offsets. Drawing follows a
' fixed order: prepPlot or prepPlot3 resets the shared plotStr with a header, then writePlot and
' helpers such as drawArc, lineCalc2 and drawWptId append points, and finally plotStr is written
' to a temporary file and loaded into a track. plotStr2, filled by prepPlot2 and writePlot2, is a
' second buffer that works independently, while llNew, _wgsLat and _wgsLon hold the latest
' datum-conversion results.
Imports System.Globalization
Imports oziTarget.Main

Module MathsExt
    Public ctr As Integer = 1
    Public lastGroup As Integer
    ''' <summary>
    ''' fwdAz is written only by distVincenty, in radians. It keeps its previous value whenever that
    ''' function returns early.
    ''' </summary>
    Public d1, d2, d3, fwdAz As Double
    ''' <summary>
    ''' Track-file text buffers that grow by concatenation. Each prepPlot call replaces its buffer,
    ''' and each writePlot call appends one line to it.
    ''' </summary>
    Public plotStr, plotStr2 As String

    ''' <summary>
    ''' A latitude/longitude pair returned by the datum conversion functions.
    ''' </summary>
    Structure datumConv
        Dim lat, lon As Double
    End Structure
    ''' <summary>
    ''' WGS, WGStoMap and toMAP all overwrite this one shared value on every call. Because the
    ''' structure is a value type, callers receive a copy.
    ''' </summary>
    Public llNew As datumConv

    ''' <summary>
    ''' For example, 180 becomes π and 90 becomes about 1.5708.
    ''' </summary>
    Public Function degtorad(ByVal deg As Double) As Double
        Return deg / 180 * Math.PI
    End Function

    Public Function radtodeg(ByVal rad As Double) As Double
        Return rad / Math.PI * 180
    End Function

    ''' <summary>
    ''' Returns the great-circle distance in metres on a sphere of radius 6,371,000 m. Tracing (0,0)
    ''' to (0,1): dLon = 0.0174533 rad, a = sin²(0.0087266) ≈ 7.615e-5, c ≈ 0.0174533, so d ≈
    ''' 111,195 m.
    ''' </summary>
    Public Function distHalversine(ByVal lat0 As Double, ByVal lon0 As Double, ByVal lat1 As Double, ByVal lon1 As Double) As Double

        lat0 = degtorad(lat0)
        lat1 = degtorad(lat1)
        ' Negating both longitudes only flips the sign of dLon, and sin² removes that sign, so the
        ' distance is unchanged.
        lon0 = degtorad(lon0 * -1)
        lon1 = degtorad(lon1 * -1)

        Dim dLat As Double = lat1 - lat0
        Dim dLon As Double = lon1 - lon0
        ' a is the haversine of the central angle, and c = 2·asin(√a) turns it back into the angle
        ' in radians.
        Dim a As Double = (Math.Pow(Math.Sin(dLat / 2), 2)) + (Math.Cos(lat0) * Math.Cos(lat1) * (Math.Pow(Math.Sin(dLon / 2), 2)))
        Dim c As Double = 2 * (Math.Asin(Math.Sqrt(a)))
        Dim R As Long = 6371000
        Dim d As Double = R * c

        Return d

    End Function

    ''' <summary>
    ''' Returns the initial great-circle bearing from point 0 to point 1 in degrees, measured
    ''' clockwise from north. Example: from (0,0) to (0,1) it gives 90.
    ''' </summary>
    Public Function gcbearing(ByVal lat0 As Double, ByVal lon0 As Double, ByVal lat1 As Double, ByVal lon1 As Double) As Double

        Dim gcB As Double

        lat0 = degtorad(lat0)
        lat1 = degtorad(lat1)
        ' The longitudes are negated, so east longitudes become negative. sin(lon0 - lon1) is then
        ' positive when the destination lies east, which makes the result a clockwise bearing.
        lon0 = degtorad(lon0 * -1)
        lon1 = degtorad(lon1 * -1)


        If Math.Abs(Math.Cos(lat0)) < 0.0000000000000001 Then ' parallel of latitude
            ' Taken when the start point sits on a pole. At the north pole sin(lat0) = 1, giving
            ' π, which is 180°. At the south pole sin(lat0) = -1, giving 2π, which is 360°.
            gcB = (3 - Math.Sin(lat0)) * Math.PI / 2 ' = E or W
            gcB = radtodeg(gcB)
        Else
            ' Atan2 returns a value in (-π, π]. Modcrs then shifts it into (0, 2π] before it is
            ' converted to degrees.
            gcB = Modcrs(Math.Atan2((Math.Sin(lon0 - lon1) * Math.Cos(lat1)), (Math.Cos(lat0) * Math.Sin(lat1) - Math.Sin(lat0) * Math.Cos(lat1) * Math.Cos(lon0 - lon1))))
            gcB = radtodeg(gcB)
        End If

        Return gcB

    End Function


    ''' <summary>
    ''' Maps any angle in radians into the range (0, 2π]. For example, -π/2 gives md(2.5π, 2π) =
    ''' 0.5π and a result of 1.5π. An input of exactly 0 gives 2π, so a due-north course comes back
    ''' as 360°, not 0°.
    ''' </summary>
    Function Modcrs(ByVal crs As Double) As Double
        '  modulo 2pi (always returns a value between 0 and range)
        ' used for bearing in radians in which case modulo 2pi

        Dim range As Double = 2 * Math.PI
        Return (range - md(range - crs, range))

    End Function

    ''' <summary>
    ''' A floor-based modulo: Int rounds toward negative infinity. For a positive X the result is
    ''' therefore in [0, X), even when Y is negative. Example: md(-1, 360) = -1 - 360·(-1) = 359.
    ''' </summary>
    Public Function md(ByVal Y As Double, ByVal X As Double) As Double
        md = Y - (X * Int(Y / X))
    End Function

    ''' <summary>
    ''' An iterative ellipsoid solution. It returns metres rounded to 1 mm, returns 0 for coincident
    ''' points, and returns 1 when it does not converge within 10 passes.
    ''' </summary>
    Public Function distVincenty(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double) As Double
        ' Vincenty Inverse Solution of Geodesics on the Ellipsoid
        '
        ' from: T Vincenty, "Direct and Inverse Solutions of Geodesics on the
        '       Ellipsoid with application of nested equations", Survey Review,
        '       vol XXIII no 176, 1975
        '       http://www.ngs.noaa.gov/PUBS_LIB/inverse.pdf

        Dim s As Double
        ' a is the equatorial radius and b the polar radius in metres, so a² - b² drives the uSq
        ' correction below.
        Dim a As Double = 6378137
        Dim b As Double = 6356752.314245
        Dim f As Double = 1 / 298.257223563       ' WGS-84 ellipsoid params


        Dim L As Double = degtorad(lon2 - lon1)
        ' Reduced latitudes: the latitude on the auxiliary sphere, obtained by scaling tan(lat) by
        ' 1 - f.
        Dim U1 As Double = Math.Atan((1 - f) * Math.Tan(degtorad(lat1)))
        Dim U2 As Double = Math.Atan((1 - f) * Math.Tan(degtorad(lat2)))

        Dim sinU1 As Double = Math.Sin(U1)
        Dim cosU1 As Double = Math.Cos(U1)
        Dim sinU2 As Double = Math.Sin(U2)
        Dim cosU2 As Double = Math.Cos(U2)

        Dim lambda, lambdaP As Double
        Dim iterLimit As Integer
        Dim sinLambda, cosLambda, sinSigma, cosSigma, sigma, cosSqAlpha, cos2SigmaM As Double

        lambda = L
        lambdaP = 2 * Math.PI
        iterLimit = 10
        ' lambdaP starts at 2pi so the first pass always runs. The loop ends when lambda changes
        ' by no more than 1e-12 radians between passes, or after iterLimit passes.
        Do While (Math.Abs(lambda - lambdaP) > 10 ^ -12 AndAlso iterLimit > 0)

            sinLambda = Math.Sin(lambda)
            cosLambda = Math.Cos(lambda)

            sinSigma = Math.Sqrt((cosU2 * sinLambda) * (cosU2 * sinLambda) + (cosU1 * sinU2 - sinU1 * cosU2 * cosLambda) * (cosU1 * sinU2 - sinU1 * cosU2 * cosLambda))
            ' A zero sinSigma means the two points coincide. The early return also avoids dividing
            ' by zero when sinAlpha is computed.
            If (sinSigma = 0) Then
                Return 0 ' co-incident points
            End If
            cosSigma = sinU1 * sinU2 + cosU1 * cosU2 * cosLambda
            sigma = Math.Atan2(sinSigma, cosSigma)
            Dim sinAlpha As Double = cosU1 * cosU2 * sinLambda / sinSigma
            cosSqAlpha = 1 - sinAlpha * sinAlpha
            ' When both points are on the equator, cosSqAlpha is 0 and this division produces NaN.
            ' The next lines replace it with 0.
            cos2SigmaM = cosSigma - 2 * sinU1 * sinU2 / cosSqAlpha
            If Double.IsNaN(cos2SigmaM) Then
                cos2SigmaM = 0 ' equatorial line: cosSqAlpha = 0
            End If

            Dim C As Double = f / 16 * cosSqAlpha * (4 + f * (4 - 3 * cosSqAlpha))
            lambdaP = lambda
            ' Each pass feeds the new lambda back into the next pass's sines. lambdaP keeps the
            ' old value for the convergence test.
            lambda = L + (1 - C) * f * sinAlpha * (sigma + C * sinSigma * (cos2SigmaM + C * cosSigma * (-1 + 2 * cos2SigmaM * cos2SigmaM)))
            iterLimit -= 1
        Loop

        If iterLimit = 0 Then
            Return 1 ' formula failed to converge
        End If

        ' uSq, A3 and B3 are the series corrections that turn the angular distance sigma into
        ' metres along the ellipsoid.
        Dim uSq As Double = cosSqAlpha * (a * a - b * b) / (b * b)
        Dim A3 As Double = 1 + uSq / 16384 * (4096 + uSq * (-768 + uSq * (320 - 175 * uSq)))
        Dim B3 As Double = uSq / 1024 * (256 + uSq * (-128 + uSq * (74 - 47 * uSq)))
        Dim deltaSigma As Double = B3 * sinSigma * (cos2SigmaM + B3 / 4 * (cosSigma * (-1 + 2 * cos2SigmaM * cos2SigmaM) - B3 / 6 * cos2SigmaM * (-3 + 4 * sinSigma * sinSigma) * (-3 + 4 * cos2SigmaM * cos2SigmaM)))
        s = b * A3 * (sigma - deltaSigma)
        s = Math.Round(s, 3) ' round to 1mm precision

        ' The forward azimuth, in radians in (-π, π], is computed from the lambda of the final
        ' pass. It is not normalised to 0..2π.
        fwdAz = Math.Atan2(cosU2 * sinLambda, cosU1 * sinU2 - sinU1 * cosU2 * cosLambda)

        Return s

    End Function

    ''' <summary>
    ''' Uses the same iteration as distVincenty, with three differences. It allows up to 100 passes,
    ''' it uses shorter series for A3 and B3 with the B3/6 term of deltaSigma dropped, and it does
    ''' not set fwdAz.
    ''' </summary>
    Public Function distVincenty2(ByVal lat0 As Double, ByVal lon0 As Double, ByVal lat1 As Double, ByVal lon1 As Double) As Double
        ' Vincenty Inverse Solution of Geodesics on the Ellipsoid
        '
        ' from: T Vincenty, "Direct and Inverse Solutions of Geodesics on the
        '       Ellipsoid with application of nested equations", Survey Review,
        '       vol XXIII no 176, 1975
        '       http://www.ngs.noaa.gov/PUBS_LIB/inverse.pdf

        Dim s As Double
        Dim a As Double = 6378137
        Dim b As Double = 6356752.314245
        Dim f As Double = 1 / 298.257223563       ' WGS-84 ellipsoid params


        Dim L As Double = degtorad(lon1 - lon0)
        Dim U1 As Double = Math.Atan((1 - f) * Math.Tan(degtorad(lat0)))
        Dim U2 As Double = Math.Atan((1 - f) * Math.Tan(degtorad(lat1)))

        Dim sinU1 As Double = Math.Sin(U1)
        Dim cosU1 As Double = Math.Cos(U1)
        Dim sinU2 As Double = Math.Sin(U2)
        Dim cosU2 As Double = Math.Cos(U2)

        Dim lambda, lambdaP As Double
        Dim iterLimit As Integer
        Dim sinSigma, cosSigma, sigma, cosSqAlpha, cos2SigmaM As Double

        lambda = L
        lambdaP = 2 * Math.PI
        iterLimit = 100
        Do While (Math.Abs(lambda - lambdaP) > 10 ^ -12 AndAlso iterLimit > 0)

            Dim sinLambda As Double = Math.Sin(lambda)
            Dim cosLambda As Double = Math.Cos(lambda)

            sinSigma = Math.Sqrt((cosU2 * sinLambda) * (cosU2 * sinLambda) + (cosU1 * sinU2 - sinU1 * cosU2 * cosLambda) * (cosU1 * sinU2 - sinU1 * cosU2 * cosLambda))
            If (sinSigma = 0) Then
                Return 0 ' co-incident points
            End If
            cosSigma = sinU1 * sinU2 + cosU1 * cosU2 * cosLambda
            sigma = Math.Atan2(sinSigma, cosSigma)
            Dim sinAlpha As Double = cosU1 * cosU2 * sinLambda / sinSigma
            cosSqAlpha = 1 - sinAlpha * sinAlpha
            cos2SigmaM = cosSigma - 2 * sinU1 * sinU2 / cosSqAlpha
            If Double.IsNaN(cos2SigmaM) Then
                cos2SigmaM = 0 ' equatorial line: cosSqAlpha = 0
            End If

            Dim C As Double = f / 16 * cosSqAlpha * (4 + f * (4 - 3 * cosSqAlpha))
            lambdaP = lambda
            lambda = L + (1 - C) * f * sinAlpha * (sigma + C * sinSigma * (cos2SigmaM + C * cosSigma * (-1 + 2 * cos2SigmaM * cos2SigmaM)))
            iterLimit -= 1
        Loop

        If iterLimit = 0 Then
            Return 1 ' formula failed to converge
        End If

        Dim uSq As Double = cosSqAlpha * (a * a - b * b) / (b * b)
        ' These are the shorter series forms, with fewer polynomial terms in uSq than the ones in
        ' distVincenty.
        Dim A3 As Double = 1 + uSq / 256 * (64 + uSq * (-12 + 5 * uSq))
        Dim B3 As Double = uSq / 512 * (128 + uSq * (-64 + 37 * uSq))
        Dim deltaSigma As Double = B3 * sinSigma * (cos2SigmaM + B3 / 4 * (cosSigma * (-1 + 2 * cos2SigmaM * cos2SigmaM)))
        s = b * A3 * (sigma - deltaSigma)
        s = Math.Round(s, 3) ' round to 1mm precision

        Return s

    End Function

    ''' <summary>
    ''' Starts a new track in plotStr, discarding anything already in it. Track width and colour go
    ''' into the fifth header line, and the datum line is fixed at WGS 84.
    ''' </summary>
    Public Sub prepPlot(ByVal name As String, ByVal trkW As Integer, ByVal trkC As Integer)
        plotStr = "OziExplorer Track Point File Version 2.0" & Environment.NewLine
        plotStr = plotStr & "WGS 84" & Environment.NewLine
        plotStr = plotStr & "Altitude is in Feet" & Environment.NewLine
        plotStr = plotStr & "Reserved 3" & Environment.NewLine
        ' The name is inserted without escaping, so a comma in it adds an extra field to this
        ' line.
        plotStr = plotStr & "0," & CStr(trkW) & "," & CStr(trkC) & "," & name & ",0" & Environment.NewLine
        plotStr = plotStr & "1" & Environment.NewLine
    End Sub

    ''' <summary>
    ''' Same header as prepPlot, but written to plotStr2, so a second track can be built without
    ''' touching plotStr.
    ''' </summary>
    Public Sub prepPlot2(ByVal name As String, ByVal trkW As Integer, ByVal trkC As Integer)
        plotStr2 = "OziExplorer Track Point File Version 2.0" & Environment.NewLine
        plotStr2 = plotStr2 & "WGS 84" & Environment.NewLine
        plotStr2 = plotStr2 & "Altitude is in Feet" & Environment.NewLine
        plotStr2 = plotStr2 & "Reserved 3" & Environment.NewLine
        plotStr2 = plotStr2 & "0," & CStr(trkW) & "," & CStr(trkC) & "," & name & ",0" & Environment.NewLine
        plotStr2 = plotStr2 & "1" & Environment.NewLine
    End Sub

    ''' <summary>
    ''' Same as prepPlot, except the datum line is the current map datum name returned by
    ''' oziGetMapDatum. The points written afterwards should therefore already be in that datum.
    ''' </summary>
    Public Sub prepPlot3(ByVal name As String, ByVal trkW As Integer, ByVal trkC As Integer)
        oziGetMapDatum(mapdatum, dataLength)
        plotStr = "OziExplorer Track Point File Version 2.0" & Environment.NewLine
        plotStr = plotStr & mapdatum & Environment.NewLine
        plotStr = plotStr & "Altitude is in Feet" & Environment.NewLine
        plotStr = plotStr & "Reserved 3" & Environment.NewLine
        plotStr = plotStr & "0," & CStr(trkW) & "," & CStr(trkC) & "," & name & ",0" & Environment.NewLine
        plotStr = plotStr & "1" & Environment.NewLine
    End Sub

    ''' <summary>
    ''' Appends one point line to plotStr. Callers pass brk = 1 for the first point of each separate
    ''' line and 0 for points joined to the previous one.
    ''' </summary>
    Public Sub writePlot(ByVal lat As Double, ByVal lon As Double, ByVal brk As Integer)
        Dim Num As Decimal = CType(lat, Decimal)
        Dim Num2 As Decimal = CType(lon, Decimal)

        ' Converting through Decimal and the invariant culture always gives a '.' decimal
        ' separator and no exponent notation. This matters because commas separate the fields.
        Dim strNum As String = Num.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Dim strNum2 As String = Num2.ToString(System.Globalization.CultureInfo.InvariantCulture)

        plotStr = plotStr & strNum & "," & strNum2 & "," & CStr(brk) & ", -777" & Environment.NewLine
    End Sub
    ''' <summary>
    ''' Same line format as writePlot, but appended to plotStr2.
    ''' </summary>
    Public Sub writePlot2(ByVal lat As Double, ByVal lon As Double, ByVal brk As Integer)
        Dim Num As Decimal = CType(lat, Decimal)
        Dim Num2 As Decimal = CType(lon, Decimal)

        Dim strNum As String = Num.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Dim strNum2 As String = Num2.ToString(System.Globalization.CultureInfo.InvariantCulture)

        plotStr2 = plotStr2 & strNum & "," & strNum2 & "," & CStr(brk) & ", -777" & Environment.NewLine
    End Sub

    ''' <summary>
    ''' Derives the degrees-per-kilometre scales at a known point. It offsets the grid position 5000
    ''' m north and 5000 m east and converts each offset back to latitude/longitude in the map
    ''' datum.
    ''' </summary>
    Public Sub Calibration(ByVal lat As Double, _
                           ByVal lon As Double, _
                           ByRef UTMzone As String, _
                           ByVal easting As Double, _
                           ByVal northing As Double)

        Dim Lat1 As Double = lat
        Dim Lon1 As Double = lon
        UTMzone.ToString()
        Dim NS As String
        Dim E1, N1, E2, N2 As Double

        E1 = easting
        N1 = northing

        ' A latitude of exactly 0 is treated as southern.
        If Lat1 > 0 Then
            NS = "N"
        Else
            NS = "S"
        End If
        Dim gridEast, gridNorth, llLat, llLon, grpE, grpN, Rath1, dif1, dif2 As Double
        Dim datum As String = ""
        Dim dataLength As Integer

        oziGetMapDatum(datum, dataLength)

        oziConvertGrid2LL(1, UTMzone, NS, E1, N1 + 5000, datum, llLat, llLon, gridEast, gridNorth, grpE, grpN, Rath1, dif1, dif2)

        N2 = llLat
        ' The north point has the larger latitude, so this result is negative: the change in
        ' degrees per km, negated. Example: if 5 km north is 0.045° further, _latScale = -0.009.
        ' The drawing code subtracts offsets times this scale, which moves a point along the given
        ' bearing.
        _latScale = CDbl(CStr((Lat1 - N2) / 5))

        oziConvertGrid2LL(1, UTMzone, NS, E1 + 5000, N1, datum, llLat, llLon, gridEast, gridNorth, grpE, grpN, Rath1, dif1, dif2)

        E2 = llLon
        ' Similarly negative for longitude, because the east point has the larger longitude.
        _lonScale = CDbl(CStr((Lon1 - E2) / 5))

        ' Records the calibration point in the shared map fields before asking for a redraw.
        mapKnown = True
        mapZone = UTMzone
        mapNS = NS
        mapEasting = E1
        mapNorthing = N1
        mapLat = Lat1
        mapLon = Lon1

        oziRefreshMap()
    End Sub

    ''' <summary>
    ''' Does the same as Calibration, but from the current _Lat/_Lon. It gets the zone and
    ''' easting/northing itself, always uses the WGS 84 datum, and does not refresh the map.
    ''' </summary>
    Public Sub Calibration2()
        'Calibrates the map, covers grids too.

        Dim Lat1 As Double = _Lat
        Dim Lon1 As Double = _Lon
        Dim E1, N1, E2, N2, llLat, llLon As Double
        Dim zone As String = ""
        Dim NS As String
        Dim gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2 As Double
        Dim UTMzone As String = ""

        ' The fifth argument receives the zone string. That string, not UTMzone, is what the later
        ' grid conversions use.
        oziConvertLL2Grid(1, _Lat, _Lon, UTMzone, zone, E1, N1, gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2)
        If Lat1 > 0 Then
            NS = "N"
        Else
            NS = "S"
        End If

        oziConvertGrid2LL(1, zone, NS, E1, N1 + 5000, "WGS 84", llLat, llLon, gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2)

        N2 = llLat
        _latScale = CDbl(CStr((Lat1 - N2) / 5))

        oziConvertGrid2LL(1, zone, NS, E1 + 5000, N1, "WGS 84", llLat, llLon, gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2)

        E2 = llLon
        _lonScale = CDbl(CStr((Lon1 - E2) / 5))

        mapKnown = True
        mapZone = zone
        mapNS = NS
        mapEasting = E1
        mapNorthing = N1
        mapLat = Lat1
        mapLon = Lon1
    End Sub

    ''' <summary>
    ''' Keeps the four digits from the 10 km place down to the 10 m place. Example: 512345.6 rounds
    ''' to "512346", and Substring(1,4) gives "1234". The rounded value needs at least five digits,
    ''' or Substring throws.
    ''' </summary>
    Public Function eightFigGrid(ByVal s As Double) As String
        s = Math.Round(s, 0)
        Dim Number As String = s.ToString
        Dim i As Integer = Number.Length
        Return Number.Substring(i - 5, 4)
    End Function

    ''' <summary>
    ''' Draws a wind line through the WGS position _wgsLat/_wgsLon into track trkOne. Both ends are
    ''' lineLength km from that position, and an arrowhead sits at the end along the Wind bearing.
    ''' </summary>
    Public Sub lineCalc(ByVal trkOne As Integer, _
                           ByVal trkName As String, _
                           ByVal lineLength As Double, _
                           ByVal Wind As Double, _
                           ByVal Colour As Integer, _
                           ByVal Width As Integer)

        Dim lat0, lon0, WindRad, recipRad, recip, latp2, lonp2 As Double
        Dim tmpWind As Double
        Dim lat1, lon1 As Double

        lat1 = _wgsLat
        lon1 = _wgsLon
        tmpWind = CDbl(CStr(Wind))
        WindRad = degtorad(tmpWind)
        recip = calcRecip(tmpWind)
        recipRad = degtorad(recip)
        ' This end is along the reciprocal bearing. Because the scales from Calibration are
        ' negative, subtracting moves the point along the bearing.
        latp2 = lat1 - (Math.Cos(recipRad) * (lineLength * _latScale))
        lonp2 = lon1 - (Math.Sin(recipRad) * (lineLength * _lonScale))
        ' The far end is along the Wind bearing itself, and the arrowhead is built around it.
        lat0 = lat1 - (Math.Cos(WindRad) * (lineLength * _latScale))
        lon0 = lon1 - (Math.Sin(WindRad) * (lineLength * _lonScale))
        Dim lat2, lon2, lat3, lon3, arrowLength, arrowAngle As Double
        arrowLength = 0.15
        arrowAngle = 15
        ' The barb tip is 0.15 km back toward the centre, rotated 15° from the reciprocal bearing.
        ' Example: Wind 40 gives recip 220 and a barb at 205°. If recip is below 15, Mod leaves a
        ' negative angle, which sin and cos still handle correctly.
        Dim radAng As Double = degtorad((recip - arrowAngle) Mod 360)
        lat2 = lat0 - (Math.Cos(radAng) * (arrowLength * _latScale))
        lon2 = lon0 - (Math.Sin(radAng) * (arrowLength * _lonScale))
        ' The barb's return point lies on the line itself, 0.1125 km (0.75 × 0.15) back from the
        ' tip.
        lat3 = lat0 - (Math.Cos(recipRad) * (arrowLength * 0.75 * _latScale))
        lon3 = lon0 - (Math.Sin(recipRad) * (arrowLength * 0.75 * _lonScale))

        ' The drawing order is latp2 → lat0 → barb → line point. The first point has brk = 1, so
        ' this shape does not join any earlier segment.
        prepPlot(trkName, 2, ColourToRGB(Colour))
        writePlot(latp2, lonp2, 1)
        writePlot(lat0, lon0, 0)
        writePlot(lat2, lon2, 0)
        writePlot(lat3, lon3, 0)

        Dim fileWriter As System.IO.StreamWriter
        ' The track is passed through a temporary file in the application folder. It is
        ' overwritten, loaded into trkOne, then deleted.
        fileWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "/tempWind.plt", False)
        fileWriter.WriteLine(plotStr)
        fileWriter.Close()
        oziLoadTrackFile(trkOne, Application.StartupPath & "/tempWind.plt")
        System.IO.File.Delete(Application.StartupPath & "/tempWind.plt")

        oziShowTrack(trkOne)
        oziRefreshMap()
    End Sub
    ''' <summary>
    ''' Computes the same wind line as lineCalc, but only appends the four points to plotStr. The
    ''' caller must have called prepPlot first, and must write and load the file afterwards.
    ''' </summary>
    Public Sub lineCalc2(ByVal trkOne As Integer, _
                           ByVal trkName As String, _
                           ByVal lineLength As Double, _
                           ByVal Wind As Double, _
                           ByVal Colour As Integer, _
                           ByVal Width As Integer)

        Dim lat0, lon0, WindRad, recipRad, recip, latp2, lonp2 As Double
        Dim tmpWind As Double
        Dim lat1, lon1 As Double

        lat1 = _wgsLat
        lon1 = _wgsLon
        tmpWind = CDbl(CStr(Wind))
        WindRad = degtorad(tmpWind)
        recip = calcRecip(tmpWind)
        recipRad = degtorad(recip)
        latp2 = lat1 - (Math.Cos(recipRad) * (lineLength * _latScale))
        lonp2 = lon1 - (Math.Sin(recipRad) * (lineLength * _lonScale))
        lat0 = lat1 - (Math.Cos(WindRad) * (lineLength * _latScale))
        lon0 = lon1 - (Math.Sin(WindRad) * (lineLength * _lonScale))
        Dim lat2, lon2, lat3, lon3, arrowLength, arrowAngle As Double
        arrowLength = 0.15
        arrowAngle = 15
        Dim radAng As Double = degtorad((recip - arrowAngle) Mod 360)
        lat2 = lat0 - (Math.Cos(radAng) * (arrowLength * _latScale))
        lon2 = lon0 - (Math.Sin(radAng) * (arrowLength * _lonScale))
        lat3 = lat0 - (Math.Cos(recipRad) * (arrowLength * 0.75 * _latScale))
        lon3 = lon0 - (Math.Sin(recipRad) * (arrowLength * 0.75 * _lonScale))

        writePlot(latp2, lonp2, 1)
        writePlot(lat0, lon0, 0)
        writePlot(lat2, lon2, 0)
        writePlot(lat3, lon3, 0)
    End Sub
    ''' <summary>
    ''' Draws two joined legs. The first runs L1 km on bearing d1 from (lat, lon); the second runs
    ''' L2 km on bearing d2 from the end of the first. A waypoint is created at each leg end and the
    ''' path is loaded into track trkOne.
    ''' </summary>
    Public Sub drawLRN(ByVal lat As Double, ByVal lon As Double, ByVal L1 As Double, _
                       ByVal d1 As Double, ByVal L2 As Double, ByVal d2 As Double, _
                       ByVal trkOne As Integer, ByVal trkName As String, _
        ByVal Colour As Integer, ByVal Width As Integer)

        Dim lat2, lon2, lat3, lon3 As Double

        ' These parameters hide the module fields d1 and d2, so the module fields are not changed
        ' here.
        d1 = degtorad(d1)
        d2 = degtorad(d2)
        lat2 = lat - (Math.Cos(d1) * (L1 * _latScale))
        lon2 = lon - (Math.Sin(d1) * (L1 * _lonScale))

        ' Each call creates its waypoint under the fixed name LRN1 or LRN2.
        oziCreateWP("LRN1", -1, lat2, lon2, -1, -1, -1, -1, -1, -1, -1, 0, "Made by oziTarget", -1, -1, -1)
        lat3 = lat2 - (Math.Cos(d2) * (L2 * _latScale))
        lon3 = lon2 - (Math.Sin(d2) * (L2 * _lonScale))
        oziCreateWP("LRN2", -1, lat3, lon3, -1, -1, -1, -1, -1, -1, -1, 0, "Made by oziTarget", -1, -1, -1)

        ' The path has three points: start, first leg end, second leg end.
        prepPlot(trkName, 2, ColourToRGB(Colour))
        writePlot(lat, lon, 1)
        writePlot(lat2, lon2, 0)
        writePlot(lat3, lon3, 0)

        Dim fileWriter As System.IO.StreamWriter
        fileWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "/tempLine.plt", False)
        fileWriter.WriteLine(plotStr)
        fileWriter.Close()
        oziLoadTrackFile(trkOne, Application.StartupPath & "/tempLine.plt")
        System.IO.File.Delete(Application.StartupPath & "/tempLine.plt")
    End Sub
    ''' <summary>
    ''' Draws a one-sided wind line from the current _Lat/_Lon to the point lineLength km along
    ''' Wind, with the same arrowhead as lineCalc. Unlike lineCalc, it uses the Width argument.
    ''' </summary>
    Public Sub lineCalcCurrent(ByVal trkOne As Integer, _
                           ByVal trkName As String, _
                           ByVal lineLength As Double, _
                           ByVal Wind As Double, _
                           ByVal Colour As Integer, _
                           ByVal Width As Integer)

        Dim tmpWind, recip, lat1, lon1, lat0, lon0, lat2, lon2, lat3, lon3 As Double

        lat1 = _Lat
        lon1 = _Lon
        Dim latD As Double = lineLength * _latScale
        Dim lonD As Double = lineLength * _lonScale
        tmpWind = CDbl(CStr(Wind))
        ' 0.01745329252 is π/180 to 11 decimal places, so this is an inline degrees-to-radians
        ' conversion.
        Dim WindRad As Double = tmpWind * 0.01745329252
        recip = calcRecip(tmpWind)
        Dim recipRad As Double = recip * 0.01745329252
        lat0 = lat1 - (Math.Cos(WindRad) * latD)
        lon0 = lon1 - (Math.Sin(WindRad) * lonD)
        Dim arrowLength As Double = 0.15
        Dim arrowAngle As Double = 15
        Dim arrowAngleRad As Double = ((recip - arrowAngle) Mod 360) * 0.01745329252
        ' latD and lonD are reused here, rescaled for the arrowhead lengths.
        latD = arrowLength * _latScale
        lonD = arrowLength * _lonScale
        lat2 = lat0 - (Math.Cos(arrowAngleRad) * latD)
        lon2 = lon0 - (Math.Sin(arrowAngleRad) * lonD)
        latD = arrowLength * 0.75 * _latScale
        lonD = arrowLength * 0.75 * _lonScale
        lat3 = lat0 - (Math.Cos(recipRad) * latD)
        lon3 = lon0 - (Math.Sin(recipRad) * lonD)

        prepPlot(trkName, Width, ColourToRGB(Colour))
        ' The line starts at the current position itself, not at a reciprocal point.
        writePlot(_Lat, _Lon, 1)
        writePlot(lat0, lon0, 0)
        writePlot(lat2, lon2, 0)
        writePlot(lat3, lon3, 0)


        Dim fileWriter As System.IO.StreamWriter
        fileWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "/tempWind.plt", False)
        fileWriter.WriteLine(plotStr)
        fileWriter.Close()
        oziLoadTrackFile(trkOne, Application.StartupPath & "/tempWind.plt")
        System.IO.File.Delete(Application.StartupPath & "/tempWind.plt")

        oziShowTrack(trkOne)
        oziRefreshMap()
    End Sub
    ''' <summary>
    ''' Returns the opposite bearing. Example: 200 gives 20, 90 gives 270, and 180 gives 0. Inputs
    ''' are not normalised first, so -10 gives 170.
    ''' </summary>
    Public Function calcRecip(ByVal bearingIn As Double) As Double
        Dim Recip As Double
        If bearingIn >= 180 Then
            Recip = bearingIn - 180
        Else
            Recip = bearingIn + 180
        End If
        Return Recip
    End Function
    ''' <summary>
    ''' Converts a map-datum point to WGS 84. The values left in lat and lon after oziConvertDatum
    ''' are stored in llNew and in _wgsLat/_wgsLon, which lineCalc reads.
    ''' </summary>
    Public Function WGS(ByVal lat As Double, ByVal lon As Double) As datumConv
        Dim wgsName As String = "WGS 84"

        oziGetMapDatum(mapdatum, dataLength)
        oziConvertDatum(mapdatum, wgsName, lat, lon)

        llNew.lat = lat
        llNew.lon = lon

        _wgsLat = lat
        _wgsLon = lon

        Return llNew

    End Function

    ''' <summary>
    ''' Converts in the other direction, from WGS 84 to the map datum. It still writes the result
    ''' into _wgsLat/_wgsLon, so lineCalc will then draw from a map-datum position.
    ''' </summary>
    Public Function WGStoMap(ByVal lat As Double, ByVal lon As Double) As datumConv
        Dim WGS As String = "WGS 84"

        oziGetMapDatum(mapdatum, dataLength)
        oziConvertDatum(WGS, mapdatum, lat, lon)

        llNew.lat = lat
        llNew.lon = lon

        _wgsLat = lat
        _wgsLon = lon

        Return llNew

    End Function

    ''' <summary>
    ''' Same conversion as WGStoMap, but it leaves _wgsLat and _wgsLon unchanged.
    ''' </summary>
    Public Function toMAP(ByVal lat As Double, ByVal lon As Double) As datumConv
        Dim WGS As String = "WGS 84"

        oziGetMapDatum(mapdatum, dataLength)
        oziConvertDatum(WGS, mapdatum, lat, lon)

        llNew.lat = lat
        llNew.lon = lon

        Return llNew

    End Function

    ''' <summary>
    ''' Swaps the low and high bytes of the low 24 bits and keeps the middle byte. Example:
    ''' &amp;H0000FF (255) becomes &amp;HFF0000, and &amp;H123456 becomes &amp;H563412.
    ''' </summary>
    Public Function ColourToRGB(ByVal a As Integer) As Integer

        Return CInt((((a And &HFFFFFF) And &HFFL) * 65536L) Or ((((a And &HFFFFFF) \ 256L) And &HFFL) * 256L) Or (((a And &HFFFFFF) \ 65536L) And &HFFL))

    End Function
    ''' <summary>
    ''' Subtracts from &amp;HFFFFFF to invert each channel. Example: &amp;H00FF00 becomes
    ''' &amp;HFF00FF.
    ''' </summary>
    Public Function invRGB(ByVal a As Integer) As Integer
        Return &HFFFFFF - a
    End Function
    ''' <summary>
    ''' Places iters + 1 waypoints named C1, C2, … on a circle of radius dist km. With iters = 4,
    ''' the angles are 90, 180, 270, 360 and 450 degrees, so the last point repeats the first.
    ''' </summary>
    Public Sub wptCircle(ByVal iters As Long, ByVal wpLat As Double, ByVal wpLon As Double, ByVal dist As Double)

        Dim cLat, cLon, arc, latAdj, lonAdj As Double
        Dim ctr1 As Integer
        latAdj = dist * _latScale
        lonAdj = dist * _lonScale

        For ctr1 = 1 To iters + 1

            arc = (360 / iters) * ctr1 * 0.01745329252
            cLat = wpLat + (Math.Cos(arc) * latAdj)
            cLon = wpLon + (Math.Sin(arc) * lonAdj)
            oziCreateWP("C" & CStr(ctr1), -1, cLat, cLon, 50, -1, -1, -1, -1, -1, -1, 0, "Test Circle", -1, -1, -1)

        Next ctr1
    End Sub
    ''' <summary>
    ''' Builds a closed circle track of radius dist km and loads it into trackNo. The extra point at
    ''' ctr1 = iters + 1 closes the loop.
    ''' </summary>
    Public Sub drawCircle(ByVal iters As Long, ByVal wpLat As Double, ByVal wpLon As Double, _
                          ByVal dist As Double, ByVal trackNo As Integer, ByVal colour As Integer, _
                          ByVal width As Integer)

        Dim cLat, cLon, arc, latAdj, lonAdj As Double
        Dim ctr1 As Integer
        latAdj = dist * _latScale
        lonAdj = dist * _lonScale


        ' Unlike drawLRN, the colour is not passed through ColourToRGB here.
        prepPlot("LRN in Circle", width, colour)

        For ctr1 = 1 To iters + 1

            arc = (360 / iters) * ctr1 * 0.01745329252
            cLat = wpLat + (Math.Cos(arc) * latAdj)
            cLon = wpLon + (Math.Sin(arc) * lonAdj)

            If ctr1 = 1 Then
                writePlot(cLat, cLon, 1)
            Else
                writePlot(cLat, cLon, 0)
            End If

        Next ctr1

        Dim fileWriter As System.IO.StreamWriter
        fileWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "/tempLine.plt", False)
        fileWriter.WriteLine(plotStr)
        fileWriter.Close()
        oziLoadTrackFile(trackNo, Application.StartupPath & "/tempLine.plt")
        System.IO.File.Delete(Application.StartupPath & "/tempLine.plt")

    End Sub
    ''' <summary>
    ''' Appends to plotStr a radius line from the centre to a point dist km out on bearing start. It
    ''' then appends an arc around start, and replaces the Transit waypoint with one at the radius
    ''' end, labelled with dist in metres.
    ''' </summary>
    Public Sub drawArc(ByVal wpLat As Double, ByVal wpLon As Double, ByVal dist As Double, ByVal start As Double)

        Dim Lat, Lon, arc, latAdj, lonAdj As Double
        Dim ctr1 As Integer
        Dim act As Integer
        Dim _nttAngle As Integer = 120
        Dim arcStep As Double
        Dim arcLength As Integer
        ' The step is 3°, so arcs of 120°, 60° and 30° take 40, 20 and 10 points.
        arcStep = 360 / _nttAngle
        ' The arc narrows as the radius grows. A dist of exactly 1 or exactly 3 matches no branch,
        ' so arcLength stays 0 and no arc points are drawn.
        If dist < 1 Then
            arcLength = 120
        ElseIf dist > 1 And dist < 3 Then
            arcLength = 60
        ElseIf dist > 3 Then
            arcLength = 30
        End If

        act = CInt(Math.Round(arcLength / arcStep, 0))

        latAdj = dist * _latScale
        lonAdj = dist * _lonScale

        writePlot(wpLat, wpLon, 1)

        arc = degtorad(start)
        ' The offset is added here, where lineCalc subtracts it. With the same scales, the point
        ' lands on the opposite side from where lineCalc would put it for the same bearing.
        Lat = wpLat + Math.Cos(arc) * latAdj
        Lon = wpLon + Math.Sin(arc) * lonAdj
        writePlot(Lat, Lon, 0)
        oziDeleteWpByName("Transit")
        oziCreateWP("Transit", 1, Lat, Lon, -777, -1, -1, -1, -1, -1, -1, 0, CStr(Math.Round(dist * 1000, 0)) & "m", -1, -1, -1)

        ' Example: start 90 with a 60° arc becomes 120. The loop then draws angles 117, 114, …
        ' down to 60, which is roughly centred on the radius line.
        start = start + (arcLength / 2)

        For ctr1 = 1 To act

            arc = (start - (arcStep * ctr1)) * 0.01745329252
            Lat = wpLat + Math.Cos(arc) * latAdj
            Lon = wpLon + Math.Sin(arc) * lonAdj
            If ctr1 = 1 Then
                ' The first arc point has brk = 1, so the arc starts a new segment instead of
                ' joining the end of the radius line.
                writePlot(Lat, Lon, 1)
            Else
                writePlot(Lat, Lon, 0)
            End If

        Next ctr1

    End Sub


    ''' <summary>
    ''' Appends to plotStr only a 120° arc of 40 points, with no radius line or waypoint. The caller
    ''' must have called prepPlot first.
    ''' </summary>
    Public Sub drawTaskArc(ByVal wpLat As Double, ByVal wpLon As Double, ByVal dist As Double, ByVal start As Double)

        Dim Lat, Lon, arc, latAdj, lonAdj As Double
        Dim ctr1 As Integer
        Dim act As Integer
        Dim _nttAngle As Integer = 120
        Dim arcStep As Double
        Dim arcLength As Integer
        arcStep = 360 / _nttAngle
        arcLength = 120


        act = CInt(Math.Round(arcLength / arcStep, 0))

        latAdj = dist * _latScale
        lonAdj = dist * _lonScale

        ' The added 180 cancels the added-offset sign flip. Example: start 0 gives angles 237 down
        ' to 120, which lie where subtraction at 57 down to -60 would place them.
        start = start + 180 + (arcLength / 2)

        For ctr1 = 1 To act

            arc = (start - (arcStep * ctr1)) * 0.01745329252
            Lat = wpLat + Math.Cos(arc) * latAdj
            Lon = wpLon + Math.Sin(arc) * lonAdj
            If ctr1 = 1 Then
                writePlot(Lat, Lon, 1)
            Else
                writePlot(Lat, Lon, 0)
            End If

        Next ctr1

    End Sub

    ''' <summary>
    ''' Redraws the transit track T07. It recalibrates at LastLat/LastLon, finds the point _Dist
    ''' metres along _Bearing, and draws an arc there whose radius is the cross-track distance
    ''' sin(_turnVal) × _Dist, centred on a bearing 90° off _Track.
    ''' </summary>
    Public Sub navTransit()
        'Transit line between calibration markers
        Dim Lat, NewDist, NewTurn, NewBearing As Double
        Dim LatLonStr As String

        If OEfound Then

            ' MsgBox is modal, so the drawing below waits until the user closes the message.
            If _turnVal > 90 Then
                MsgBox("Drop now - you are going the wrong way!")
            End If


            Dim mapDat As Double

            Lat = LastLat
            Dim Lon As Double = LastLon
            mapDat = _Track
            NewBearing = _Bearing
            NewDist = _Dist
            Dim Easting, Northing, gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2 As Double
            Dim UTMzone As String = ""
            LatLonStr = ""

            oziConvertLL2Grid(1, Lat, Lon, UTMzone, LatLonStr, Easting, Northing, gridEast, gridNorth, grpE, grpN, Rath, dif1, dif2)

            ' LatLonStr now holds the zone from the grid conversion. Recalibrating here makes the
            ' scales match the current position before any offsets are computed.
            Calibration(Lat, Lon, LatLonStr, Easting, Northing)

            Dim latD As Double

            ' _Dist is divided by 1000 because the scales are per kilometre.
            latD = NewDist / 1000 * _latScale
            Dim lonD As Double
            lonD = NewDist / 1000 * _lonScale
            Dim arc As Double
            arc = degtorad(NewBearing)
            Dim LatAdj As Double
            LatAdj = Lat - (Math.Cos(arc) * latD)
            Dim LonAdj As Double
            LonAdj = Lon - (Math.Sin(arc) * lonD)

            ' _Turn "R" adds 90 to the track and any other value subtracts 90. Example: R with
            ' bearing 100 and track 45 gives 135; left with bearing 50 and track 30 gives 300.
            If _Turn = "R" Then
                If NewBearing <= 270 Then
                    NewTurn = mapDat + 90 'normal situation
                Else
                    NewTurn = mapDat - 270 '360 readings
                End If
            Else
                If NewBearing >= 90 Then
                    NewTurn = mapDat - 90
                Else
                    NewTurn = mapDat + 270
                End If
            End If

            Dim tmpDist As Double

            ' Example: _turnVal 30 and _Dist 1000 give 500 m. drawArc then receives 0.5 km and
            ' draws its widest, 120° arc.
            tmpDist = (Math.Sin(degtorad(_turnVal))) * NewDist

            ' The track is cleared and prepPlot resets plotStr before drawArc appends, so the file
            ' holds only this transit drawing.
            oziClearTrack(T07)
            prepPlot("Transit Line", 2, ColourToRGB(255))
            drawArc(LatAdj, LonAdj, tmpDist / 1000, NewTurn)

            Dim fileWriter As System.IO.StreamWriter
            fileWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "/tempTransit.plt", False)
            fileWriter.WriteLine(plotStr)
            fileWriter.Close()
            oziLoadTrackFile(T07, Application.StartupPath & "/tempTransit.plt")
            System.IO.File.Delete(Application.StartupPath & "/tempTransit.plt")

            oziShowTrack(T07)

        End If

    End Sub
    ''' <summary>
    ''' Appends to plotStr a small diamond of radius 0.1 km around the waypoint. It uses four 90°
    ''' steps plus one repeat point to close it.
    ''' </summary>
    Public Sub drawWptId(ByVal wpLat As Double, ByVal wpLon As Double, ByVal tNo As Integer)

        Dim cLat, cLon, arc, latAdj, lonAdj As Double
        Dim ctr1 As Integer
        Dim radius As Integer = 4

        latAdj = 0.1 * _latScale
        lonAdj = 0.1 * _lonScale

        For ctr1 = 1 To radius + 1

            arc = (360 / radius) * ctr1 * 0.01745329252
            cLat = wpLat + (Math.Cos(arc) * latAdj)
            cLon = wpLon + (Math.Sin(arc) * lonAdj)

            If ctr1 = 1 Then
                writePlot(cLat, cLon, 1)
            Else
                writePlot(cLat, cLon, 0)
            End If

        Next ctr1

    End Sub

    ''' <summary>
    ''' Rounds the value and drops its last five digits, keeping the leading figures. Example:
    ''' 4512345.6 becomes "4512346", len = 2, and the result is "45". The rounded value needs more
    ''' than five digits, or CDbl or Substring fails.
    ''' </summary>
    Public Function preGrid(ByVal grid As Double) As String
        Dim tmpStr As String
        Dim len As Integer

        tmpStr = Math.Round(grid, 0).ToString
        len = (tmpStr.Length) - 5

        Console.WriteLine(tmpStr)
        Console.WriteLine(len)

        ' Converting back to Double removes any leading zeros from the kept digits.
        grid = CDbl(tmpStr.Substring(0, len))
        Console.WriteLine(grid)
        Return CStr(grid)

    End Function

End Module
