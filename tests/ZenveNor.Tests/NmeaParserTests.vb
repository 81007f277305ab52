Imports Xunit
Imports ZenveNor
Imports ZenveNor.NmeaParser

Public Class NmeaParserTests
    ''' <summary>
    ''' Joins the sentences with CRLF and adds one after the last, so every sentence ends the same
    ''' way, and returns the list that ParseNmeaPacket produces.
    ''' </summary>
    Private Shared Function Parse(ParamArray sentences As String()) As List(Of Object)
        Return NmeaParser.ParseNmeaPacket(String.Join(vbCrLf, sentences) & vbCrLf)
    End Function

    <Fact>
    Public Sub SentencesGiveTheirValues()
        Dim items As List(Of Object) = Parse(
            "$GPGGA,183716,4230.6200,N,00140.7926,E,2,03,4.3,91.3,M,50.2,M,4.5,0134*54",
            "$GPGLL,4916.4500,N,12311.1200,W,225444,A*31",
            "$GPGSA,A,3,02,21,16,18,05,14,,,,,,,3.7,1.9,3.4*36",
            "$GPRMC,225446,A,4916.4500,N,12311.1200,W,000.5,054.7,191194,020.3,E*68",
            "$GPVTG,054.7,T,034.4,M,005.5,N,010.2,K*48")
        ' Five sentences give five items, in the order the sentences were sent.
        Assert.Equal(5, items.Count)

        Dim gga As NmeaGpsFixedData = items(0)
        ' The expected value is the raw field divided by 100, so 4230.6200 gives 42.3062 and the
        ' east longitude 00140.7926 gives 1.407926.
        Assert.Equal(42.3062, gga.Latitude, 6)
        Assert.Equal(1.407926, gga.Longitude, 6)
        ' A fix quality field of 2 maps to DiffGpsValidFix.
        Assert.Equal(PositionFix.DiffGpsValidFix, gga.PositionFix)
        Assert.Equal(3, gga.SatellitesCount)
        Assert.Equal(91.3F, gga.SeaLevelAltitude)
        ' The time field 183716 is read as hhmmss, giving 18:37:16.
        Assert.Equal(New TimeSpan(18, 37, 16), gga.UtcTime.TimeOfDay)

        Dim gll As NmeaGpsPosition = items(1)
        ' A west longitude comes out negative: 12311.1200 / 100 is 123.1112, then the sign is
        ' flipped.
        Assert.Equal(-123.1112, gll.Longitude, 6)
        ' Status field A makes the sentence valid.
        Assert.True(gll.IsValid)

        Dim gsa As NmeaPrecision = items(2)
        Assert.Equal(SecondaryMode.ThreeDimPosition, gsa.SecondaryMode)
        ' All twelve satellite slots are kept, and the empty ones read as 0.
        Assert.Equal({2, 21, 16, 18, 5, 14, 0, 0, 0, 0, 0, 0}, gsa.Satellites)
        ' VDOP is the last field before the checksum, after PDOP 3.7 and HDOP 1.9.
        Assert.Equal(3.4F, gsa.Vdop)

        Dim rmc As NmeaSpecificData = items(3)
        Assert.True(rmc.IsValid)
        Assert.Equal(49.1645, rmc.Latitude, 6)
        Assert.Equal(54.7F, rmc.Heading)
        ' The time 225446 and the date 191194 (ddmmyy) are combined, with the two-digit year 94
        ' read as 2094.
        Assert.Equal(New Date(2094, 11, 19, 22, 54, 46), rmc.Date)

        Dim vtg As NmeaSpeedDirection = items(4)
        ' The magnetic track 034.4 is read as Declination.
        Assert.Equal(34.4F, vtg.Declination)
        Assert.Equal(10.2F, vtg.KphSpeed)
    End Sub

    <Fact>
    Public Sub SatelliteGroupAddsUp()
        Dim items As List(Of Object) = Parse(
            "$GPGSV,3,1,09,01,40,083,46,02,17,308,41,12,07,344,39,14,22,228,45*75",
            "$GPGSV,3,2,09,15,10,040,35,18,55,120,44,21,33,210,40,25,61,020,48*76",
            "$GPGSV,3,3,09,29,15,300,30*4F")
        ' The three GSV sentences merge into one group of 4 + 4 + 1 satellites, kept in the order
        ' they were sent.
        Dim group As NmeaSatellites = items.Last()
        Assert.Equal(9, group.SatellitesCount)
        Assert.Equal({1, 2, 12, 14, 15, 18, 21, 25, 29}, group.Satellite.Select(Function(s) s.SatelliteId))
        ' Index 8 is satellite 29, the only one in the third sentence.
        Assert.Equal(30, group.Satellite(8).Snr)

        ' A later sentence whose first one was not in the packet stands alone.
        Dim alone As NmeaSatellites = Parse("$GPGSV,3,2,09,15,10,040,35,18,55,120,44,21,33,210,40,25,61,020,48*76").Single()
        ' The header still says 09, but the count is 4, the number of satellites this one sentence
        ' holds.
        Assert.Equal(4, alone.SatellitesCount)
    End Sub

    <Fact>
    Public Sub EmptyFieldsReadAsZero()
        ' An untracked satellite sends no SNR, and many receivers leave the magnetic fields empty.
        Dim items As List(Of Object) = Parse(
            "$GPGSV,1,1,02,33,10,118,40,34,04,354,*77",
            "$GPRMC,225446,A,4916.4500,N,12311.1200,W,000.5,054.7,191194,,*02",
            "$GPVTG,89.68,T,,M,0.00,N,0.0,K*5F",
            "$GPRMC,225446,A,4916.4500,N,12311.1200,W,000.5,054.7,191194,020.3,W*7A")
        Dim group As NmeaSatellites = items(0)
        ' Satellite 34 has an empty SNR field, which reads as 0.
        Assert.Equal({40, 0}, group.Satellite.Select(Function(s) s.Snr))
        Dim rmc As NmeaSpecificData = items(1)
        Assert.Equal(54.7F, rmc.Heading)
        ' Both magnetic variation fields are empty.
        Assert.Equal(0.0F, rmc.Declination)
        Dim vtg As NmeaSpeedDirection = items(2)
        Assert.Equal(89.68F, vtg.Heading)
        ' The magnetic track field before M is empty.
        Assert.Equal(0.0F, vtg.Declination)
        ' A westerly variation is negative.
        Dim west As NmeaSpecificData = items(3)
        ' Variation 020.3 with W gives -20.3.
        Assert.Equal(-20.3F, west.Declination)
    End Sub

    <Fact>
    Public Sub BadChecksumIsRefused()
        ' The checksum is *55 where the good sentence ends *54, yet one item still comes back.
        Dim gga As NmeaGpsFixedData = Parse("$GPGGA,183716,4230.6200,N,00140.7926,E,2,03,4.3,91.3,M,50.2,M,4.5,0134*55").Single()
        ' Its fields keep their default values.
        Assert.Equal(0.0, gga.Latitude)
        Assert.Equal(0, gga.SatellitesCount)
    End Sub
End Class
