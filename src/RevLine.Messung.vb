' Measures the radial velocity of one spectral line in one or many spectra and writes one result
' line per spectrum. The start button launches a worker thread that walks the chosen files. For
' each file it takes the observation time and object name from the file name, reads the spectrum
' and invokes the measurement on the UI thread. The measurement computes the heliocentric
' correction and HJD from the entered coordinates, cuts the spectrum to the lab wavelength plus or
' minus the spectral region, and cross-correlates that cut with its own mirror image about the lab
' wavelength. Range selection, correlation and output share form fields such as xs, ys, minX,
' maxX, L, minXIndex and ysrange, so Bereich must run before the cut arrays are used.
Imports System.Data.OleDb
Imports System.Math
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading.Thread
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Partial Public Class RevLine
  Inherits System.Windows.Forms.Form

#Region "RV-measurements from four spectrums"
  ''' <summary>
  ''' Runs on the UI thread and reads xs and ys, which must already hold the opened spectrum. It
  ''' writes the correction, HJD, correlation shift and final radial velocity into the output boxes.
  ''' </summary>
  Public Sub Berechnung()
    Dim alpha, JD, CorrectionSpekTime As Double
    Dim alpha_0, delta_0, lambda, phi, delta As Double

    System.GC.Collect()
    Cursor = Cursors.WaitCursor
    Try
      JD = Astro.DateJD(EingabeSpekDatum.Value, EingabeSpekZeit.Value)
      lambda = Mat.GradRad(txtSpekLongGrad.Text, txtSpekLongMinute.Text, txtSpekLongSekunde.Text)
      phi = Mat.GradRad(txtSpekLatGrad.Text, txtSpekLatMinute.Text, txtSpekLatSekunde.Text)
      delta_0 = Mat.GradRad(txtSpekDekGrad.Text, txtSpekDekMinute.Text, txtSpekDekSekunde.Text)
      alpha_0 = Mat.StundeRad(txtSpekRekStunde.Text, txtSpekRekMinute.Text, txtSpekRekSekunde.Text)

      ' Precesses the coordinates entered for epoch 2000 to the epoch of the observation; the
      ' corrections below use the precessed alpha and delta.
      Astro.PreCorr(2000, Astro.Epoch(JD), alpha_0, delta_0, alpha, delta)


      Dim Corr_Moon As Double = Astro.Lunar(JD, alpha, delta)
      Dim CorrDeviation As Double = Astro.Orbit(JD, alpha, delta)
      Dim Corr_Erde As Double = Astro.Rot(JD, phi, lambda, delta, alpha)

      ' The lunar, orbital and rotational parts are summed and rounded to three decimals before
      ' they are added to the measured velocity.
      CorrectionSpekTime = Math.Round(CorrDeviation + Corr_Erde + Corr_Moon, 3)

      txtCorrSpec.Text = CorrectionSpekTime
      txtAusgabeHJD.Text = Math.Round(Astro.HJD(JD, alpha, delta), 5)

    Catch ex As Exception
      ' A failed conversion above ends up here, but the range and correlation steps still run.
      ' CorrectionSpekTime then stays 0 if the failure came before it was set.
      txtCorrSpec.Text = "Data input error!"
      txtAusgabeHJD.Text = "Data input error!"

    End Try

    ' Bereich recomputes minX and maxX and cuts xscc and ysrange out of xs and ys; the correlation
    ' below works only on these cut arrays.
    Bereich()

    ToolStripStatusLabel6.Text = minX & " - " & maxX

    ' A first wavelength of "0" is treated as no spectrum opened.
    If xs(0) = "0" Then
      MessageBox.Show("no spectrum opened!!!")
      Cursor = Cursors.Default
      TabControl2.SelectedIndex = 0
      Exit Sub
    End If

    ' Both ends of the range must lie between the first and the next-to-last wavelength of the
    ' spectrum.
    If minX < xs(0) Or minX > xs(xs.GetUpperBound(0) - 1) Then
      MessageBox.Show("unacceptable spectral range")
      Cursor = Cursors.Default
      TabControl1.SelectedIndex = 2
      TabControl2.SelectedIndex = 0
      Exit Sub
    End If

    If maxX < xs(0) Or maxX > xs(xs.GetUpperBound(0) - 1) Then
      MessageBox.Show("unacceptable spectral range")
      Cursor = Cursors.Default
      TabControl2.SelectedIndex = 0
      TabControl1.SelectedIndex = 2
      Exit Sub
    End If

    If minX > maxX Then
      MessageBox.Show("lower value is greater than the upper value")
      Cursor = Cursors.Default
      TabControl2.SelectedIndex = 0
      TabControl1.SelectedIndex = 2
      Exit Sub
    End If

    Try

      '' cross correlation


      L = xscc.GetUpperBound(0)
      ReDim xtcc(L)
      ReDim ytcc(L)
      Dim w(L) As Double

      ' Mirrors each wavelength about the lab wavelength; with lab 6563, 6560 becomes 6566.
      ' Reversing the order in the next loop keeps the mirrored axis ascending, and the fluxes are
      ' reversed with it, so xtcc and ytcc hold the cut profile flipped around the line center.
      For i As Integer = 0 To L
        w(i) = 2 * labwavelenght.Text - xscc(i)
      Next
      For i As Integer = 0 To L
        xtcc(i) = w(L - i)
      Next
      ' yscc is the same array as ysrange; ytcc is filled as a separate reversed copy.
      yscc = ysrange
      For i As Integer = 0 To L
        ytcc(i) = yscc(L - i)
      Next

      '' logarithmic wavelengths
      ReDim lnxs(xscc.GetUpperBound(0))
      ReDim lnxt(xtcc.GetUpperBound(0))

      Dim xx As Double
      Dim ll As Integer
      '' logarithmic wavelengths
      For i As Integer = 0 To L
        ' On a logarithmic wavelength axis a Doppler shift is a constant offset, so both profiles
        ' are moved to log wavelengths before correlating.
        lnxs(i) = Math.Log(xscc(i))
      Next
      For i As Integer = 0 To xtcc.GetUpperBound(0)
        lnxt(i) = Math.Log(xtcc(i))
      Next
      Dim intervalls As Integer
      Dim lognxs(), yns(,) As Double
      yns = Mat.MatrixErweitern(lnxs, yscc)
      Dim ynt(,) As Double
      ynt = Mat.MatrixErweitern(lnxt, ytcc)

      intervalls = CInt(txtPoints.Text)
      ' The common grid has intervalls steps per original sample. With L = 20 and txtPoints 10,
      ' points = 201, and lognxs holds 201 values starting at lnxs(0), spaced by one 201st of the
      ' log range.
      points = intervalls * L + 1
      xx = (lnxs(lnxs.GetUpperBound(0)) - lnxs(0)) / points

      ll = points - 1
      ReDim lognxs(ll)
      For i As Integer = 0 To ll
        lognxs(i) = lnxs(0) + i * xx
      Next
      Dim rvcor, corr As Integer
      Dim corrscc As Boolean
      rvcor = CInt(txtVelocityRange.Text)
      Dim xcc(), ycc() As Double
      ReDim xcc(-1)
      ReDim ycc(-1)
      corrscc = True
      ' CrossCorrelation fills xcc and ycc with the correlation curve and rvcc with the shift
      ' found, searching within rvcor at the chosen resolution. A False corrscc is answered below
      ' by asking for a larger velocity range and stopping the batch.
      CrossCorrelation(yns, ynt, rvcor, intervalls, resolution, lognxs, rvcc, xcc, ycc, corrscc)

      corr = xcc.GetUpperBound(0)
      ChartCC.Series("Series1").Points.Clear()
      ChartCC.Series("Series2").Points.Clear()
      For i As Integer = 0 To corr - 1
        ChartCC.Series("Series1").Points.AddXY(xcc(i), ycc(i))
        ChartCC.Series("Series2").Points.AddXY(xcc(i), ycc(i))
      Next

      If corrscc = False Then
        TabControl1.SelectedIndex = 1
        TabControl2.SelectedIndex = 2
        MessageBox.Show("increase value in 'Velocity range of the correlation' ")
        Cursor = Cursors.Default
        cmdStop.BackColor = Color.OrangeRed
        ' Aborting the worker, which waits in Invoke for this method, ends the whole batch, not
        ' only this file.
        Aufgabe.Abort()
        Exit Sub
      End If


      ' The mirrored profile sits at twice the line's Doppler shift relative to the spectrum, so
      ' half the correlation shift is the line's velocity.
      rvm = rvcc / 2

      ChartLine.Series("Series1").Points.Clear()
      ChartLine.Series("Series2").Points.Clear()
      Dim w2(L) As Object


      For i As Integer = 0 To L
        ' Shifts the mirror by 2·rvm/c times the lab wavelength so it lies over the observed
        ' profile. With lab 6563 and rvm/c = 0.0001 the shift is about 1.31. rvm and
        ' Lichtgeschwindigkeit must be in the same unit.
        w2(i) = xtcc(i) + 2 * ((rvm / Lichtgeschwindigkeit) * labwavelenght.Text)
        ChartLine.Series("Series1").Points.AddXY(xscc(i), yscc(i))
        ChartLine.Series("Series2").Points.AddXY(w2(i), ytcc(i))
      Next

      'Charts löschen vor Neueingabe neuer Datei
      With ChartLine.Series("Series3")
        .Points.Clear()
      End With
      ' With the option checked, the display values are clipped to the level band: with LowLevel
      ' 0.5 and HighLevel 1.2, a flux of 0.3 becomes 0.5 and 1.4 becomes 1.2. If the level boxes
      ' do not convert, the message appears and the previous levels are used.
      If CheckBox1.Checked = True Then
        Try
          LowLevel = txtLowLevel.Text
          HighLevel = txtHighLevel.Text
        Catch ex As Exception
          MessageBox.Show("no range fixed")
        End Try

        For k2 As Integer = 0 To L
          ysadv = ysrange
        Next

        For k3 As Integer = 0 To L
          If ysadv(k3) < LowLevel Then ysadv(k3) = LowLevel
          If ysadv(k3) > HighLevel Then ysadv(k3) = HighLevel
        Next
      End If

      For k2 As Integer = 0 To L
        If CheckBox1.Checked = True Then
          ' Adding minXIndex maps cut sample k2 back to its wavelength in xs, because the cut
          ' starts at minXIndex.
          ChartLine.Series("Series3").Points.AddXY(xs(k2 + minXIndex), ysadv(k2))
        End If

      Next


      Dim v As Double

      ' The velocity is the correlation result plus the heliocentric correction, rounded to as
      ' many decimals as the resolution has; resolution 0.01 turns 12.3456 into 12.35. Any other
      ' resolution value leaves v unrounded.
      v = rvm + CorrectionSpekTime

      If resolution = 1 Then
        v = Math.Round(v, 0)
      ElseIf resolution = 0.1 Then
        v = Math.Round(v, 1)
      ElseIf resolution = 0.01 Then
        v = Math.Round(v, 2)
      ElseIf resolution = 0.001 Then
        v = Math.Round(v, 3)
      End If

      txtAusgabeCC.Text = rvm
      txtAusgabeRV.Text = v
      ToolStripStatusLabel8.Text = resolution

    Catch
      ' Any exception in the correlation block leaves the charts as far as they got and marks both
      ' velocity outputs as errors.
      TabControl2.SelectedIndex = 0
      txtAusgabeCC.Text = "Data input error!"
      txtAusgabeRV.Text = "Data input error!"
    End Try

    Cursor = Cursors.Default
  End Sub
