Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports HRV_MM_1._2

''' <summary>
''' Checks how spectra are opened, read, drawn, cut to a region and saved as an image.
''' </summary>
Public Class SpektrumTests

    ''' <summary>Opens spectra through the file dialog of cmdOpenSpectrum.</summary>
    Friend Shared Sub Oeffne(f As RevLine, ParamArray Dateien() As String)
        ' Each path is quoted and all are joined by spaces, so the file name box of the dialog
        ' selects every file at once.
        Antworte(String.Join(" ", Dateien.Select(Function(d) """" & d & """")))
        Klick(f.cmdOpenSpectrum)
    End Sub

    Private Shared Function Punkte(s As Series) As PointF()
        ' Converting to single precision lets points be compared exactly with PointF literals.
        Return s.Points.Select(Function(p) New PointF(CSng(p.XValue), CSng(p.YValues(0)))).ToArray()
    End Function

    <Fact>
    Sub Spektren_oeffnen_zeichnet_das_erste_und_liest_Datum_Zeit_und_Objekt_aus_dem_Namen()
        Dim o As String = Ordner()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Oeffne(f, Spektrum(o, "AlfOri2014-01-15_21-30-05.dat", 30), Spektrum(o, "Vega2014-07-15_03-00-00.dat", 0))
            Assert.Equal(2, CType(Feld(f, "SpekDateien"), String()).Length)
            Dim p As PointF() = Punkte(f.ChartSpektrum.Series("ChartSpektrumSeries1"))
            ' 2301 points are grid steps 0 to 2300; at 6450 Å the line is over 100 Å away, so the
            ' flux prints as 1.000000.
            Assert.Equal(2301, p.Length)
            Assert.Equal(New PointF(6450, 1), p(0))
            Assert.Equal("AlfOri2014-01-15_21-30-05.dat", f.ToolStripStatusLabel2.Text)
            Assert.Equal(New Date(2014, 1, 15), f.EingabeSpekDatum.Value.Date)
            Assert.Equal(New TimeSpan(21, 30, 5), f.EingabeSpekZeit.Value.TimeOfDay)
            ' The object "Alf Ori" from the database is expected to be matched from the "AlfOri"
            ' prefix of the file name.
            Assert.Equal("Alf Ori", f.cbxSpekObjekt.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Name_ohne_Datum_laesst_Datum_und_Zeit_stehen()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' Both pickers are read before opening, so the test can prove a name without a date
            ' changes neither.
            Dim Vorher As Date() = {f.EingabeSpekDatum.Value, f.EingabeSpekZeit.Value}
            Oeffne(f, Spektrum(Ordner(), "spectrum.dat", 0))
            Assert.Equal("spectrum.dat", f.ToolStripStatusLabel2.Text)
            Assert.Equal(Vorher, {f.EingabeSpekDatum.Value, f.EingabeSpekZeit.Value})
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Text2Oeffnen_ueberspringt_Kopfzeilen_und_liest_Punkt_und_Komma()
        Dim Datei As String = Path.Combine(Ordner(), "s.dat")
        ' Data lines use a comma with a tab, a comma with padding and an exponent, and a plain
        ' integer; the header and the blank line must be skipped, leaving three points.
        File.WriteAllLines(Datei, {"lambda flux", "6562.5" & vbTab & "0,25", "  6562,75   1.5e-1 ", "", "6563 1"})
        Dim Vorher As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            For Each Kultur As String In {"en-US", "de-DE"}
                Thread.CurrentThread.CurrentCulture = New CultureInfo(Kultur)
                Dim x(), y() As Double
                ' The last argument is the current culture's decimal separator: character 1 of
                ' "0.0" or "0,0".
                Call New DatenClass().Text2Öffnen(Datei, x, y, String.Format("{0:0.0}", 0)(1))
                Assert.Equal({6562.5, 6562.75, 6563.0}, x)
                Assert.Equal({0.25, 0.15, 1.0}, y)
            Next
        Finally
            ' The test thread's culture is restored so later tests keep their number formatting.
            Thread.CurrentThread.CurrentCulture = Vorher
        End Try
    End Sub

    <Fact>
    Sub Spektralbereich_zeigen_zeichnet_den_Bereich_um_die_Laborwellenlaenge_und_schneidet_an_den_Pegeln()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Oeffne(f, Spektrum(Ordner(), "AlfOri2014-01-15_21-30-05.dat", 30))
            f.TabControl1.SelectedIndex = 1
            f.labwavelenght.Text = CStr(Labor)
            f.txtSpectralRegion.Text = "10"
            f.CheckBox1.Checked = False
            Klick(f.cmdActivate)
            Dim p As PointF() = Punkte(f.ChartSpektrum.Series("ChartSpektrumSeries2"))
            ' The grid step is 0.1 Å, so the first point inside λ ± 10 is 6552.9, within 0.1 Å of
            ' λ - 10.
            Assert.InRange(p.First().X, Labor - 10, Labor - 9.9)
            Assert.InRange(p.Last().X, Labor + 9.8, Labor + 10.1)
            ' The line centre has flux 1 - 0.6 = 0.4; the nearest grid point lies a little above
            ' it.
            Assert.InRange(p.Min(Function(q) q.Y), 0.4, 0.41)

            f.CheckBox1.Checked = True
            f.txtLowLevel.Text = CStr(0.5)
            f.txtHighLevel.Text = CStr(0.9)
            Klick(f.cmdActivate)
            Dim k As PointF() = Punkte(f.ChartSpektrum.Series("ChartSpektrumSeries2"))
            Assert.Equal(p.Select(Function(q) q.X), k.Select(Function(q) q.X))
            ' The continuum of 1 is above 0.9 and the line minimum below 0.5, so clipping must
            ' reach both levels exactly, while the x values stay the same.
            Assert.Equal(0.5F, k.Min(Function(q) q.Y))
            Assert.Equal(0.9F, k.Max(Function(q) q.Y))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Diagramm_speichern_schreibt_das_Bild_des_Spektrums()
        Dim Bild As String = Path.Combine(Ordner(), "spektrum.jpeg")
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Oeffne(f, Spektrum(Ordner(), "AlfOri2014-01-15_21-30-05.dat", 30))
            ' Queued after opening, so the save dialog, not the open dialog, receives the image
            ' path.
            Antworte(Bild)
            Klick(f.cmdSaveSpectrum)
            Using b As New Bitmap(Bild)
                Assert.Equal(f.ChartSpektrum.Size, b.Size)
                Dim Farben As New HashSet(Of Integer)
                For x As Integer = 0 To b.Width - 1 Step 5
                    For y As Integer = 0 To b.Height - 1 Step 5
                        Farben.Add(b.GetPixel(x, y).ToArgb())
                    Next
                Next
                ' Sampling every fifth pixel, more than two colours shows the spectrum was drawn
                ' and the image is not blank.
                Assert.True(Farben.Count > 2)
            End Using
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
