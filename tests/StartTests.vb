Imports HRV_MM_1._2

''' <summary>
''' Checks the start-up state, the saving of settings on close, and the simple buttons of the
''' window.
''' </summary>
Public Class StartTests

    <Fact>
    Sub Start_stellt_die_gespeicherten_Einstellungen_wieder_her()
        Dim s As HRV_MM_1._2.My.MySettings = HRV_MM_1._2.My.MySettings.Default
        ' The settings are set before Fenster because Form1_Load reads them when the window opens.
        s.points = 12 : s.velocityrange = 20 : s.txtSpectralregion = "40" : s.resolution = 0.01
        s.checkbox1 = True : s.lowlevel = 0.25 : s.highlevel = 0.75 : s.labwavelenght = 4861.5
        s.chkObject = True : s.chkHJD = False : s.chkFileName = True
        s.Objekt = "Vega" : s.SpekObserver = "Berlin"
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Assert.Empty(Meldungen)
            ' CStr formats the decimals in the current culture, the way the form is expected to
            ' show them.
            Assert.Equal({"12", "20", "40", CStr(0.25), CStr(0.75), CStr(4861.5)}, {f.txtPoints.Text, f.txtVelocityRange.Text, f.txtSpectralRegion.Text, f.txtLowLevel.Text, f.txtHighLevel.Text, f.labwavelenght.Text})
            ' A saved resolution of 0.01 must select the matching radio button.
            Assert.True(f.rbResolution001.Checked)
            Assert.True(f.CheckBox1.Checked AndAlso f.txtLowLevel.Enabled)
            Assert.True(f.ChkObject.Checked AndAlso f.ChkFileName.Checked AndAlso Not f.ChkHJD.Checked)
            ' The objects are expected alphabetically, although the database rows were inserted
            ' with Vega first.
            Assert.Equal({"Alf Ori", "Vega"}, f.cbxSpekObjekt.Items.Cast(Of String)())
            Assert.Equal("Vega", f.cbxSpekObjekt.Text)
            ' The value 18 comes from Vega's row in the database, shown because Vega is the saved
            ' object.
            Assert.Equal("18", f.txtSpekRekStunde.Text)
            Assert.Equal("Berlin", f.cbxSpekObserver.Text)
            ' The status bar shows λ ± region: 4861.5 ± 40 gives 4821.5 - 4901.5.
            Assert.Equal((4861.5 - 40) & " - " & (4861.5 + 40), f.ToolStripStatusLabel6.Text)
            Assert.Equal({"Spectrum", "Parameters", "Settings"}, f.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
            Assert.Equal({"Spectrum", "Correlated lines", "Function of CC", "Results"}, f.TabControl2.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Schliessen_speichert_die_Einstellungen()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        f.txtPoints.Text = "9"
        f.txtVelocityRange.Text = "17"
        f.labwavelenght.Text = CStr(5875.5)
        f.ChkDate.Checked = True
        ' Index 1 is "Vega", because the object list is sorted.
        f.cbxSpekObjekt.SelectedIndex = 1
        ' An empty number field keeps the value saved before.
        HRV_MM_1._2.My.MySettings.Default.highlevel = 0.75
        f.txtHighLevel.Text = ""
        ' Closing the window is itself under test, so there is no Try block here.
        Schliessen(f)

        Dim s As HRV_MM_1._2.My.MySettings = HRV_MM_1._2.My.MySettings.Default
        ' The in-memory settings are overwritten before Reload, so the asserts can only pass if
        ' Close wrote the values to storage.
        s.points = 0 : s.velocityrange = 0 : s.labwavelenght = 0 : s.chkDate = False : s.Objekt = "" : s.highlevel = 0
        s.Reload()
        Assert.Equal({9.0, 17.0, 5875.5, 0.75}, {s.points, s.velocityrange, s.labwavelenght, s.highlevel})
        Assert.True(s.chkDate)
        Assert.Equal("Vega", s.Objekt)
    End Sub

    <Fact>
    Sub Info_zeigt_die_Programminformation()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Klick(f.cmdInfo)
            Assert.Contains("measurement of heliocentric radial velocities", Assert.Single(Meldungen))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Parameter_und_Settings_waehlen_ihre_Seite()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            Klick(f.cmdSettings)
            Assert.Equal(1, f.TabControl1.SelectedIndex)
            ' cmdSettings is expected to select the Parameters page (index 1) and settings the
            ' Settings page (index 2).
            Klick(f.settings)
            Assert.Equal(2, f.TabControl1.SelectedIndex)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub CheckBox1_schaltet_die_Pegelfelder()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            f.TabControl1.SelectedIndex = 1
            f.CheckBox1.Checked = True
            Assert.True(f.txtLowLevel.Enabled AndAlso f.txtHighLevel.Enabled)
            f.CheckBox1.Checked = False
            ' Unchecking must disable both level fields again.
            Assert.False(f.txtLowLevel.Enabled OrElse f.txtHighLevel.Enabled)
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