#End Region

#Region "Calculation"

  ''' <summary>
  ''' Runs on the worker thread; for every file it reads the date and object from the name, measures
  ''' the spectrum and appends one result line. What touches the controls is invoked on the UI
  ''' thread, which owns them.
  ''' </summary>
  Private Sub calculation()

    Dim PositionJ, PositionA, Position As Integer
    ' Anzahl is the last index, so the loop covers every file; Ergebnis is resized to match and
    ' keeps earlier entries.
    Anzahl = SpekDateien.GetUpperBound(0)
    ReDim Preserve Ergebnis(Anzahl)
    Dim SpecDy() As String

    Dim Text As String = ""
    ReDim SpecDy(-1)

    For h As Integer = 0 To Anzahl
      Dim SpekAdresse As String = SpekDateien(h)
      ' Invoke blocks until the delegate has run. So Dateiname, the date controls and the object
      ' box are set before the file is read and Berechnung is invoked.
      Invoke(Sub()
      Try
        SpecDy = SpekAdresse.Split(IO.Path.DirectorySeparatorChar)

        Dateiname = SpecDy(SpecDy.Count - 1)                              'Name der zu öffnenden 
        'Spektrumdatei

        PositionJ = Dateiname.IndexOf("1")
        PositionA = Dateiname.IndexOf("2")

        ' Position is the first position of a '1' or '2', taken as the start of the year; PositionJ
        ' and PositionA are equal only when both are -1.
        If PositionJ = -1 Then
          Position = PositionA                                         ' keine '1' im Dateinamen 
        ElseIf PositionA = -1 Then
          Position = PositionJ                                          ' keine '2' im Dateinamen 
        ElseIf PositionJ < PositionA Then
          Position = PositionJ
        ElseIf PositionJ > PositionA Then
          Position = PositionA
        Else
          Position = -1
        End If

        ' In "abc2021-08-15-22-30-05" the "2" at index 3 comes before the "1" at index 6, so
        ' Position is 3. That gives year 2021, month 08, day 15 and time 22:30:05.
        If Position > -1 Then
          ' Expects "YYYY?MM?DD?hh?mm?ss" from Position on, one separator character between the
          ' fields.
          Jahr = Dateiname.Substring(Position, 4)
          Monat = Dateiname.Substring(Position + 5, 2)
          Tage = Dateiname.Substring(Position + 8, 2)
          Stunde = Dateiname.Substring(Position + 11, 2)
          Minute = Dateiname.Substring(Position + 14, 2)
          Sekunde = Dateiname.Substring(Position + 17, 2)
          EingabeSpekDatum.Value = CDate(Jahr & "/" & Monat & "/" & Tage)
          EingabeSpekZeit.Value = CDate(Jahr & "/" & Monat & "/" & Tage & "," & Stunde & ":" & Minute & ":" & Sekunde)
        End If

        ' Spektrumname suchen in DB
        Dim SName1 As String = Dateiname.Substring(0, 3) + " " + Dateiname.Substring(3, 3)  ' für Namen mit Leerzeichen in DB
        ' Two spellings are tried against the database names: the first six characters split by a
        ' space, and everything before the year. For the name above these are "abc 202" and "abc".
        ' Without a year, Substring(0, -1) throws and the empty Catch leaves the object box
        ' unchanged.
        Dim SName2 As String = Dateiname.Substring(0, Position)  ' für Namen ohne Leerzeichen in DB

        ' Every entry is checked, so a later match overwrites an earlier one.
        For z As Integer = 0 To ArrayName.Count - 1
          If SName1 = ArrayName(z) Then
            cbxSpekObjekt.Text = SName1
          ElseIf SName2 = ArrayName(z) Then
            cbxSpekObjekt.Text = SName2
          End If
        Next
      Catch
      End Try
      End Sub)

      ' Open spectrum for further calculation  _______________________________________________________

      Datei.Text2Öffnen(SpekDateien(h), xs, ys, Dezimalzeichen)
      ' The spectrum is read into xs and ys on the worker thread; Berechnung then runs on the UI
      ' thread and measures it.
      Invoke(New MethodInvoker(AddressOf Berechnung))
      ' Results builds the line from the controls that Berechnung has just filled.
      Invoke(Sub()
      ToolStripStatusLabel2.Text = Dateiname
      ' Ausgabe in txtResults
      Results(Text)
      If Text <> " " Then txtResults.AppendText(Text)
      End Sub)

    Next
    ' Sort runs once on the UI thread after the last file.
    Invoke(New MethodInvoker(AddressOf Sort))
  End Sub
#End Region


#Region "Start CC-calculation"
  ''' <summary>
  ''' Shows the correlation chart and starts calculation on a new thread. The thread is kept in
  ''' Aufgabe so that a running batch can be detected and aborted.
  ''' </summary>
  Private Sub cmdStartCC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStartCC.Click
    ' A batch that is still running is not started a second time.
    If Aufgabe IsNot Nothing AndAlso Aufgabe.IsAlive Then Exit Sub
    TabControl2.SelectedIndex = 2
    ChartCC.Show()
    TabControl1.SelectedIndex = 0
    TabControl2.SelectedIndex = 3
    ' Every spectrum of this run is correlated at the resolution chosen now.
    Auflösung()
    Aufgabe = New System.Threading.Thread(AddressOf calculation)
    Aufgabe.Start()

    ' Khaki marks a running batch; Berechnung sets OrangeRed when it aborts one.
    cmdStop.BackColor = Color.Khaki
  End Sub
#End Region


#Region "Results in ..."

  ''' <summary>
  ''' Joins the checked fields in a fixed order, each followed by "; ", and returns the line through
  ''' Text. The file name, when chosen, comes last without a separator, and a newline always ends
  ''' the line.
  ''' </summary>
  Public Sub Results(ByRef Text As String)

    Dim s1, s2, s3, s4, s11, s5, s6, s7, s8 As String
    s1 = "" : s2 = "" : s3 = "" : s4 = "" : s11 = "" : s5 = "" : s6 = "" : s7 = "" : s8 = ""

    If ChkObject.Checked = True Then s1 = cbxSpekObjekt.Text & "; "   ' Object name
    If ChkDate.Checked = True Then s2 = EingabeSpekDatum.Text & "; " '' Date
    If ChkTime.Checked = True Then s11 = EingabeSpekZeit.Text & "; " '' Time
    If ChkHJD.Checked = True Then s3 = txtAusgabeHJD.Text & "; " '' HJD
    If ChkHRV.Checked = True Then s4 = txtAusgabeRV.Text & "; " '' RV
    If Chkwavelength.Checked = True Then s5 = labwavelenght.Text & "; "  '' wavelength
    If ChkAdvancedParameter.Checked = True And CheckBox1.Checked = True Then s6 = txtLowLevel.Text & "-" & txtHighLevel.Text & "; "     '' range of levels
    ' With lab wavelength 6563 and region 10 this adds "6553-6573; ".
    If ChkRange.Checked = True Then s7 = Convert.ToDouble(labwavelenght.Text) - Convert.ToDouble(txtSpectralRegion.Text) & "-" & Convert.ToDouble(labwavelenght.Text) + Convert.ToDouble(txtSpectralRegion.Text) & "; " '' spectral range
    If ChkFileName.Checked = True Then s8 = ToolStripStatusLabel2.Text    ' Name der Spektrumdatei


    Text = s1 & s2 & s11 & s3 & s4 & s5 & s6 & s7 & s8 & vbNewLine
  End Sub

