Imports System.Threading
Imports HRV_MM_1._2

''' <summary>
''' Drives whole measurements through the main window and checks the results, the messages and the
''' worker thread named Aufgabe that Start runs, along with two calculations of the program called
''' directly.
''' </summary>
Public Class MessungTests

    ''' <summary>
    ''' Opens the spectra, chooses the observer Berlin, sets the velocity range and the resolution
    ''' 0.1 km/s, and clicks Start; returns when the worker thread has ended.
    ''' </summary>
    Friend Shared Sub Messe(f As RevLine, Bereich As String, ParamArray Dateien() As String)
        ' Oeffne passes every path to the open dialog as one quoted, space-separated string, so
        ' all spectra are loaded in one step.
        SpektrumTests.Oeffne(f, Dateien)
        f.cbxSpekObserver.SelectedIndex = f.cbxSpekObserver.Items.IndexOf("Berlin")
        f.txtVelocityRange.Text = Bereich
        f.txtPoints.Text = "8"
        f.labwavelenght.Text = CStr(Labor)
        f.txtSpectralRegion.Text = "50"
        f.CheckBox1.Checked = False
        f.rbResolution01.Checked = True
        ' Clears the messages collected while opening, so the tests see only what the measurement
        ' reports; any further file dialog is cancelled.
        Antworte()
        Klick(f.cmdStartCC)
        ' Feld reads Aufgabe anew on each poll, and Warte gives up after 60 s, so a hung run shows
        ' up as a failed assertion rather than a stuck test.
        Warte(Function() Not CType(Feld(f, "Aufgabe"), Thread).IsAlive)
    End Sub

    <Fact>
    Sub Start_misst_alle_Spektren_und_schreibt_sortierte_Ergebnisse()
        Dim o As String = Ordner()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            f.ChkObject.Checked = True : f.ChkHJD.Checked = True : f.ChkHRV.Checked = True
            f.ChkDate.Checked = False : f.ChkTime.Checked = False : f.Chkwavelength.Checked = False
            f.ChkAdvancedParameter.Checked = False : f.ChkRange.Checked = False : f.ChkFileName.Checked = True
            ' The results are written by the thread that owns the window, not by the worker.
            Dim Schreiber As New List(Of Integer)
            ' Records the thread of every change to txtResults, so writes from the worker would
            ' show up as foreign thread ids.
            AddHandler f.txtResults.TextChanged, Sub() Schreiber.Add(Thread.CurrentThread.ManagedThreadId)
            ' July's spectrum at -12.5 km/s is opened first and January's at +30 km/s second; the
            ' date and time in each name feed the heliocentric correction.
            Messe(f, "20", Spektrum(o, "AlfOri2014-07-15_03-00-00.dat", -12.5), Spektrum(o, "AlfOri2014-01-15_21-30-05.dat", 30))

            Assert.Empty(Meldungen)
            Assert.NotEmpty(Schreiber)
            Assert.All(Schreiber, Sub(Id) Assert.Equal(Thread.CurrentThread.ManagedThreadId, Id))
            ' The last spectrum measured is January's (+30 km/s): the Earth moves away from Orion.
            Assert.InRange(CDbl(f.txtAusgabeCC.Text), 29.9, 30.1)
            Assert.InRange(CDbl(f.txtCorrSpec.Text), -13.5, -12.5)
            ' The radial velocity is expected to be the measured shift plus the correction,
            ' rounded to 0.1: 30.0 + (-13.0) gives 17.0.
            Assert.Equal(Math.Round(CDbl(f.txtAusgabeCC.Text) + CDbl(f.txtCorrSpec.Text), 1), CDbl(f.txtAusgabeRV.Text))
            ' 2014-01-15 21:30:05 UT is JD 2456673.39589; the Earth is nearer the star than the Sun.
            Assert.InRange(CDbl(f.txtAusgabeHJD.Text) - 2456673.39589, 0.002, 0.0058)

            Dim Zeilen As String() = f.txtResults.Lines.Where(Function(z) z <> "").ToArray()
            Assert.Equal(2, Zeilen.Length)
            ' Both lines begin with "Alf Ori; ", so the HJD decides the order: January's 2456673…
            ' sorts before July's 24568….
            Assert.Equal(Zeilen.OrderBy(Function(z) z, StringComparer.CurrentCulture), Zeilen)
            ' Each line names the spectrum it was measured from.
            Assert.Equal({"Alf Ori", f.txtAusgabeHJD.Text, f.txtAusgabeRV.Text, "AlfOri2014-01-15_21-30-05.dat"}, Zeilen(0).Split(New String() {"; "}, StringSplitOptions.None))
            Dim Juli As String() = Zeilen(1).Split(New String() {"; "}, StringSplitOptions.None)
            Assert.StartsWith("24568", Juli(1))
            Assert.Equal("AlfOri2014-07-15_03-00-00.dat", Juli(3))
            ' The corrected July value must lie between -2 and 0, so the correction adds between
            ' 10.5 and 12.5 km/s to -12.5.
            Assert.InRange(CDbl(Juli(2)), -12.5 + 10.5, -12.5 + 12.5)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Zu_kleiner_Geschwindigkeitsbereich_meldet_und_beendet_die_Reihe()
        Dim o As String = Ordner()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' With two spectra but a single expected message and no result line, the series has to
            ' stop after the first warning instead of warning once per spectrum.
            Messe(f, "8", Spektrum(o, "AlfOri2014-01-15_21-30-05.dat", 30), Spektrum(o, "AlfOri2014-01-16_21-30-05.dat", 30))
            ' The expected text keeps its trailing space, so it must match the message exactly.
            Assert.Equal("increase value in 'Velocity range of the correlation' ", Assert.Single(Meldungen))
            Assert.Equal("", f.txtResults.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Fehler_in_der_Korrelation_schreibt_keinen_alten_Wert()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            f.ChkHRV.Checked = True
            ' A value left in the output field beforehand lets the test see whether a failed
            ' correlation reuses it.
            f.txtAusgabeRV.Text = "17"
            Messe(f, "zwanzig", Spektrum(Ordner(), "AlfOri2014-01-15_21-30-05.dat", 30))
            Dim Zeile As String = f.txtResults.Lines.Single(Function(z) z <> "")
            Assert.Contains("Data input error!", Zeile)
            ' Whole fields are compared, so a 17 inside the HJD or another number does not count
            ' as the old value.
            Assert.DoesNotContain("17", Zeile.Split(New String() {"; "}, StringSplitOptions.None))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Sortieren_behaelt_die_letzte_Zeile_ohne_Zeilenumbruch()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' The last line has no line break; Start with no spectra opened still sorts the
            ' results and must keep that line.
            f.txtResults.Text = "Vega; 2" & vbNewLine & "Alf Ori; 1"
            Klick(f.cmdStartCC)
            Warte(Function() Not CType(Feld(f, "Aufgabe"), Thread).IsAlive)
            Assert.Equal({"Alf Ori; 1", "Vega; 2"}, f.txtResults.Lines.Where(Function(z) z <> ""))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Spline_rechnet_jeden_Punkt_im_eigenen_Intervall()
        ' The natural spline through (0,0), (1,1), (2,0), (3,1); element 0 is not a support point.
        Dim x(), y() As Double
        ' Element 0 of each input array is a placeholder. With second derivatives M1 = -4 and M2 =
        ' 4, the midpoints give 0.5 + 4/16 = 0.75, 0.5 and 0.5 - 4/16 = 0.25, and x = 3 returns
        ' the end point 1.
        Call New MathClass().cspline({0, 0, 1, 2, 3}, {0, 0, 1, 0, 1}, {0.5, 1.5, 2.5, 3}, x, y)
        Assert.Equal({0.5, 1.5, 2.5, 3}, x)
        ' Rounding to 12 digits absorbs floating-point noise, so the values can be compared
        ' exactly.
        Assert.Equal({0.75, 0.5, 0.25, 1}, y.Select(Function(v) Math.Round(v, 12)))
    End Sub

    <Fact>
    Sub Stop_beendet_den_Arbeitsthread()
        Dim o As String = Ordner()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' Forty spectra keep the worker busy long enough for Stop to arrive before the series
            ' ends.
            SpektrumTests.Oeffne(f, Enumerable.Range(10, 40).Select(Function(i) Spektrum(o, "AlfOri2014-01-" & i & "_21-30-05.dat", 30)).ToArray())
            f.txtVelocityRange.Text = "20"
            Klick(f.cmdStartCC)
            Dim Aufgabe As Thread = CType(Feld(f, "Aufgabe"), Thread)
            Klick(f.cmdStop)
            ' Join waits at most 10 s; fewer than 40 result lines then shows the series was cut
            ' short.
            Assert.True(Aufgabe.Join(10000))
            Assert.True(f.txtResults.Lines.Count(Function(z) z <> "") < 40)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Erste_Messung_nutzt_die_beim_Start_gewaehlte_Aufloesung()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' The field is set to 1 first, so the expected 0.1 km/s result can only come from the
            ' radio button Messe chooses before Start.
            f.resolution = 1
            Messe(f, "50", Spektrum(Ordner(), "AlfOri2014-01-15_21-30-05.dat", 30.2))
            ' On the 1 km/s grid it came out as a multiple of 0.5 (30.5).
            Assert.InRange(CDbl(f.txtAusgabeCC.Text), 30.1, 30.3)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Stop_vor_dem_ersten_Start_laesst_das_Fenster_offen()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' No worker has been started yet, so Stop runs with Aufgabe still unset.
            Klick(f.cmdStop)
            Assert.True(f.Visible)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Gespiegelte_Linie_wird_um_die_gefundene_Geschwindigkeit_verschoben()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Messe(f, "20", Spektrum(Ordner(), "AlfOri2014-01-15_21-30-05.dat", 30))
            ' Tab 1 of TabControl2 is "Correlated lines".
            f.TabControl2.SelectedIndex = 1
            Klick(f.Button1)
            Dim Gespiegelt As Double() = f.ChartLine.Series("Series2").Points.Select(Function(p) p.XValue).ToArray()
            Assert.Equal(f.xtcc, Gespiegelt)
            Klick(f.Button2)
            Dim Verschoben As Double() = f.ChartLine.Series("Series2").Points.Select(Function(p) p.XValue).ToArray()
            ' The shift in Å is 2v/c·λ: 2·30/299792.5·6562.817 ≈ 1.3135, inside 1.3 to 1.32.
            Dim Schritt As Double = 2 * CDbl(f.txtAusgabeCC.Text) / c * Labor
            Assert.InRange(Schritt, 1.3, 1.32)
            Assert.Equal(Gespiegelt.Select(Function(x) x + Schritt), Verschoben)
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
