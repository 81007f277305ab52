' A library to retrieve Latitude , Longitude, UTC Time and Bearing 
' from GPS NMEA data stream

''' <summary>
''' Turns NMEA text into one structure per recognised sentence. A failed checksum gives a default
''' structure. An empty GSV SNR, RMC magnetic variation or VTG magnetic track reads as 0, but a
''' sentence that passes with other short or empty fields throws from Substring or Parse.
''' </summary>
Public Class NmeaParser
    ''' <summary>
    ''' Members are cast from the parsed GGA quality number, so their order must stay 0 to 6.
    ''' </summary>
    Enum PositionFix
        NotAvailable
        GpsValidFix
        DiffGpsValidFix
        NotSupported1
        NotSupported2
        NotSupported3
        DeadReckValidFix
    End Enum

    ''' <summary>
    ''' Starts at 1 to match the GSA mode field; a default NmeaPrecision, as returned on checksum
    ''' failure, holds 0, which is no member.
    ''' </summary>
    Enum SecondaryMode
        FixNotAvailable = 1
        TwoDimPosition
        ThreeDimPosition
    End Enum

    ''' <summary>
    ''' Returned all zero on checksum failure, which reads as PositionFix NotAvailable.
    ''' </summary>
    Public Structure NmeaGpsFixedData
        Public UtcTime As Date
        Public Latitude As Double

        Public Longitude As Double
        Public PositionFix As PositionFix
        Public SatellitesCount As Integer
        Public Hdop As Single
        Public SeaLevelAltitude As Single
        Public SeaLevelAltitudeUnit As String
        Public GeoIdSeparation As Single
        Public GeoIdSeparationUnit As String
    End Structure


    Public Structure NmeaGpsPosition

        ' "Global Positioning System Fixed Data", Table 3"
        ' Position is expressed in Degrees / Minutes (D.M) and must be divided 
        ' by 60 to expressed in Decimal Degrees
        ' East/West and North/South must be taken into account 
        ' South and West are negative (-) as Latitude and Longitude increases 
        ' to North and East respectively

        Public Latitude As Double

        Public Longitude As Double
        Public UtcTime As Date
        Public IsValid As Boolean
    End Structure


    Public Structure NmeaPrecision

        ' "GPS Dilution of Precision", Table 4"
        ' Maximum DOP value reflects the estimated accuracy of 6 meters.

        Public PrimaryMode As Char
        Public SecondaryMode As SecondaryMode
        Public Satellites() As Integer
        Public Pdop As Single
        Public Hdop As Single
        Public Vdop As Single
    End Structure

    Public Structure NmeaSatellites

        ' The site http://www.cnes.fr/automatique/gps/donnees.htm
        ' has a wonderful explanation of SNR.
        ' "Global Positioning System Fixed Data", Table 5"
        Public SatellitesCount As Integer
        Public Satellite() As NmeaSatellite
    End Structure

    Public Structure NmeaSatellite
        Public SatelliteId As Integer
        Public Elevation As Integer
        Public Azimuth As Integer
        Public Snr As Integer
    End Structure

    Public Structure NmeaSpecificData
        Public UtcTime As Date
        Public IsValid As Boolean
        Public Latitude As Double
        Public Longitude As Double
        Public KnotsSpeed As Single
        Public Heading As Single
        Public [Date] As Date
        Public Declination As Single

        ' "Recommended Minimum Specific GPS/TRANSIT Data", Table 2"
        ' Latitude values are estimated values beyond 'About Accuracy' accepted value.
        ' A fix is invalid when receiver is not able to do any estimation and/or values
        ' are too much acurate. Once a fix is invalid, receiver will output anyway some
        ' last successful values, so you must rely only on last values.
    End Structure

    Public Structure NmeaSpeedDirection
        Public Heading As Single
        Public HasReference As Boolean
        Public Declination As Single
        Public Magnetic As Boolean
        Public KnotsSpeed As Single
        Public KphSpeed As Single

        ' Track Made Good and Speed Over Ground
    End Structure

    Private Const MAX_LATITUDE As Double = 85.0511287798
    ' = ArcTan(Sinh(Pi)) * 180.0 / Pi
    Private Const EARTH_RADIUS As Integer = 6378137
    ' m
    Private Const TILE_MAGIC As Double = 0.00000002495320233665337
    ' ~ 1.984 m
    Public Structure Tile
        ''' <summary>
        ''' W and H are set from the fractional tile position times S, so they give the pixel inside
        ''' the tile rather than a size.
        ''' </summary>
        Public X As Integer
        Public Y As Integer
        Public Z As Integer
        Public W As Integer
        ' Pixel Width
        Public H As Integer
        ' Pixel Height
        Public S As Integer
        ' Tile Size (Square tiles: W = H = S)
    End Structure

    Public Shared Function CoordinatesToTile(ByVal Latitude As Double, ByVal Longitude As Double, ByVal Zoom As Integer, ByVal Size As Integer) As NmeaParser.Tile

        ' Tiles per side at this zoom; Zoom must stay between 0 and 30 for the Integer shift to
        ' give a positive count.
        Dim TilesPerSide = 1 << Zoom
        Dim DegToRad = 0.017453292519943295
        Dim X = (Longitude + 180) / 360 * TilesPerSide
        ' Web Mercator: latitude 0 at zoom 1 gives Y = (1 - ln(1) / π) / 2 * 2 = 1, and longitude
        ' 0 gives X = 1, so tile (1, 1) with W = H = 0.
        Dim Y = (1 - Math.Log(Math.Tan(DegToRad * Latitude) + 1 / Math.Cos(DegToRad * Latitude)) / Math.PI) / 2 * TilesPerSide
        Return New NmeaParser.Tile With {
        .X = Math.Floor(X),
        .Y = Math.Floor(Y),
        .Z = Zoom,
        .W = Math.Floor(Size * (X - Math.Floor(X))),
        .H = Math.Floor(Size * (Y - Math.Floor(Y))),
        .S = Size
    }
    End Function
    ' *******************************************************************************
    ' * Check Sum calculation
    ' *******************************************************************************
    Private Shared Function ChecksumNmea(ByVal Data As String) As Boolean

        ' Demonstration about how to calculate the checksum
        ' $GPGLL,4124.8963,N,08151.6838,W,225444,A,*1D
        Dim Checksum As Integer
        ' 1D
        Dim ChecksumData As Integer
        Checksum = 0

        ' Index 0, the '$', is skipped and the XOR stops before the '*', so the string must end
        ' with '*' and two hex digits, as ParseNmeaPacket leaves it once the line ending is
        ' stripped. A non-hex pair makes ToInt32 throw rather than return False.
        For Position As Integer = 1 To Data.Length - 4
            Checksum = Checksum Xor Asc(Data(Position))
        Next

        ' 1D = 1101 = 29
        ChecksumData = System.Convert.ToInt32(Data.Substring(Data.Length - 2, 2), 16)

        If ChecksumData = Checksum Then
            Return True
            ' Checksum Ok
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a List(Of Object) whose items are of different structure types, in input order, one
    ''' per recognised sentence; other sentences are dropped.
    ''' </summary>
    Friend Shared Function ParseNmeaPacket(ByVal Data As String) As Object
        Dim ret As New List(Of Object)
        ' $GPGLL,4124.8963,N,08151.6838,W,225444,A,*1D
        ' "Global Positioning System Fixed Data", Table 3"
        ' Position is expressed in Degrees / Minutes (D.M) and must be divided 
        ' by 60 to expressed in Decimal Degrees
        ' East/West and North/South must be taken into account 
        ' South and West are negative (-) as Latitude and Longitude increases 
        ' to North and East respectively

        Dim lines() As String = Data.Split(Environment.NewLine.ToCharArray())
        ' One NmeaSatellites is carried through the packet, so the GSV sentences of a group add up.
        Dim New_Satellites As New NmeaSatellites()
        ' Splitting on CR and LF separately leaves an empty entry inside each CRLF; the length
        ' test below skips it.
        For Each D As String In lines
            D = D.Replace(vbCr, "").Replace(vbCrLf, "")
            Dim Values() As String = Split(D, ",")
            ' This test also keeps Substring(0, 6) below from throwing on short or blank lines.
            If Values(0).Length < 6 Then Continue For

            Select Case Values(0).Substring(0, 6)

                Case "$GPGGA"
                    ' "Global Positioning System Fixed Data", Table 2"
                    ret.Add(ParseNmeaGpsFixedData(D))
                    Exit Select

                Case "$GPGLL"
                    ' "Global Positioning System Fixed Data", Table 3"
                    ret.Add(ParseNmeaGpsPosition(D))
                    Exit Select

                Case "$GPGSA"
                    ' "GPS DOP and Active Satellite", Table 4"
                    ' PDOP and HDOP values reflect the estimated accuracy of 6 Meters
                    ret.Add(ParseNmeaPrecision(D))
                    Exit Select

                Case "$GPGSV"
                    ' "GPS Satellites in View", Table 5"
                    ParseNmeaSatellites(D, New_Satellites)
                    ret.Add(New_Satellites)
                    Exit Select

                Case "$GPRMC"
                    ' "Recommended Minimum Specific GPS/TRANSIT Data", Table 2"
                    ' Latitude values are estimated values beyond 'About Accuracy' accepted value.
                    ' A fix is invalid when receiver is not able to do any estimation and/or values
                    ' are too much acurate. Once a fix is invalid, receiver will output anyway some
                    ' last successful values, so you must rely only on last values.
                    ret.Add(ParseNmeaSpecificData(D))
                    Exit Select

                Case "$GPVTG"
                    ' Track Made Good and Speed Over Ground
                    ret.Add(ParseNmeaSpeedDirection(D))
                    Exit Select

            End Select
        Next
        Return ret

    End Function
    ''' <summary>
    ''' Fields follow the sample layout; every field up to 12 must be present and non-empty, or
    ''' Parse or Substring throws.
    ''' </summary>
    Friend Shared Function ParseNmeaGpsFixedData(ByVal Data As String) As NmeaGpsFixedData

        ' $GPGGA,183716,4230.6200,N,00140.7926,E,2,03,4.3,91.3,M,50.2,M,4.5,0134*69
        ' "Global Positioning System Fixed Data", Table 2"

        ' GPS Quality Indicator,
        ' 0 - Fix not available,
        ' 1 - GPS sps Mode, fix valid,
        ' 2 - Diff. GPS sps Mode, fix valid,
        ' 3 - GPS PPS Mode, fix valid

        Dim Values() As String = Split(Data, ",")

        Dim ret As New NmeaGpsFixedData
        If Values(0).Substring(0, 6) = "$GPGGA" AndAlso ChecksumNmea(Data) Then
            ' Only the time of day carries meaning, and the hhmmss field needs at least six
            ' digits. The round trip through ToLongTimeString and CDate uses the current culture.
            ret.UtcTime = CDate(New DateTime(1970, 1, 1, Integer.Parse(Values(1).Substring(0, 2)), Integer.Parse(Values(1).Substring(2, 2)), Integer.Parse(Values(1).Substring(4, 2))).ToLongTimeString())
            ' Degrees and minutes are joined into one decimal, not converted: "4230.6200",N gives
            ' 42.306200, and S makes it negative. The field needs at least nine characters, and
            ' the longitude field ten.
            ret.Latitude = Double.Parse(CStr(IIf(Values(3) = "S", "-", "") + Values(2).Substring(0, 2) + "." + Values(2).Substring(2, 2) + Values(2).Substring(5, 4)))
            ' Must divide by 1000...
            ret.Longitude = Double.Parse(CStr(IIf(Values(5) = "W", "-", "") + Values(4).Substring(0, 3) + "." + Values(4).Substring(3, 2) + Values(4).Substring(6, 4)))
            ' Must divide by 1000
            ret.PositionFix = CType(Integer.Parse(Values(6)), PositionFix)
            ret.SatellitesCount = Integer.Parse(Values(7))
            ret.Hdop = Single.Parse(Values(8))
            ret.SeaLevelAltitude = Single.Parse(Values(9))
            ' In meters
            ret.SeaLevelAltitudeUnit = Values(10)
            ret.GeoIdSeparation = Single.Parse(Values(11))
            ' In meters
            ret.GeoIdSeparationUnit = Split(Values(12), "*")(0)
            Return ret
        Else
            ' Checksum Error!
            Return New NmeaGpsFixedData
        End If
    End Function
    Friend Shared Function ParseNmeaGpsPosition(ByVal Data As String) As NmeaGpsPosition

        ' $GPGLL,4124.8963,N,08151.6838,W,225444,A,*1D
        ' "Global Positioning System Fixed Data", Table 3"
        ' Position is expressed in Degrees / Minutes (D.M) and must be divided 
        ' by 60 to expressed in Decimal Degrees
        ' East/West and North/South must be taken into account 
        ' South and West are negative (-) as Latitude and Longitude increases 
        ' to North and East respectively
        Dim Values() As String = Split(Data, ",")

        Dim ret As New NmeaGpsPosition
        ' Latitude is read from fields 1 and 2, longitude from 3 and 4, and time from 5, using the
        ' same digit slicing as GGA.
        If Values(0).Substring(0, 6) = "$GPGLL" AndAlso ChecksumNmea(Data) Then
            ret.Latitude = Double.Parse(CStr(IIf(Values(2) = "S", "-", "") + Values(1).Substring(0, 2) + "." + Values(1).Substring(2, 2) + Values(1).Substring(5, 4)))
            ' Must divide by 1000...
            ret.Longitude = Double.Parse(CStr(IIf(Values(4) = "W", "-", "") + Values(3).Substring(0, 3) + "." + Values(3).Substring(3, 2) + Values(3).Substring(6, 4)))
            ' Must divide by 1000
            ret.UtcTime = CDate(New DateTime(1970, 1, 1, Integer.Parse(Values(5).Substring(0, 2)), Integer.Parse(Values(5).Substring(2, 2)), Integer.Parse(Values(5).Substring(4, 2))).ToLongTimeString())
            ' Only an exact "A", once any checksum suffix is removed, marks the fix valid.
            ret.IsValid = CBool(IIf(Split(Values(6), "*")(0) = "A", True, False))

            Return ret
        Else
            ' Checksum Error!
            Return New NmeaGpsPosition
        End If
    End Function
    ''' <summary>
    ''' Needs at least fifteen fields, because the satellite loop reads up to index 14.
    ''' </summary>
    Friend Shared Function ParseNmeaPrecision(ByVal Data As String) As NmeaPrecision

        ' $GPGSA,A,3,02,21,16,18,05,14,,,,,,,3.7,1.9,3.4*29
        ' "GPS DOP and Active Satellite", Table 4"

        Dim Values() As String = Split(Data, ",")

        Dim ret As New NmeaPrecision
        If Values(0).Substring(0, 6) = "$GPGSA" AndAlso ChecksumNmea(Data) Then
            ret.PrimaryMode = CChar(Values(1))
            ret.SecondaryMode = CType(Integer.Parse(Values(2)), SecondaryMode)

            ' Twelve slots for fields 3 to 14; an empty field leaves 0 in its slot.
            ReDim ret.Satellites(11)
            For I As Integer = 0 To 11
                ' 12
                If Values(3 + I) <> "" Then ret.Satellites(I) = Integer.Parse(Values(3 + I))
            Next

            ' max. 12
            ret.Pdop = Single.Parse(Values(Values.Length - 3))
            ' The three DOP values come from the last three fields: the sample gives 3.7, 1.9 and
            ' 3.4.
            ret.Hdop = Single.Parse(Values(Values.Length - 2))
            ' VDOP shares the last field with "*hh", hence the split.
            ret.Vdop = Single.Parse(Split(Values(Values.Length - 1), "*")(0))
            Return ret
        Else
            ' Checksum Error!
            Return New NmeaPrecision
        End If
    End Function
    Friend Shared Sub ParseNmeaSatellites(ByVal Data As String, ByRef NmeaSatellites As NmeaSatellites)
        ' $GPGSV,3,1,11,08,45,152,44,02,50,104,,10,02,175,40,29,36,300,37*76
        ' $GPGSV,3,2,11,18,31,284,37,04,20,231,37,26,20,062,37,27,71,177,39*7E
        ' $GPGSV,3,3,11,28,34,101,38*49
        ' $GPGSV,2,1,05,32,66,284,29,24,43,007,32,19,33,141,30,17,09,217,34*74
        ' $GPGSV,2,2,05,33,10,118,,34,04,354,*40
        ' "GPS Satellites in View", Table 5"
        ' The site http://www.cnes.fr/automatique/gps/donnees.htm
        ' has a wonderful explanation of SNR.

        Dim Satellites As NmeaSatellites = Nothing
        Dim Satellite As New NmeaSatellite
        Dim Values() As String = Split(Data, ",")

        ' On checksum failure the ByRef argument is left as it was.
        If Values(0).Substring(0, 6) = "$GPGSV" AndAlso ChecksumNmea(Data) Then
            ' Four header fields, then four per satellite: a 20-field sentence gives 4, and
            ' "$GPGSV,3,3,11,28,34,101,38*49" has 8 fields and gives 1.
            Satellites.SatellitesCount = CInt((Values.Length - 4) / 4)
            Satellites.Satellite = New NmeaSatellite(Satellites.SatellitesCount - 1) {}

            For I As Integer = 0 To Satellites.SatellitesCount - 1
                ' I*4 + 4 = Satellite.N position (1, 2 or 3)
                ' I*4 + 8 = Satellite.N Elevation (PRN) (1 - 32)
                ' I*4 + 12 = Satellite.N Horiz. degrees (1 - 359)
                ' I*4 + 16 = Satellite.N C/No Signal amplitude (or SNR) (00 - 99 ... with no specific unit)
                Satellite.SatelliteId = Integer.Parse(Values(I * 4 + 4))
                Satellite.Elevation = Integer.Parse(Values(I * 4 + 5))
                Satellite.Azimuth = Integer.Parse(Values(I * 4 + 6))
                ' A satellite in view but not tracked has an empty SNR, read as 0.
                Dim Snr As String = Values(I * 4 + 7).Split(New [Char]() {"*"c})(0)
                Satellite.Snr = If(Snr = "", 0, Integer.Parse(Snr))
                ' NmeaSatellite is a structure, so this stores a copy, and filling Satellite for
                ' the next pass does not alter it.
                Satellites.Satellite(I) = Satellite
            Next

            ' Field 2 is the sentence number within the group: 1 replaces the caller's array, and
            ' later numbers append after it.
            If Integer.Parse(Values(2)) = 1 Then
                ' First sentence
                NmeaSatellites.Satellite = Satellites.Satellite
            Else
                ' Middles and/or last sentence
                ' A later sentence without its first one starts from an empty array.
                Dim Size As Integer = If(NmeaSatellites.Satellite Is Nothing, 0, NmeaSatellites.Satellite.Length)
                Array.Resize(NmeaSatellites.Satellite, Size + Satellites.Satellite.Length)
                Array.Copy(Satellites.Satellite, 0, NmeaSatellites.Satellite, Size, Satellites.Satellite.Length)
            End If

            ' Store current counters
            NmeaSatellites.SatellitesCount = NmeaSatellites.Satellite.Length
        End If
    End Sub
    ''' <summary>
    ''' The ddmmyy date field is read with the century fixed at 20, so "230394" becomes 23 March
    ''' 2094, joined with the time from field 1.
    ''' </summary>
    Friend Shared Function ParseNmeaSpecificData(ByVal Data As String) As NmeaSpecificData

        ' $GPRMC,225444,A, 4124.896,N,08151.683,W,

        Dim Values() As String = Split(Data, ",")

        Dim ret As New NmeaSpecificData
        If Values(0).Substring(0, 6) = "$GPRMC" AndAlso ChecksumNmea(Data) Then
            ret.UtcTime = CDate(New DateTime(1970, 1, 1, Integer.Parse(Values(1).Substring(0, 2)), Integer.Parse(Values(1).Substring(2, 2)), Integer.Parse(Values(1).Substring(4, 2))).ToLongTimeString())
            ret.IsValid = CBool(IIf(Split(Values(2), "*")(0) = "A", True, False))
            ' Latitude comes from fields 3 and 4 and longitude from 5 and 6, sliced as in GGA.
            ret.Latitude = Double.Parse(CStr(IIf(Values(4) = "S", "-", "") + Values(3).Substring(0, 2) + "." + Values(3).Substring(2, 2) + Values(3).Substring(5, 4)))
            ' Must divide by 1000...
            ret.Longitude = Double.Parse(CStr(IIf(Values(6) = "W", "-", "") + Values(5).Substring(0, 3) + "." + Values(5).Substring(3, 2) + Values(5).Substring(6, 4)))
            ' Must divide by 1000...
            ret.KnotsSpeed = Single.Parse(Values(7))
            ' Speed Over Ground, Knots
            ret.Heading = Single.Parse(Values(8))
            ' Degrees True
            ret.Date = New DateTime(CInt("20" + Values(9).Substring(4, 2)), CInt(Values(9).Substring(2, 2)), CInt(Values(9).Substring(0, 2)), ret.UtcTime.Hour, ret.UtcTime.Minute, ret.UtcTime.Second)
            ' An empty magnetic variation stays 0.
            If Values(10) <> "" Then ret.Declination = Single.Parse(Values(10))
            ' Degrees, East is positive
            If Split(Values(11), "*")(0) = "W" Then ret.Declination = -ret.Declination
            Return ret
        Else
            ' Checksum Error!
            Return New NmeaSpecificData
        End If
    End Function
    ''' <summary>
    ''' Field 1 is heading, 3 is stored as Declination, 5 is knots and 7 is km/h; the unit letters
    ''' in fields 6 and 8 are not checked.
    ''' </summary>
    Friend Shared Function ParseNmeaSpeedDirection(ByVal Data As String) As NmeaSpeedDirection
        ' $GPVTG,89.68,T,,M,0.00,N,0.0,K

        Dim Values() As String = Split(Data, ",")
        If Values(0).Substring(0, 6) = "$GPVTG" AndAlso ChecksumNmea(Data) Then
            ' A structure needs no New here; its fields start at zero.
            Dim ret As NmeaSpeedDirection
            ret.Heading = Single.Parse(Values(1))
            ' Degrees
            ret.HasReference = CBool(IIf(Values(2) = "T", True, False))
            ' True
            ' An empty magnetic track stays 0.
            If Values(3) <> "" Then ret.Declination = Single.Parse(Values(3))
            ' Degrees
            ret.Magnetic = CBool(IIf(Values(4) = "M", True, False))
            ' Magnetic
            ret.KnotsSpeed = Single.Parse(Values(5))
            ' Knots
            ret.KphSpeed = Single.Parse(Values(7))
            ' Km/H
            Return ret
        Else
            ' Checksum Error!
            Return New NmeaSpeedDirection
        End If
    End Function
End Class