#End Region

#Region "Activate range of spectrum"

  ''' <summary>
  ''' Runs the same range checks as Berechnung but sends the user to tab 1. It then redraws the cut,
  ''' clipped to the levels when CheckBox1 is checked, in the second spectrum series.
  ''' </summary>
  Private Sub cmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActivate.Click

    Bereich()
    ToolStripStatusLabel6.Text = minX & " - " & maxX

    If minX < xs(0) Or minX > xs(xs.GetUpperBound(0) - 1) Then
      MessageBox.Show("unacceptable spectral range")
      Cursor = Cursors.Default
      TabControl1.SelectedIndex = 1
      TabControl2.SelectedIndex = 0
      Exit Sub
    End If

    If maxX < xs(0) Or maxX > xs(xs.GetUpperBound(0) - 1) Then
      MessageBox.Show("unacceptable spectral range")
      Cursor = Cursors.Default
      TabControl2.SelectedIndex = 0
      TabControl1.SelectedIndex = 1
      Exit Sub
    End If

    If minX > maxX Then
      MessageBox.Show("lower value is greater than the upper value")
      Cursor = Cursors.Default
      TabControl2.SelectedIndex = 0
      TabControl1.SelectedIndex = 1
      Exit Sub
    End If

    TabControl2.SelectedIndex = 0

    ReDim ysadv(L)

    Dim h2, h3, h4 As Integer

    If CheckBox1.Checked Then
      Try
        LowLevel = txtLowLevel.Text
        HighLevel = txtHighLevel.Text
      Catch ex As Exception
        MessageBox.Show("no range fixed")
      End Try

      For h2 = 0 To L - 1
        ysadv = ysrange
      Next

      For h3 = 0 To L - 1
        If ysadv(h3) < LowLevel Then ysadv(h3) = LowLevel
        If ysadv(h3) > HighLevel Then ysadv(h3) = HighLevel
      Next
    End If

    With ChartSpektrum.Series("ChartSpektrumSeries2")
      .Points.Clear()
    End With

    For h4 = 0 To L - 1
      If CheckBox1.Checked = True Then
        ChartSpektrum.Series("ChartSpektrumSeries2").Points.AddXY(xs(h4 + minXIndex), ysadv(h4))
      Else
        ChartSpektrum.Series("ChartSpektrumSeries2").Points.AddXY(xs(h4 + minXIndex), ysrange(h4))
      End If


    Next

  End Sub
