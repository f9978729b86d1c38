Imports System.IO
Imports HRV_MM_1._2

Public Class DateiTests

    Private Shared Function Werte(f As RevLine) As Object()
        Return {f.cbxSpekObjekt.Text, f.cbxSpekObserver.Text, f.txtSpectralRegion.Text, f.CheckBox1.Checked, f.txtHighLevel.Text, f.txtLowLevel.Text,
                f.txtVelocityRange.Text, f.txtPoints.Text, f.rbResolution1.Checked, f.rbResolution01.Checked, f.rbResolution001.Checked, f.rbResolution0001.Checked,
                f.resolution, f.ChkObject.Checked, f.ChkDate.Checked, f.ChkTime.Checked, f.ChkHJD.Checked, f.ChkHRV.Checked, f.Chkwavelength.Checked,
                f.ChkAdvancedParameter.Checked, f.ChkRange.Checked, f.ChkFileName.Checked, Feld(f, "FileT"), f.labwavelenght.Text}
    End Function

    Private Shared Sub Setze(f As RevLine, Objekt As String, Ort As String, Zahl As Integer, Ja As Boolean, Aufloesung As RadioButton)
        f.cbxSpekObjekt.Text = Objekt : f.cbxSpekObserver.Text = Ort
        f.txtSpectralRegion.Text = CStr(Zahl) : f.txtHighLevel.Text = CStr(Zahl + 1) : f.txtLowLevel.Text = CStr(Zahl + 2)
        f.txtVelocityRange.Text = CStr(Zahl + 3) : f.txtPoints.Text = CStr(Zahl + 4) : f.labwavelenght.Text = CStr(4000 + Zahl)
        f.CheckBox1.Checked = Ja
        Aufloesung.Checked = True
        f.resolution = Zahl / 1000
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

            Setze(f, "Alf Ori", "Sonneberg", 50, False, f.rbResolution1)
            Antworte(Datei)
            Klick(f.cmdOpenProject)
            Assert.Equal(Gespeichert, Werte(f))
            Assert.Equal((4007 - 7) & " - " & (4007 + 7), f.ToolStripStatusLabel6.Text)
            Assert.Equal(CStr(0.007), f.ToolStripStatusLabel8.Text)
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
            Assert.Equal(Zeilen, f.txtResults.Lines.Where(Function(z) z <> ""))
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
