Imports HRV_MM_1._2

Public Class AstroTests

    Private ReadOnly Astro As New AstroClass
    Private ReadOnly Mat As New MathClass

    <Fact>
    Sub DateJD_nimmt_den_Tag_vom_Datum_und_die_Uhrzeit_von_der_Zeit()
        Assert.Equal(2451545.0, Astro.DateJD(#1/1/2000#, #12/15/2026 12:00:00 PM#), 6)
        Assert.Equal(2436116.31, Astro.DateJD(#10/4/1957#, #1/1/2014 7:26:24 PM#), 6)
        Assert.Equal(2000.0, Astro.Epoch(2451545.0), 9)
    End Sub

    <Fact>
    Sub Korrektur_und_HJD_wechseln_im_halben_Jahr_das_Vorzeichen()
        ' A star on the ecliptic at longitude 90 degrees (RA 6h, Dec +23.44), of date.
        Dim alpha As Double = Mat.Rad(90), delta As Double = Mat.Rad(23.4392)
        ' Near the March equinox the Earth moves away from it, in September toward it.
        Dim Maerz As Double = Astro.DateJD(#3/20/2014#, #12:00:00 AM#), Sept As Double = Astro.DateJD(#9/22/2014#, #12:00:00 AM#)
        Assert.InRange(Astro.Orbit(Maerz, alpha, delta), -30.3, -29.3)
        Assert.InRange(Astro.Orbit(Sept, alpha, delta), 29.3, 30.3)
        Assert.InRange(Math.Abs(Astro.Lunar(Maerz, alpha, delta)), 0, 0.013)
        ' Near the December solstice the Earth stands between the Sun and the star.
        Dim Dez As Double = Astro.DateJD(#12/21/2014#, #12:00:00 AM#), Juni As Double = Astro.DateJD(#6/21/2014#, #12:00:00 AM#)
        Assert.InRange(Astro.HJD(Dez, alpha, delta) - Dez, 0.0056, 0.0058)
        Assert.InRange(Astro.HJD(Juni, alpha, delta) - Juni, -0.0059, -0.0057)
    End Sub

    <Fact>
    Sub Erddrehung_ist_null_im_Meridian()
        ' At JD 2451545.0 the Greenwich mean sidereal time is 18h 41m 50.548s.
        Dim alpha As Double = Mat.StundeRad(18, 41, 50.548), delta As Double = Mat.Rad(20), phi As Double = Mat.Rad(50)
        Assert.Equal(0, Astro.Rot(2451545.0, phi, 0, delta, alpha), 4)
        ' Six sidereal hours later the star sets in the west and the observer moves away from it.
        Assert.Equal(-0.4651 * Math.Cos(phi) * Math.Cos(delta), Astro.Rot(2451545.0 + 0.25 / 1.0027379, phi, 0, delta, alpha), 3)
    End Sub

End Class