#End Region

#Region "Range of spectrum"
  ''' <summary>
  ''' If either box fails to convert, the message appears and minX and maxX keep their previous
  ''' values; BereichSpektrum runs in both cases.
  ''' </summary>
  Public Sub Bereich()


    Try

      minX = Convert.ToDouble(labwavelenght.Text) - Convert.ToDouble(txtSpectralRegion.Text)
      maxX = Convert.ToDouble(labwavelenght.Text) + Convert.ToDouble(txtSpectralRegion.Text)

    Catch ex As Exception
      MessageBox.Show("no range fixed")
    End Try

    BereichSpektrum()

  End Sub

  Public Sub BereichSpektrum()
    Dim k0 As Integer
    Dim Xs1, Xs2 As Double
    Try
      ' Assumes ascending wavelengths. k0 is increased before each read, so xs(0) is never
      ' compared and minXIndex is the first index from 1 with xs at least minX. The maxX search
      ' continues from there. With xs = 6550, 6551, … and a range of 6553 to 6573, minXIndex is 3,
      ' maxXIndex is 23, L is 20, and 21 samples are cut.
      Do While Xs1 < minX
        k0 = k0 + 1
        Xs1 = xs(k0)
        minXIndex = k0
      Loop

      Do While Xs2 < maxX
        k0 = k0 + 1
        Xs2 = xs(k0)
        maxXIndex = k0
      Loop
      L = maxXIndex - minXIndex

      Dim k As Integer
      k = 0
      ReDim xscc(L)
      ReDim ysrange(L)

      For i8 As Integer = minXIndex To maxXIndex
        xscc(k) = xs(i8) : ysrange(k) = ys(i8)   ' Spektrum ausschneiden
        k = k + 1
      Next
    Catch ex As Exception
      ' A maxX beyond the last wavelength makes xs(k0) throw before the ReDim, so xscc and ysrange
      ' keep their previous contents.
      TabControl2.SelectedIndex = 0
    End Try

  End Sub

