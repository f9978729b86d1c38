' Loads and plots a spectrum file, and reads the observation date, time and object name from its
' file name. Keeps two Access tables, objects with right ascension and declination and observing
' sites with longitude and latitude, in combo boxes with add, edit and delete. Cross-correlates a
' signal with a template to find a peak radial velocity. All database work shares the connection
' con; cmd and reader serve objects, cmd1 and reader1 serve sites. Each combo box is filled in the
' same order as ArrayName or ArrayOrt, so a selected index also indexes that list.
Imports System.Math
Imports System.IO.Ports
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class RevLine
    Inherits System.Windows.Forms.Form

#Region " Programminformationen "

    Private Sub OpenInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInfo.Click
        MessageBox.Show("HRV-MM 2.1, measurement of heliocentric radial velocities by mirroring method" & vbCrLf & "by ObmeTec" & vbCrLf & "Januar 2014", "Info", MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub

#End Region

#Region " Öffnen der Spektrumdateien "

    ''' <summary>
    ''' Reads only the first chosen file, plots it, then tries to take date, time and object from
    ''' the file name. Both stages swallow their errors, so a failed load or an unparsable name
    ''' leaves the fields unchanged.
    ''' </summary>
    Private Sub OpenSpektrum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenSpectrum.Click
        ' Starts empty so that after a failed load the parsing below indexes -1, throws and is
        ' skipped silently.
        Dim filename() As String = {}
        Try
            GC.Collect()
            Datei.DateienÖffnen(SpekDateien)
            Datei.Text2Öffnen(SpekDateien(0), xs, ys, Dezimalzeichen)
            Dim RechPixel2 As Integer = xs.GetUpperBound(0)

            TabControl1.SelectedIndex = 0
            TabControl2.SelectedIndex = 0

            ' Caps plotted points near 100000 by taking every ReduzFaktor-th point. Example: last
            ' index 250000 gives ReduzFaktor 2 and plots indices 0, 2, …, 200000, so indices above
            ' MaximumPunkte × ReduzFaktor are not drawn. Truncation keeps i × ReduzFaktor within
            ' RechPixel2.
            Dim MaximumPunkte As Integer = RechPixel2
            Dim ReduzFaktor As Integer = 1
            Dim MaxiZeichenPunkte As Integer = 100000
            If RechPixel2 > MaxiZeichenPunkte Then
                MaximumPunkte = MaxiZeichenPunkte
                ReduzFaktor = Truncate(RechPixel2 / MaxiZeichenPunkte)
            End If

            ' Both series are cleared, but only the first is refilled here.
            ChartSpektrum.Series("ChartSpektrumSeries1").Points.Clear()
            ChartSpektrum.Series("ChartSpektrumSeries2").Points.Clear()

            For i As Integer = 0 To MaximumPunkte
                ChartSpektrum.Series("ChartSpektrumSeries1").Points.AddXY(xs(i * ReduzFaktor), ys(i * ReduzFaktor))
            Next

            ' Keeps the part after the last directory separator, the bare file name, for the
            ' status bar and the parsing below.
            filename = SpekDateien(0).Split(IO.Path.DirectorySeparatorChar)
            ToolStripStatusLabel2.Text = filename(filename.Count - 1)
        Catch ex As Exception
            TabControl2.SelectedIndex = 0
        End Try

        Dim DateiName As String
        Dim PositionJ As Integer
        Dim PositionA As Integer
        Dim Position As Integer

        Try
            DateiName = filename(filename.Count - 1)

            ' The date is found at the first "1" or "2", the leading digit of the year. The
            ' earlier of the two positions wins, and -1 means neither occurs.
            PositionJ = DateiName.IndexOf("1")
            PositionA = DateiName.IndexOf("2")
            If PositionJ = -1 Then
                Position = PositionA
            Else
                If PositionA = -1 Then
                    Position = PositionJ
                Else
                    If PositionJ < PositionA Then
                        Position = PositionJ
                    ElseIf PositionJ > PositionA Then
                        Position = PositionA
                    Else
                        Position = -1
                    End If
                End If
            End If

            ' Position > 0 also requires at least one character of object name before the date.
            If DateiName.Length > Position + 19 And Position > 0 Then

                ' Expects YYYY?MM?DD?hh?mm?ss with any single separator character. Example:
                ' "Vega2014-01-15_21-30-45.fit" gives Position 4, year 2014, month 01, day 15 and
                ' 21:30:45. The length test above keeps all six Substring calls in range, which
                ' matters because And evaluates every one of them.
                If IsNumeric(DateiName.Substring(Position, 4)) And IsNumeric(DateiName.Substring(Position + 5, 2)) And IsNumeric(DateiName.Substring(Position + 8, 2)) And IsNumeric(DateiName.Substring(Position + 11, 2)) And IsNumeric(DateiName.Substring(Position + 14, 2)) And IsNumeric(DateiName.Substring(Position + 17, 2)) Then
                    Jahr = DateiName.Substring(Position, 4)
                    Monat = DateiName.Substring(Position + 5, 2)
                    Tage = DateiName.Substring(Position + 8, 2)
                    Stunde = DateiName.Substring(Position + 11, 2)
                    Minute = DateiName.Substring(Position + 14, 2)
                    Sekunde = DateiName.Substring(Position + 17, 2)
                    ' An impossible date, such as month 13, makes CDate throw, and the outer Catch
                    ' swallows it.
                    EingabeSpekDatum.Value = CDate(Jahr & "/" & Monat & "/" & Tage)
                    EingabeSpekZeit.Value = CDate(Jahr & "/" & Monat & "/" & Tage & "," & Stunde & ":" & Minute & ":" & Sekunde)
                End If
            End If

            ' Builds two candidate names. The first is six characters split 3+3 with a space, so
            ' "NGC7000…" gives "NGC 700". The second is everything before the date, such as
            ' "Vega". A Position of -1, or a name shorter than six characters, makes Substring
            ' throw, and no object is preselected.
            Dim str As String = DateiName.Substring(0, 3) & " " & DateiName.Substring(3, 3)
            Dim str2 As String = DateiName.Substring(0, Position)
            ' When several entries match, the last one decides the combo box text.
            For i As Integer = 0 To ArrayName.Count - 1
                If str = ArrayName(i) Then
                    cbxSpekObjekt.Text = str
                ElseIf str2 = ArrayName(i) Then
                    cbxSpekObjekt.Text = str2
                End If
            Next
        Catch
        End Try
    End Sub
#End Region

#Region " Datenbank "

    ''' <summary>
    ''' Reloads the Objekt table into the object combo box from FileDB through the Jet 4.0 provider.
    ''' Any failure, including a missing file, closes the connection and shows the message.
    ''' </summary>
    Private Sub DBAnzeigenObjekt()
        Try
            con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & FileDB
            cmd.Connection = con
            con.Open()
            cmd.Parameters.Clear()
            cmd.CommandText = "select * from Objekt order by Name"
            DBAusgabeObjekt()
            con.Close()
            ' This restores the previous selection by index, so after an insert or delete it can
            ' land on a different name. An index outside a shorter or empty list is skipped.
            If SpekObjekt < ArrayName.Count Then cbxSpekObjekt.Text = ArrayName(SpekObjekt)
        Catch ex As Exception
            con.Close()
            MessageBox.Show("database not found")
        End Try
    End Sub

    ''' <summary>
    ''' Expects con open and cmd.CommandText set by the caller. Clears the items and ArrayName and
    ''' refills both row by row, so the two stay parallel.
    ''' </summary>
    Private Sub DBAusgabeObjekt()
        reader = cmd.ExecuteReader()
        cbxSpekObjekt.Items.Clear()
        ArrayName.Clear()
        Do While reader.Read
            cbxSpekObjekt.Items.Add(reader.Item("Name"))
            ArrayName.Add(reader.Item("Name"))
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Reloads the site list like DBAnzeigenObjekt but does not check bounds. If SpekObserver is
    ''' beyond the new list, the index throws and is caught with no message.
    ''' </summary>
    Private Sub DBAnzeigenObserver()
        Try
            con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & FileDB
            cmd1.Connection = con
            con.Open()
            cmd1.Parameters.Clear()
            cmd1.CommandText = "select * from Beobachtungsort order by Ort"
            DBAusgabeObserver()
            con.Close()
            cbxSpekObserver.Text = ArrayOrt(SpekObserver)
        Catch ex As Exception
            con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Works like DBAusgabeObjekt: it needs con open and cmd1 prepared, and keeps ArrayOrt parallel
    ''' to the combo box items.
    ''' </summary>
    Private Sub DBAusgabeObserver()
        reader1 = cmd1.ExecuteReader()
        cbxSpekObserver.Items.Clear()
        ArrayOrt.Clear()
        Do While reader1.Read
            cbxSpekObserver.Items.Add(reader1.Item("Ort"))
            ArrayOrt.Add(reader1.Item("Ort"))
        Loop
        reader1.Close()
    End Sub

    ''' <summary>
    ''' FileDB is assigned here and nowhere else in this code. On OK both lists are reloaded, each
    ''' opening and closing con on its own.
    ''' </summary>
    Public Sub DBcmdOpenDatenbank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenSpekDaten.Click
        Dim dlg As OpenFileDialog
        dlg = New OpenFileDialog
        dlg.InitialDirectory = "C:\Eigene Dateien"
        dlg.Filter = "Datenbank (*.mdb)|*.mdb"
        dlg.Title = "Datei zum Öffnen auswählen"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileDB = dlg.FileName
            DBAnzeigenObjekt()
            DBAnzeigenObserver()
        Else
            MessageBox.Show("Abbruch")
        End If
    End Sub

#End Region

#Region " Eigenschaften Objekt anzeigen "

    ''' <summary>
    ''' Looks up the selected object by name and fills the hours, minutes and seconds of right
    ''' ascension and the degrees, minutes and seconds of declination. With no selection, index -1
    ''' throws; with no matching row, the first field access throws; both show the message.
    ''' SpekObjekt is stored before the fields are read.
    ''' </summary>
    Private Sub DBcbxObject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSpekObjekt.SelectedIndexChanged
        Try
            cmd.Parameters.Clear()
            ' OleDb binds each ? by its position, not by the parameter name.
            cmd.Parameters.AddWithValue("Name", ArrayName(cbxSpekObjekt.SelectedIndex))
            cmd.CommandText = "select * from Objekt where Name = ?"
            con.Open()
            reader = cmd.ExecuteReader
            reader.Read()
            SpekObjekt = cbxSpekObjekt.SelectedIndex
            txtSpekRekStunde.Text = reader("Rekh")
            txtSpekRekMinute.Text = reader("Rekm")
            txtSpekRekSekunde.Text = reader("Reks")
            txtSpekDekGrad.Text = reader("Dekg")
            txtSpekDekMinute.Text = reader("Dekm")
            txtSpekDekSekunde.Text = reader("Deks")
            reader.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Sits outside the Try, so the connection is closed after a failure too.
        con.Close()
    End Sub

    ''' <summary>
    ''' Does the same lookup for sites, filling longitude and latitude and storing the index in
    ''' SpekObserver.
    ''' </summary>
    Private Sub cbxObserver_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSpekObserver.SelectedIndexChanged
        Try
            cmd1.Parameters.Clear()
            cmd1.Parameters.AddWithValue("Ort", ArrayOrt(cbxSpekObserver.SelectedIndex))
            cmd1.CommandText = "select * from Beobachtungsort where Ort = ?"
            con.Open()
            reader1 = cmd1.ExecuteReader
            reader1.Read()
            SpekObserver = cbxSpekObserver.SelectedIndex
            txtSpekLongGrad.Text = reader1("Longg")
            txtSpekLongMinute.Text = reader1("Longm")
            txtSpekLongSekunde.Text = reader1("Longs")
            txtSpekLatGrad.Text = reader1("Latg")
            txtSpekLatMinute.Text = reader1("Latm")
            txtSpekLatSekunde.Text = reader1("Lats")
            reader1.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        con.Close()
    End Sub

#End Region

#Region " Neues Objekt "

    ''' <summary>
    ''' Inserts the typed object name with the coordinates from the text boxes, then reloads the
    ''' list. A failed insert only shows the message.
    ''' </summary>
    Private Sub DBcmdNewObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekAddObject.Click
        Try
            con.Open()
            cmd.CommandText = "insert into Objekt " & _
                "(Name, Rekh, Rekm, Reks, Dekg, Dekm, Deks)" & _
                " values (?, ?, ?, ?, ?, ?, ?)"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("Name", cbxSpekObjekt.Text)
            ' Val reads the leading number with "." as the decimal sign in any culture and gives 0
            ' when there is none. So "12,5" is stored as 12 and an empty box as 0.
            cmd.Parameters.AddWithValue("Rekh", Val(txtSpekRekStunde.Text))
            cmd.Parameters.AddWithValue("Rekm", Val(txtSpekRekMinute.Text))
            cmd.Parameters.AddWithValue("Reks", Val(txtSpekRekSekunde.Text))
            cmd.Parameters.AddWithValue("Dekg", Val(txtSpekDekGrad.Text))
            cmd.Parameters.AddWithValue("Dekm", Val(txtSpekDekMinute.Text))
            cmd.Parameters.AddWithValue("Deks", Val(txtSpekDekSekunde.Text))
            Dim Betroffen As Integer = cmd.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Ein Datensatz eingefügt")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        con.Close()

        DBAnzeigenObjekt()
    End Sub

#End Region

#Region " Objekt editieren "

    ''' <summary>
    ''' Rewrites the coordinates of every row whose Name equals the combo box text; the name itself
    ''' cannot change here. If no row matches, ExecuteNonQuery returns 0 and no message appears.
    ''' </summary>
    Private Sub DBcmdEditObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekEditObject.Click
        Try
            con.Open()
            cmd.CommandText = "update Objekt set " & _
                "Rekh =  ?, Rekm =  ?, Reks =  ?, Dekg =  ?, Dekm =  ?, Deks =  ?" & _
                "  where Name = ?"
            cmd.Parameters.Clear()
            ' Parameters must follow the order of the ? marks: the six coordinates first, then
            ' Name for the where clause.
            cmd.Parameters.AddWithValue("Rekh", Val(txtSpekRekStunde.Text))
            cmd.Parameters.AddWithValue("Rekm", Val(txtSpekRekMinute.Text))
            cmd.Parameters.AddWithValue("Reks", Val(txtSpekRekSekunde.Text))
            cmd.Parameters.AddWithValue("Dekg", Val(txtSpekDekGrad.Text))
            cmd.Parameters.AddWithValue("Dekm", Val(txtSpekDekMinute.Text))
            cmd.Parameters.AddWithValue("Deks", Val(txtSpekDekSekunde.Text))
            cmd.Parameters.AddWithValue("Name", cbxSpekObjekt.Text)
            Dim Betroffen As Integer = cmd.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Datensatz geändert")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            MessageBox.Show("Bitte einen Datensatz auswählen")
        End Try
        con.Close()
        DBAnzeigenObjekt()
    End Sub

#End Region

#Region " Objekt löschen "

    ''' <summary>
    ''' Answering No leaves the database untouched. Otherwise every row with the typed name is
    ''' deleted, the list is reloaded, and the stored index is applied to the shorter list.
    ''' </summary>
    Private Sub DBcmdDeleteObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekDeleteObject.Click
        If MessageBox.Show("Wollen Sie den ausgewählten Datensatz wirklich löschen?", "Löschen", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub

        Try
            con.Open()
            cmd.CommandText = "delete from Objekt where Name = ?"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("Name", cbxSpekObjekt.Text)
            Dim Betroffen As Integer = cmd.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Datensatz gelöscht")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        con.Close()

        DBAnzeigenObjekt()
    End Sub

#End Region

#Region " Neuer Observer "

    ''' <summary>
    ''' Inserts a site from the typed name and the longitude and latitude boxes, then reloads the
    ''' site list.
    ''' </summary>
    Private Sub DBcmdNewObserver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekAddObserver.Click
        Try
            con.Open()
            cmd1.CommandText = "insert into Beobachtungsort " & _
                "(Ort, Longg, Longm, Longs, Latg, Latm, Lats)" & _
                " values (?, ?, ?, ?, ?, ?, ?)"
            cmd1.Parameters.Clear()
            cmd1.Parameters.AddWithValue("Ort", cbxSpekObserver.Text)
            cmd1.Parameters.AddWithValue("Longg", Val(txtSpekLongGrad.Text))
            cmd1.Parameters.AddWithValue("Longm", Val(txtSpekLongMinute.Text))
            cmd1.Parameters.AddWithValue("Longs", Val(txtSpekLongSekunde.Text))
            cmd1.Parameters.AddWithValue("Latg", Val(txtSpekLatGrad.Text))
            cmd1.Parameters.AddWithValue("Latm", Val(txtSpekLatMinute.Text))
            cmd1.Parameters.AddWithValue("Lats", Val(txtSpekLatSekunde.Text))
            Dim Betroffen As Integer = cmd1.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Ein Datensatz eingefügt")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        con.Close()
        DBAnzeigenObserver()
    End Sub

#End Region

#Region " Observer editieren "

    ''' <summary>
    ''' Updates the site whose Ort equals the combo box text. The Ort parameter is added last to
    ''' match its ? in the where clause.
    ''' </summary>
    Private Sub DBcmdEditObserver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekEditObserer.Click
        Try
            con.Open()
            cmd1.CommandText = "update Beobachtungsort set " & _
                "Longg =  ?, Longm =  ?, Longs =  ?, Latg =  ?, Latm =  ?, Lats =  ?" & _
                "  where Ort = ?"
            cmd1.Parameters.Clear()
            cmd1.Parameters.AddWithValue("Longg", Val(txtSpekLongGrad.Text))
            cmd1.Parameters.AddWithValue("Longm", Val(txtSpekLongMinute.Text))
            cmd1.Parameters.AddWithValue("Longs", Val(txtSpekLongSekunde.Text))
            cmd1.Parameters.AddWithValue("Latg", Val(txtSpekLatGrad.Text))
            cmd1.Parameters.AddWithValue("Latm", Val(txtSpekLatMinute.Text))
            cmd1.Parameters.AddWithValue("Lats", Val(txtSpekLatSekunde.Text))
            cmd1.Parameters.AddWithValue("Ort", cbxSpekObserver.Text)
            Dim Betroffen As Integer = cmd1.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Datensatz geändert")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            MessageBox.Show("Bitte einen Datensatz auswählen")
        End Try
        con.Close()
        DBAnzeigenObserver()
    End Sub

#End Region

#Region " Observer löschen "

    ''' <summary>
    ''' After confirmation, deletes every site with the typed name and reloads the list.
    ''' </summary>
    Private Sub DBcmdDeleteObserver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpekDeleteObserver.Click
        If MessageBox.Show("Wollen Sie den ausgewählten Datensatz wirklich löschen?", "Löschen", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub

        Try
            con.Open()
            cmd1.CommandText = "delete from Beobachtungsort where Ort = ?"
            cmd1.Parameters.Clear()
            cmd1.Parameters.AddWithValue("Ort", cbxSpekObserver.Text)
            Dim Betroffen As Integer = cmd1.ExecuteNonQuery()
            If Betroffen > 0 Then
                MessageBox.Show("Datensatz gelöscht")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        con.Close()
        DBAnzeigenObserver()
    End Sub

#End Region

#Region " Kreuzkorrelation "

    ''' <summary>
    ''' Sets the velocity step from the checked radio button. With none checked, resolution keeps
    ''' its previous value.
    ''' </summary>
    Private Sub Auflösung()
        If rbResolution1.Checked = True Then
            resolution = 1.0
        ElseIf rbResolution01.Checked = True Then
            resolution = 0.1
        ElseIf rbResolution001.Checked = True Then
            resolution = 0.01
        ElseIf rbResolution0001.Checked = True Then
            resolution = 0.001
        End If
    End Sub


    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        TabControl1.SelectedIndex = 1
    End Sub


    ''' <summary>
    ''' Correlates Signal with Template at shifts of up to ±ToleranzPixel grid steps and converts
    ''' each shift to a velocity. It then interpolates the correlation curve at the chosen
    ''' resolution and returns the velocity of its highest point. Row 0 of each array holds x values
    ''' and row 1 holds y values. The resolution parameter hides the form field. flag is only ever
    ''' cleared here, so callers must set it True first.
    ''' </summary>
    Public Sub CrossCorrelation(ByVal Signal(,) As Double, ByVal Template(,) As Double, ByVal range As Double, ByVal proPixel As Integer, ByVal resolution As Double, ByVal stützstelle() As Double, ByRef RVmax As Double, ByRef RV() As Double, ByRef cc() As Double, ByRef flag As Boolean)
        Dim Maxcc As Double
        Dim PositionPeak As Integer
        Dim y2() As Double
        Dim n1 As Integer = Signal.GetUpperBound(1)
        Dim n2 As Integer = Template.GetUpperBound(1)
        Dim n3 As Integer = stützstelle.GetUpperBound(0)
        ' This local xs hides the form's xs used for plotting. yscc and ytcc are form-level arrays
        ' filled in place, so they must already hold at least n1+1 and n2+1 elements.
        Dim xs(n1) As Double
        Dim xt(n2) As Double
        For i = 0 To n1
            xs(i) = Signal(0, i)
            yscc(i) = Signal(1, i)
        Next
        For i = 0 To n2
            xt(i) = Template(0, i)
            ytcc(i) = Template(1, i)
        Next


        ' The signal's x span divided by the form field points gives the x step that one grid
        ' shift stands for.
        Dim dx As Double = (xs(xs.GetUpperBound(0)) - xs(0)) / points
        ' Sets the largest shift in grid steps; CInt rounds, so range 0.5 with proPixel 40 gives
        ' 20.
        Dim ToleranzPixel As Integer = CInt(range * proPixel)


        ' When checked, both resampled spectra are clipped to LowLevel..HighLevel. If the boxes
        ' don't convert, the message appears and the previous levels apply.
        If CheckBox1.Checked = True Then
            Try
                LowLevel = txtLowLevel.Text
                HighLevel = txtHighLevel.Text
            Catch ex As Exception
                MessageBox.Show("no range fixed")
            End Try
        End If

        Dim splinecc As Double() = New Double(n3) {}
        Dim splinetcc As Double() = New Double(n3) {}
        ' splinecc, with one value per point of stützstelle, is read afterwards as the signal on
        ' that common grid.
        Mat.cspline(xs, yscc, stützstelle, splinex, splinecc)
        If CheckBox1.Checked = True Then
            For i = 0 To n3
                If splinecc(i) < LowLevel Then splinecc(i) = LowLevel
                If splinecc(i) > HighLevel Then splinecc(i) = HighLevel
            Next
        End If
        Mat.cspline(xt, ytcc, stützstelle, splinex, splinetcc)
        If CheckBox1.Checked = True Then
            For i = 0 To n3
                If splinetcc(i) < LowLevel Then splinetcc(i) = LowLevel
                If splinetcc(i) > HighLevel Then splinetcc(i) = HighLevel
            Next
        End If
        ' There are 2T+1 lags, and each window has MessPixel+1 points, so the window plus the
        ' largest lag ends at n3. Example: n3 = 1000 and T = 20 give 41 lags and windows of 961
        ' points.
        Dim StuetzPixel As Integer = 2 * ToleranzPixel
        Dim MessPixel As Integer = n3 - StuetzPixel
        Dim abszs() As Double = New Double(MessPixel) {}
        Dim abstcc() As Double = New Double(MessPixel) {}
        Dim yrefcc() As Double = New Double(StuetzPixel) {}
        ReDim y2(StuetzPixel)
        Dim mittley2() As Double = New Double(StuetzPixel) {}
        Dim xbez() As Double = New Double(MessPixel) {}
        Dim y12() As Double = New Double(MessPixel) {}

        ' The template window stays centred at T..T+MessPixel, so lag i = T compares the aligned
        ' spectra.
        For i As Integer = ToleranzPixel To ToleranzPixel + MessPixel
            abszs(i - ToleranzPixel) = splinetcc(i)
        Next i
        ' The mean and Euclidean norm of the mean-removed template window form the template half
        ' of the denominator.
        Dim mittleresSpektrumcc As Double = Mat.Mittelwert(abszs)
        Dim betragSigcc As Double
        For i As Integer = 0 To MessPixel
            xbez(i) = abszs(i) - mittleresSpektrumcc
            y12(i) = xbez(i) ^ 2
        Next
        betragSigcc = Math.Sqrt(Mat.Summe(y12))

        ' Takes the signal window mean for each lag, so offsets are removed before correlating.
        For i As Integer = 0 To StuetzPixel
            For j As Integer = 0 To MessPixel
                abstcc(j) = splinecc(j + i)
            Next j
            mittley2(i) = Mat.Mittelwert(abstcc)
        Next
        ReDim cc(StuetzPixel)
        ReDim RV(StuetzPixel)
        ' Computes a Pearson correlation for each lag: the sum of products of mean-removed values
        ' over the product of both norms, so cc lies in -1..1. yrefcc and y2 start at zero because
        ' they are newly allocated. A flat signal window gives a zero denominator, and Double
        ' division then yields NaN or infinity instead of throwing.
        For i As Integer = 0 To StuetzPixel
            For j As Integer = 0 To MessPixel
                'kreuzkorrelation
                yrefcc(i) = yrefcc(i) + (abszs(j) - mittleresSpektrumcc) * (splinecc(j + i) - mittley2(i))
                y2(i) = y2(i) + (splinecc(j + i) - mittley2(i)) ^ 2
            Next j
            y2(i) = Math.Sqrt(y2(i))
            cc(i) = yrefcc(i) / (betragSigcc * y2(i))
        Next
        ' Converts a lag into a velocity as (i − T) × dx × Lichtgeschwindigkeit, so RV(T) = 0 and
        ' the axis is symmetric. Example: T = 20 with dx × Lichtgeschwindigkeit = 0.5 spans -10 to
        ' +10.
        For i As Integer = 0 To StuetzPixel
            RV(i) = ((i - ToleranzPixel) * dx) * Lichtgeschwindigkeit
        Next


        Dim x1() As Double
        ReDim x1(StuetzPixel)
        ' Adds the upper end so the axis starts at 0; in the example, x1 runs from 0 to 20.
        For i As Integer = 0 To StuetzPixel
            x1(i) = RV(i) + RV(StuetzPixel)
        Next
        ' Counts the fine steps across the velocity span: span 20 at resolution 0.1 gives 200, so
        ' RVcc holds 201 abscissae starting at x1(0).
        Dim points1 As Integer = Truncate((RV(RV.GetUpperBound(0)) - RV(0)) / resolution)
        Dim RVcc() As Double
        ReDim RVcc(points1)
        For i As Integer = 0 To points1
            RVcc(i) = x1(0) + i * resolution
        Next
        ' Afterwards splinex is used as the fine velocity axis and spliney as the interpolated
        ' correlation.
        Mat.cspline(x1, cc, RVcc, splinex, spliney)
        ' Half of the last abscissa of x1 is subtracted to centre the axis on zero again after the
        ' shift made at x1.
        Dim Verschiebung As Double = x1(StuetzPixel) / 2
        For i As Integer = 0 To points1
            splinex(i) = splinex(i) - Verschiebung
        Next
        ' Maxcc and PositionPeak start at 0, so only positive values can move the peak, and the
        ' first of equal maxima is kept. If no value is positive, the first point is returned.
        For i As Integer = 0 To points1
            If spliney(i) > Maxcc Then
                Maxcc = spliney(i)
                PositionPeak = i
            End If
        Next
        ' Clears flag when the peak lies in the outer 15 % at either end. For points1 = 200 that
        ' means an index below 30 or above 170.
        If PositionPeak < points1 * 15 / 100.0 Or PositionPeak > points1 * 85 / 100.0 Then flag = False
        RVmax = splinex(PositionPeak)
        ' Rounds to as many decimals as the step has. 1.0/10, 1.0/100 and 1.0/1000 equal the
        ' literals set in Auflösung exactly; any other step leaves RVmax unrounded. Math.Round
        ' rounds halves to even.
        If resolution = 1 Then
            RVmax = Math.Round(RVmax, 0)
        ElseIf resolution = 1.0 / 10 Then
            RVmax = Math.Round(RVmax, 1)
        ElseIf resolution = 1.0 / 100 Then
            RVmax = Math.Round(RVmax, 2)
        ElseIf resolution = 1.0 / 1000 Then
            RVmax = Math.Round(RVmax, 3)
        End If
    End Sub

#End Region

End Class
