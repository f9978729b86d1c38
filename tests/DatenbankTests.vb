Imports System.IO
Imports HRV_MM_1._2

Public Class DatenbankTests

    <Fact>
    Sub Datenbank_oeffnen_listet_Objekte_und_Beobachter_sortiert()
        ' The start from this database must raise no message, so the list contents checked below
        ' come only from the database opened by the click.
        Dim Leer As String = Datenbank()
        Dim f As RevLine = Fenster(Leer)
        Try
            Assert.Empty(Meldungen)
            Antworte(BeispielDatenbank())
            Klick(f.cmdOpenSpekDaten)
            ' Both expected lists are in alphabetical order, whatever order the rows have in the
            ' table.
            Assert.Equal({"Alf Ori", "Vega"}, f.cbxSpekObjekt.Items.Cast(Of String)())
            Assert.Equal({"Berlin", "Sonneberg"}, f.cbxSpekObserver.Items.Cast(Of String)())
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Datenbank_ohne_Objekttabelle_listet_trotzdem_die_Beobachter()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            ' The Objekt table is dropped and one observer added. The seven values are the name
            ' and six coordinates, longitude before latitude, so 47 is the latitude degree checked
            ' below.
            Antworte(Datenbank("drop table Objekt", "insert into Beobachtungsort values ('Wendelstein', 12, 0, 45, 47, 42, 12)"))
            Klick(f.cmdOpenSpekDaten)
            ' A missing table raises the same message as a missing file, yet the observers are
            ' still read, and they replace the Berlin and Sonneberg entries of the database opened
            ' first.
            Assert.Equal("database not found", Assert.Single(Meldungen))
            Assert.Equal({"Wendelstein"}, f.cbxSpekObserver.Items.Cast(Of String)())
            f.cbxSpekObserver.SelectedIndex = 0
            Assert.Equal("47", f.txtSpekLatGrad.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Fehlende_Datenbank_meldet_database_not_found_und_wird_nicht_angelegt()
        Dim Datei As String = Path.Combine(Ordner(), "fehlt.mdb")
        Dim f As RevLine = Fenster(Datei)
        Try
            Assert.Equal("database not found", Assert.Single(Meldungen))
            Assert.Empty(f.cbxSpekObjekt.Items)
            Assert.Empty(f.cbxSpekObserver.Items)
            ' The form must not leave an empty database behind when the named file is missing.
            Assert.False(File.Exists(Datei))
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Auswahl_zeigt_die_Koordinaten_von_Objekt_und_Beobachter()
        Dim f As RevLine = Fenster(BeispielDatenbank())
        Try
            f.cbxSpekObjekt.SelectedIndex = 1
            f.cbxSpekObserver.SelectedIndex = 1
            ' Index 1 of the sorted lists is Vega and Sonneberg. CStr(56.3) follows the current
            ' culture's decimal separator.
            Assert.Equal({"18", "36", CStr(56.3), "38", "47", "1"}, {f.txtSpekRekStunde.Text, f.txtSpekRekMinute.Text, f.txtSpekRekSekunde.Text, f.txtSpekDekGrad.Text, f.txtSpekDekMinute.Text, f.txtSpekDekSekunde.Text})
            Assert.Equal({"11", "11", "0", "50", "22", "0"}, {f.txtSpekLongGrad.Text, f.txtSpekLongMinute.Text, f.txtSpekLongSekunde.Text, f.txtSpekLatGrad.Text, f.txtSpekLatMinute.Text, f.txtSpekLatSekunde.Text})
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Sub Objekt_hinzufuegen_aendern_loeschen()
        Pflege(Function(f) f.cbxSpekObjekt, Function(f) {f.txtSpekRekStunde, f.txtSpekRekMinute, f.txtSpekRekSekunde, f.txtSpekDekGrad, f.txtSpekDekMinute, f.txtSpekDekSekunde},
               Function(f) {f.cmdSpekAddObject, f.cmdSpekEditObject, f.cmdSpekDeleteObject}, "select * from Objekt where Name = 'Zet Lyr'")
    End Sub

    <Fact>
    Sub Beobachter_hinzufuegen_aendern_loeschen()
        Pflege(Function(f) f.cbxSpekObserver, Function(f) {f.txtSpekLongGrad, f.txtSpekLongMinute, f.txtSpekLongSekunde, f.txtSpekLatGrad, f.txtSpekLatMinute, f.txtSpekLatSekunde},
               Function(f) {f.cmdSpekAddObserver, f.cmdSpekEditObserer, f.cmdSpekDeleteObserver}, "select * from Beobachtungsort where Ort = 'Zet Lyr'")
    End Sub

    ''' <summary>
    ''' Adds the entry "Zet Lyr" (the last of the list) with six coordinates, chooses it and edits
    ''' its first one, then deletes it; the table and the list are checked after each step.
    ''' </summary>
    Private Sub Pflege(Liste As Func(Of RevLine, ComboBox), Felder As Func(Of RevLine, TextBox()), Knöpfe As Func(Of RevLine, Button()), Sql As String)
        Dim Db As String = BeispielDatenbank()
        ' The database path is kept so that the table can be queried directly after each click.
        Dim f As RevLine = Fenster(Db)
        Try
            ' The name is typed into the list's text, not chosen from it, as for a new entry; the
            ' six fields get 1 to 6.
            Liste(f).Text = "Zet Lyr"
            For i As Integer = 0 To 5
                Felder(f)(i).Text = CStr(i + 1)
            Next
            Klick(Knöpfe(f)(0))
            ' Abfrage gives each row as its columns joined by |, so this is the name followed by
            ' the six coordinates in field order.
            Assert.Equal({"Zet Lyr|1|2|3|4|5|6"}, Abfrage(Db, Sql))
            Assert.Contains("Ein Datensatz eingefügt", Meldungen)

            ' The new entry is looked up by name, so the step works wherever the list places it.
            Liste(f).SelectedIndex = Liste(f).Items.IndexOf("Zet Lyr")
            Felder(f)(0).Text = "19"
            Klick(Knöpfe(f)(1))
            Assert.Equal({"Zet Lyr|19|2|3|4|5|6"}, Abfrage(Db, Sql))

            Liste(f).SelectedIndex = Liste(f).Items.IndexOf("Zet Lyr")
            Klick(Knöpfe(f)(2))
            ' Delete acts on the selected entry. The table row and the list entry must both be
            ' gone, and the list must be back to the sample's two entries.
            Assert.Empty(Abfrage(Db, Sql))
            Assert.Contains("Datensatz gelöscht", Meldungen)
            Assert.DoesNotContain("database not found", Meldungen)
            Assert.DoesNotContain("Zet Lyr", Liste(f).Items.Cast(Of String)())
            Assert.Equal(2, Liste(f).Items.Count)
        Finally
            Schliessen(f)
        End Try
    End Sub

End Class