#End Region

  Private Sub settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settings.Click
    TabControl1.SelectedIndex = 2
  End Sub


#Region "Formload"
  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    System.GC.Collect()

    ' Any exception below ends loading silently, so settings after the failing one are not
    ' applied.
    Try
      Dim u1 As Integer
      ' Formats zero with one decimal in the current culture and takes the second character, which
      ' is the culture's decimal separator ("," for "0,0"). It is passed to the spectrum reader.
      Dezimalzeichen = String.Format("{0:0.0}", 0)(1)

      ' Setting from last run of RevLine
      FileDB = My.Settings.FileDB
      Try
        DBAnzeigenObjekt()
        DBAnzeigenObserver()
        ' retrieve last used object (of last run) 
        If ArrayName(0) <> "0" Then
          cbxSpekObjekt.Text = My.Settings.Objekt
          cbxSpekObserver.Text = My.Settings.SpekObserver    '' Observer
        End If
      Catch
      End Try

      resolution = My.Settings.resolution
      txtPoints.Text = My.Settings.points
      txtVelocityRange.Text = My.Settings.velocityrange
      txtSpectralRegion.Text = My.Settings.txtSpectralregion
      FileT = My.Settings.FileT
      ChkObject.Checked = My.Settings.chkObject
      ChkDate.Checked = My.Settings.chkDate
      ChkTime.Checked = My.Settings.chkTime
      ChkHJD.Checked = My.Settings.chkHJD
      ChkHRV.Checked = My.Settings.chkHRV
      ChkRange.Checked = My.Settings.chkRange
      ChkFileName.Checked = My.Settings.chkFileName


      CheckBox1.Checked = My.Settings.checkbox1
      txtLowLevel.Text = My.Settings.lowlevel
      txtHighLevel.Text = My.Settings.highlevel
      labwavelenght.Text = My.Settings.labwavelenght                                        ' für Chkwavelength die wavelength 
      Chkwavelength.Checked = My.Settings.chkwavelenght

      ChkAdvancedParameter.Checked = My.Settings.chkadvanced

      u1 = TabControl1.SelectedIndex
      TabControl1.SelectedIndex = 1
      TabControl1.SelectedIndex = u1


      ToolStripStatusLabel6.Text = Convert.ToDouble(labwavelenght.Text) - Convert.ToDouble(txtSpectralRegion.Text) & " - " & Convert.ToDouble(labwavelenght.Text) + Convert.ToDouble(txtSpectralRegion.Text)
      ToolStripStatusLabel8.Text = resolution
      ' A stored resolution other than these four values checks none of the radio buttons.
      If resolution = 1 Then
        rbResolution1.Checked = True
      ElseIf resolution = 0.1 Then
        rbResolution01.Checked = True
      ElseIf resolution = 0.01 Then
        rbResolution001.Checked = True
      ElseIf resolution = 0.001 Then
        rbResolution0001.Checked = True
      End If


      ' When an object name was restored, both database lists are loaded again.
      If cbxSpekObjekt.Text = "" Then

      Else
        DBAnzeigenObserver()
        DBAnzeigenObjekt()


      End If
    Catch : End Try
  End Sub
#End Region

End Class
