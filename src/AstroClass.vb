Imports System.Math
Public Class AstroClass

    Dim Mat As New MathClass

    Private Const AE As Double = 149597870.7 ' km
    Private Const Lichtzeit As Double = 0.0057755183 ' days per AU
    Private Const SiderischesJahr As Double = 365.256363 ' days

    ' \/ \/ \/ Time \/ \/ \/\\

    Function DateJD(ByVal Datum As Date, ByVal Zeit As Date) As Double

        ' OLE date 0 is 1899-12-30 0h UT = JD 2415018.5.
        Return Datum.Date.ToOADate() + 2415018.5 + Zeit.TimeOfDay.TotalDays

    End Function

    Function Epoch(ByVal JD As Double) As Double

        ' Julian epoch: J2000.0 = JD 2451545.0
        Return 2000 + (JD - 2451545.0) / 365.25

    End Function

    ' \/ \/ \/ Precession \/ \/ \/\\

    ''' <summary>
    ''' Rigorous precession (IAU 1976) of alpha_0, delta_0 (rad) from epoch Epoche1 to epoch Epoche2
    ''' (years).
    ''' </summary>
    Sub PreCorr(ByVal Epoche1 As Double, ByVal Epoche2 As Double, ByVal alpha_0 As Double, ByVal delta_0 As Double, ByRef alpha As Double, ByRef delta As Double)

        Dim T As Double = (Epoche1 - 2000) / 100
        Dim t2 As Double = (Epoche2 - Epoche1) / 100
        Dim p As Double = (2306.2181 + 1.39656 * T - 0.000139 * T ^ 2) * t2
        Dim zeta As Double = Mat.Rad((p + (0.30188 - 0.000344 * T) * t2 ^ 2 + 0.017998 * t2 ^ 3) / 3600)
        Dim z As Double = Mat.Rad((p + (1.09468 + 0.000066 * T) * t2 ^ 2 + 0.018203 * t2 ^ 3) / 3600)
        Dim theta As Double = Mat.Rad(((2004.3109 - 0.8533 * T - 0.000217 * T ^ 2) * t2 - (0.42665 + 0.000217 * T) * t2 ^ 2 - 0.041833 * t2 ^ 3) / 3600)

        Dim A As Double = Cos(delta_0) * Sin(alpha_0 + zeta)
        Dim B As Double = Cos(theta) * Cos(delta_0) * Cos(alpha_0 + zeta) - Sin(theta) * Sin(delta_0)
        Dim C As Double = Sin(theta) * Cos(delta_0) * Cos(alpha_0 + zeta) + Cos(theta) * Sin(delta_0)

        alpha = Atan2(A, B) + z
        delta = Mat.ArcSin(C)

    End Sub

    ' \/ \/ \/ Heliocentric correction \/ \/ \/\\

    ''' <summary>
    ''' Kepler orbit of the Earth-Moon barycentre around the Sun (ecliptic of date): fills Ort with
    ''' the position in AU and v with the velocity in km/s.
    ''' </summary>
    Private Sub Erdbahn(ByVal JD As Double, ByVal Ort() As Double, ByVal v() As Double)

        Dim T As Double = (JD - 2451545.0) / 36525
        Dim M As Double = Mat.Rad(357.52911 + 35999.05029 * T - 0.0001537 * T ^ 2)
        Dim Perihel As Double = Mat.Rad(102.93735 + 1.71946 * T + 0.00046 * T ^ 2)
        Dim e As Double = 0.016708634 - 0.000042037 * T - 0.0000001267 * T ^ 2

        ' Kepler's equation E - e sin E = M
        Dim EA As Double = M
        For i As Integer = 1 To 6
            EA = M + e * Sin(EA)
        Next
        Dim l As Double = Perihel + 2 * Atan(Sqrt((1 + e) / (1 - e)) * Tan(EA / 2))
        Dim r As Double = 1 - e * Cos(EA)
        Dim k As Double = 2 * PI * AE / (SiderischesJahr * 86400 * Sqrt(1 - e ^ 2))

        Ort(0) = r * Cos(l) : Ort(1) = r * Sin(l)
        v(0) = -k * (Sin(l) + e * Sin(Perihel)) : v(1) = k * (Cos(l) + e * Cos(Perihel))

    End Sub

    ''' <summary>
    ''' Mean obliquity of the ecliptic of date (rad).
    ''' </summary>
    Private Function Schiefe(ByVal JD As Double) As Double

        Return Mat.Rad(23.4392911 - 0.0130042 * (JD - 2451545.0) / 36525)

    End Function

    ''' <summary>
    ''' Geocentric position of the Moon in km (ecliptic of date) from the main terms.
    ''' </summary>
    Private Function Mondort(ByVal JD As Double) As Double()

        Dim T As Double = (JD - 2451545.0) / 36525
        Dim Ms As Double = Mat.Rad(134.9633964 + 477198.8675055 * T)
        Dim F As Double = Mat.Rad(93.272095 + 483202.0175233 * T)
        Dim l As Double = Mat.Rad(218.3164477 + 481267.88123421 * T + 6.289 * Sin(Ms))
        Dim b As Double = Mat.Rad(5.128 * Sin(F))
        Dim r As Double = 385001 - 20905 * Cos(Ms)

        Return New Double() {r * Cos(b) * Cos(l), r * Cos(b) * Sin(l), r * Sin(b)}

    End Function

    ''' <summary>
    ''' Projection of an ecliptic vector on the direction of the star (alpha, delta of date).
    ''' </summary>
    Private Function Projektion(ByVal x() As Double, ByVal eps As Double, ByVal alpha As Double, ByVal delta As Double) As Double

        Return x(0) * Cos(delta) * Cos(alpha) + (x(1) * Cos(eps) - x(2) * Sin(eps)) * Cos(delta) * Sin(alpha) + (x(1) * Sin(eps) + x(2) * Cos(eps)) * Sin(delta)

    End Function

    ''' <summary>
    ''' Velocity of the Earth-Moon barycentre around the Sun toward the star (km/s); positive when
    ''' the observer approaches the star.
    ''' </summary>
    Function Orbit(ByVal JD As Double, ByVal alpha As Double, ByVal delta As Double) As Double

        Dim Ort(2), v(2) As Double
        Erdbahn(JD, Ort, v)
        Return Projektion(v, Schiefe(JD), alpha, delta)

    End Function

    ''' <summary>
    ''' Velocity of the Earth around the Earth-Moon barycentre toward the star (km/s).
    ''' </summary>
    Function Lunar(ByVal JD As Double, ByVal alpha As Double, ByVal delta As Double) As Double

        Dim v(2) As Double
        ' The Moon's velocity from its positions one hour before and after
        Dim m1() As Double = Mondort(JD - 1 / 24.0)
        Dim m2() As Double = Mondort(JD + 1 / 24.0)
        For i As Integer = 0 To 2
            ' The Earth moves opposite, at 1 / (1 + 81.3006) of the Moon's velocity.
            v(i) = -(m2(i) - m1(i)) / 7200 / 82.3006
        Next
        Return Projektion(v, Schiefe(JD), alpha, delta)

    End Function

    ''' <summary>
    ''' Earth's rotation: velocity of the observer (latitude phi, longitude lambda positive east, rad)
    ''' toward the star (km/s); zero on the meridian.
    ''' </summary>
    Function Rot(ByVal JD As Double, ByVal phi As Double, ByVal lambda As Double, ByVal delta As Double, ByVal alpha As Double) As Double

        ' Greenwich mean sidereal time plus longitude minus right ascension: the star's hour angle
        Dim Stundenwinkel As Double = Mat.Rad(280.46061837 + 360.98564736629 * (JD - 2451545.0)) + lambda - alpha
        Return -0.46510 * Cos(phi) * Cos(delta) * Sin(Stundenwinkel)

    End Function

    ''' <summary>
    ''' Heliocentric Julian date: JD plus the light-time between Earth and Sun along the direction of
    ''' the star.
    ''' </summary>
    Function HJD(ByVal JD As Double, ByVal alpha As Double, ByVal delta As Double) As Double

        Dim Ort(2), v(2) As Double
        Erdbahn(JD, Ort, v)
        Return JD + Lichtzeit * Projektion(Ort, Schiefe(JD), alpha, delta)

    End Function

End Class
