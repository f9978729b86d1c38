' Collects numeric helpers for angle conversion, sample and histogram statistics, slicing paired
' data, factorial, remainder and cubic spline interpolation. The statistics build on one another:
' Mittelwert and Stabw call Summe, and the histogram spread and skewness recompute HistMittel
' inside their loops. MatrixErweitern packs two series into a two-row array, the shape Submatrix
' reads, with x in row 0. cspline fits spline coefficients over 1-based points, then evaluates
' them at requested positions and returns results through its ByRef arrays.
Imports System.Math
Public Class MathClass

    Private Const Lichtgeschwindigkeit As Double = 299792.458

    ' \/ \/ \/ Trygonometrische Funktionen \/ \/ \/\\

    Function ArcSin(ByVal X As Double) As Double

        ' Uses arcsin(x) = atan(x / sqrt(1 − x²)); at x = 1 the division gives positive infinity
        ' and Atan returns π/2, while |x| > 1 gives NaN.
        ArcSin = Atan(X / Sqrt(-X * X + 1))

    End Function

    Function ArcCos(ByVal X As Double) As Double

        ' 2 * Atan(1) is π/2, so this is π/2 − arcsin(x); x = 0 gives π/2.
        ArcCos = Atan(-X / Sqrt(-X * X + 1)) + 2 * Atan(1)

    End Function

    Function Rad(ByVal x As Double) As Double

        Rad = ((x * System.Math.PI / 180))

    End Function

    Function Betrag(ByVal x As Double) As Double

        ' Squaring then taking the root yields the absolute value, e.g. −3 → 9 → 3.
        Return Sqrt(x ^ 2)

    End Function

    Function Frac(ByVal x As Double) As Double

        ' Int rounds toward negative infinity, so −2.25 gives −2.25 − (−3) = 0.75.
        x = x - Int(x)
        If x < 0 Then x = x + 1
        Return x

    End Function

    Function GradRad(ByVal Grad, ByVal Minute, ByVal Sekunde)

        Dim dg As Double
        Dim vorzeichen As Char

        ' The sign is read from the first character, so Grad must arrive as text; this keeps the
        ' minus of "-0" degrees, which a numeric zero would lose. For "-12", 30, 0 the result is
        ' −12.5 degrees.
        vorzeichen = Grad.substring(0, 1)

        If vorzeichen = "-" Then
            dg = -(-Grad + Minute / 60 + Sekunde / 3600)
        Else
            dg = Grad + Minute / 60 + Sekunde / 3600
        End If

        Return Rad(dg)

    End Function

    Function StundeRad(ByVal Stunde, ByVal Minute, ByVal Sekunde)

        ' One hour is 15 degrees, so 6 h 0 m 0 s becomes 90°, which is π/2.
        Return Rad(15 * (Stunde + Minute / 60 + Sekunde / 3600))

    End Function



    ' \/ \/ \/  Statistikfuntionen \/ \/ \/\\

    Function Summe(ByVal x() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetUpperBound(0)
        Summe = 0
        Dim i As Integer

        For i = 0 To maxx
            Summe = Summe + x(i)
        Next

    End Function

    Function Mittelwert(ByVal x() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetLength(0)
        ' An empty array gives 0 / 0, which is NaN.
        Return Summe(x) / maxx

    End Function

    Function Stabw(ByVal x() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetLength(0)
        Dim x2(maxx - 1) As Double
        Dim i As Integer

        For i = 0 To maxx - 1
            x2(i) = (x(i) - Mittelwert(x)) ^ 2
        Next

        ' Dividing by n − 1 gives the sample deviation: for {1, 2, 3} the squares sum to 2, and 2
        ' / 2 = 1.
        Return Sqrt(1 / (maxx - 1) * Summe(x2))

    End Function

    Function HistMittel(ByVal x() As Double, ByVal y() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetUpperBound(0)
        Dim xy As Double
        Dim y2 As Double
        Dim i As Integer

        ' Each x is weighted by its count in y, giving Σxy / Σy; y needs at least as many elements
        ' as x.
        For i = 0 To maxx
            xy += x(i) * y(i)
            y2 += y(i)
        Next

        Return xy / y2

    End Function

    Function HistStabw(ByVal x() As Double, ByVal y() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetUpperBound(0)
        Dim yx2 As Double
        Dim y2 As Double
        Dim i As Integer

        For i = 0 To maxx
            yx2 += y(i) * (((x(i) - HistMittel(x, y)) ^ 2))
            y2 += y(i)
        Next

        ' Dividing by the total weight, not by it minus one, gives the population form.
        Return (Sqrt(yx2 / y2))

    End Function

    Function HistSchiefe(ByVal x() As Double, ByVal y() As Double) As Double

        Dim maxx As Integer
        maxx = x.GetUpperBound(0)
        Dim yx2 As Double
        Dim y2 As Double
        Dim i As Integer

        For i = 0 To maxx
            yx2 += y(i) * (((x(i) - HistMittel(x, y)) ^ 3))
            y2 += y(i)
        Next

        ' The third weighted central moment is scaled by σ³, so a symmetric histogram gives 0.
        Return (yx2 / (HistStabw(x, y) ^ 3 * y2))

    End Function


    Function MatrixErweitern(ByVal x() As Double, ByVal y() As Double)

        Dim maxx As Integer
        maxx = x.GetUpperBound(0)
        Dim A(1, maxx) As Double
        Dim i As Integer

        For i = 0 To maxx
            A(0, i) = x(i)
            A(1, i) = y(i)
        Next
        Return A

    End Function

    Function Submatrix(ByVal x(,) As Double, ByVal minx As Double, ByVal maxx As Double)

        Dim xx As Double
        Dim i As Integer
        Dim xalt As Double
        Dim xanfang As Double
        Dim a As Double
        Dim ii As Integer
        Dim ub As Integer
        Dim k As Integer

        ' Starting from index 1, finds the first column whose x is at least minx; since xanfang
        ' starts at 0, a minx of 0 or below keeps column 0. Row 0 must ascend.
        Do While xanfang < minx
            i += 1
            xanfang = x(0, i)
            xalt = i
        Loop

        ' Stops at the first x above maxx, leaving a at the last column in range. For row 0 =
        ' {0,1,2,3,4}, minx 1.5 and maxx 3, columns 2 and 3 are copied.
        Do While xx <= maxx
            i += 1
            xx = x(0, i)
            a = i - 1
        Loop

        ii = a - xalt
        k = 0

        Dim b(1, ii) As Double

        ub = a

        For i = xalt To ub
            b(0, k) = x(0, i)
            b(1, k) = x(1, i)
            k += 1
        Next

        Return b

    End Function

    Function fak(ByVal n As Integer) As Double
        If n = 0 Or n = 1 Then
            fak = 1
        Else
            fak = CDec(n * fak(n - 1))
        End If
    End Function

    Function rest(ByVal A As Double, ByVal P As Double) As Double
        ' Truncate keeps the sign of A, so rest(−7, 3) = −7 − 3·(−2) = −1.
        rest = A - P * System.Math.Truncate(A / P)
    End Function


    ''' <summary>
    ''' Inputs are read from index 1 up, so element 0 of x and y is ignored; x must ascend.
    ''' </summary>
    Public Sub cspline(ByVal x() As Double, ByVal y() As Double, ByVal R() As Double, ByRef splinex As Double(), ByRef spliney As Double())

        Try

            Dim i, m, k, f As Integer
            Dim n, nR As Integer
            Dim t As Double
            Dim yy As Double

            n = x.GetUpperBound(0)
            nR = R.GetUpperBound(0)


#Region "Variablen zuweisen"
            Dim xx(n) As Double
            Dim yy_th(n) As Double
            Dim M_th(n) As Double                 'Momente der Supportstellen
            Dim S_th(n) As Double                 'Drittegradsfaktoren
            Dim R_th(nR) As Double                'Stellen an denen Funktionswerte bestimmt werden sollen
            Dim h(n + 1) As Double                'Hilfsarray
            Dim d(n + 1) As Double
            Dim mu(n + 1) As Double
            Dim lambda(n + 1) As Double
            Dim b(n + 1) As Double
#End Region

#Region "Werte bestimmen"
            f = n - 1
            For i = 0 To nR
                R_th(i) = R(i)
            Next
            For i = 1 To n
                xx(i) = y(i)
            Next
            For i = 1 To f
                h(i) = x(i + 1) - x(i)
            Next
            For i = 2 To f
                ' Tridiagonal right-hand side 3·(y(i+1) − y(i))/h(i) − 3·(y(i) − y(i−1))/h(i−1),
                ' over one common denominator.
                d(i) = 3 * (xx(i + 1) * h(i - 1) - xx(i) * (x(i + 1) - x(i - 1)) + xx(i - 1) * h(i)) / (h(i) * h(i - 1))
            Next
            mu(1) = 1
            lambda(1) = 0
            b(1) = 0
            ' Forward elimination: mu is the reduced diagonal, lambda the reduced upper entry and
            ' b the reduced right-hand side.
            For i = 2 To f
                mu(i) = 2 * (x(i + 1) - x(i - 1)) - h(i - 1) * lambda(i - 1)
                lambda(i) = h(i) / mu(i)
                b(i) = (d(i) - h(i - 1) * b(i - 1)) / mu(i)
            Next
            mu(n + 1) = 1
            b(n + 1) = 0
            ' b(n) is never assigned and stays 0; back substitution also gives M_th(1) = 0 because
            ' lambda(1) and b(1) are 0, so both ends have zero curvature.
            M_th(n) = b(n)
            For i = 1 To f
                m = n - i
                M_th(m) = b(m) - lambda(m) * M_th(m + 1)
                ' From the quadratic coefficients come the linear term yy_th and cubic term S_th
                ' of the interval starting at x(m).
                yy_th(m) = (xx(m + 1) - xx(m)) / h(m) - h(m) * (M_th(m + 1) + 2 * M_th(m)) / 3
                S_th(m) = (M_th(m + 1) - M_th(m)) / (3 * h(m))
            Next
#End Region

            k = 0
            i = 1
            ReDim splinex(nR)
            ReDim spliney(nR)

            ' Each point takes the polynomial of the interval it lies in; the last interval also
            ' takes the points at and past its end.
            Do

                ' Positions below x(2) also use the first interval; R must ascend.
                Do While k <= nR AndAlso (R_th(k) < x(i + 1) Or i = n - 1)
                    t = R_th(k)
                    splinex(k) = t
                    yy = xx(i) + yy_th(i) * (t - x(i)) + M_th(i) * (t - x(i)) ^ 2 + S_th(i) * (t - x(i)) ^ 3
                    spliney(k) = yy
                    k += 1
                Loop
                i += 1
            Loop While i <> n

        Catch
        End Try

    End Sub


End Class
