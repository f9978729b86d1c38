Imports System.IO
Imports HRV_MM_1._2

Public Class DateiTests

    ''' <summary>A file that can't be made, not even by root.</summary>
    Private Const NichtBeschreibbar As String = "/proc/hrvmm"

    ''' <summary>
    ''' Reads the 24 values that the project file holds, in a fixed order, so two snapshots can be
    ''' compared with one Assert.Equal. The four resolution buttons and the resolution field are
    ''' read separately, so a restored button and a restored number are both checked.
    ''' </summary>
    Private Shared Function Werte(f As RevLine) As Object()
        Return {f.cbxSpekObjekt.Text, f.cbxSpekObserver.Text, f.txtSpectralRegion.Text, f.CheckBox1.Checked, f.txtHighLevel.Text, f.txtLowLevel.Text,
                f.txtVelocityRange.Text, f.txtPoints.Text, f.rbResolution1.Checked, f.rbResolution01.Checked, f.rbResolution001.Checked, f.rbResolution0001.Checked,
                f.resolution, f.ChkObject.Checked, f.ChkDate.Checked, f.ChkTime.Checked, f.ChkHJD.Checked, f.ChkHRV.Checked, f.Chkwavelength.Checked,
                f.ChkAdvancedParameter.Checked, f.ChkRange.Checked, f.ChkFileName.Checked, Feld(f, "FileT"), f.labwavelenght.Text}
    End Function

    ''' <summary>
    ''' Fills every field from Zahl so that no two values are alike. Zahl 7 gives 7, 8, 9, 10 and 11
    ''' in the text fields, wavelength 4007 and resolution 0.007.
    ''' </summary>
    Private Shared Sub Setze(f As RevLine, Objekt As String, Ort As String, Zahl As Integer, Ja As Boolean, Aufloesung As RadioButton)
        f.cbxSpekObjekt.Text = Objekt : f.cbxSpekObserver.Text = Ort
        f.txtSpectralRegion.Text = CStr(Zahl) : f.txtHighLevel.Text = CStr(Zahl + 1) : f.txtLowLevel.Text = CStr(Zahl + 2)
        f.txtVelocityRange.Text = CStr(Zahl + 3) : f.txtPoints.Text = CStr(Zahl + 4) : f.labwavelenght.Text = CStr(4000 + Zahl)
        f.CheckBox1.Checked = Ja
        Aufloesung.Checked = True
        f.resolution = Zahl / 1000
        ' Ja is passed ByVal, so flipping it only alternates the boxes here. With Ja True,
        ' ChkObject, ChkTime, ChkHRV, ChkAdvancedParameter and ChkFileName end up checked and the
        ' other four unchecked.
        For Each k As CheckBox In {f.ChkObject, f.ChkDate, f.ChkTime, f.ChkHJD, f.ChkHRV, f.Chkwavelength, f.ChkAdvancedParameter, f.ChkRange, f.ChkFileName}
            k.Checked = Ja
            Ja = Not Ja
        Next
    End Sub

    <Fact>
    Sub Projekt_speichern_und_oeffnen_bringt_alle_24_Werte_zurueck()
        Dim Datei As String = Path.Combine(Ordner(), "p.mmp")
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Setze(f, "Vega", "Berlin", 7, True, f.rbResolution01)
            Dim Gespeichert As Object() = Werte(f)
            Antworte(Datei)
            Klick(f.cmdSaveProject)
            Assert.Equal(24, File.ReadAllLines(Datei).Length)

            ' Every value now differs from the saved set, so any field that opening the project
            ' fails to restore makes the next comparison fail.
            Setze(f, "Alf Ori", "Sonneberg", 50, False, f.rbResolution1)
            Antworte(Datei)
            Klick(f.cmdOpenProject)
            Assert.Equal(Gespeichert, Werte(f))
            ' With Zahl 7 the wavelength is 4007, so the label must read 4000 - 4014.
            Assert.Equal((4007 - 7) & " - " & (4007 + 7), f.ToolStripStatusLabel6.Text)
            ' CStr writes the expected 0.007 with the current culture's decimal separator.
            Assert.Equal(CStr(0.007), f.ToolStripStatusLabel8.Text)

            ' Cancel leaves the fields as they are; a file that can't be written is reported.
            Setze(f, "Alf Ori", "Sonneberg", 50, False, f.rbResolution1)
            Dim Geaendert As Object() = Werte(f)
            Antworte()
            Klick(f.cmdOpenProject)
            Assert.Equal(Geaendert, Werte(f))
            ' Assert.Single also requires that the save and the open above added no message.
            Assert.Equal("Abbruch", Assert.Single(Meldungen))
            Antworte(NichtBeschreibbar & ".mmp")
            Klick(f.cmdSaveProject)
            ' The expected text comes from the same failed FileStream, so the check holds whatever
            ' wording or language the runtime uses for this error.
            Assert.Equal(Assert.ThrowsAny(Of Exception)(Function() New FileStream(NichtBeschreibbar & ".mmp", FileMode.Create)).Message, Meldungen.Last())
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Ergebnisse_speichern_und_oeffnen_zeigt_dieselben_Zeilen()
        Dim Datei As String = Path.Combine(Ordner(), "r.txt")
        Dim Zeilen As String() = {"Alf Ori; 2456673.40077; 17; ", "Vega; 2456853.61983; -1; "}
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' Filled as calculation and Sort fill it.
            For Each z As String In Zeilen
                f.txtResults.AppendText(z & vbNewLine)
            Next
            Antworte(Datei)
            Klick(f.cmdSaveResults)
            f.txtResults.Clear()
            Antworte(Datei)
            Klick(f.cmdOpenResults)
            Assert.Equal(3, f.TabControl2.SelectedIndex)
            ' Each line was written with a line break after it, so the empty last line is dropped
            ' before the comparison.
            Assert.Equal(Zeilen, f.txtResults.Lines.Where(Function(z) z <> ""))

            ' Cancel keeps the results shown; a file that can't be written is reported.
            f.txtResults.Text = "Vega; 2456853.61983; -2; "
            Antworte()
            Klick(f.cmdOpenResults)
            Assert.Equal("Vega; 2456853.61983; -2; ", f.txtResults.Text)
            Antworte(NichtBeschreibbar & ".txt")
            Klick(f.cmdSaveResults)
            Assert.Equal(Assert.ThrowsAny(Of Exception)(Function() New FileStream(NichtBeschreibbar & ".txt", FileMode.Create)).Message, Meldungen.Last())
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
