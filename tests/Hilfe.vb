Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite
Imports HRV_MM_1._2

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the window as the program does, answers its message boxes and file dialogs, and makes
''' databases and spectra for the tests.
''' </summary>
Module Hilfe

    ''' <summary>Texts of the message boxes answered since the last call of Antworte.</summary>
    Public Meldungen As New List(Of String)
    Private Dateien As New Queue(Of String)
    ' One timer a thread, never stopped: Mono's X11 driver was seen to fail when one was stopped
    ' while a dialog of the worker thread closed.
    <ThreadStatic> Private Uhr As System.Windows.Forms.Timer

    ''' <summary>
    ''' From now on every message box is answered Yes or OK, and each file dialog gets the next path
    ''' (Cancel when none is left).
    ''' </summary>
    Sub Antworte(ParamArray Pfade() As String)
        Meldungen.Clear()
        Dateien = New Queue(Of String)(Pfade)
        If Uhr Is Nothing Then
            Uhr = New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler Uhr.Tick, AddressOf Beantworten
            Uhr.Start()
        End If
    End Sub

    Private Sub Beantworten(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf f Is RevLine OrElse Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Meldungen.Add(Feld(f, "msgbox_text"))
                CType(Feld(f, "buttons"), Button()).First(Function(b) b IsNot Nothing AndAlso {"Yes", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
            ElseIf Dateien.Count = 0 Then
                Knopf(f, "Cancel").PerformClick()
            Else
                Steuerelemente(f).Where(Function(c) c.GetType() Is GetType(ComboBox)).Last().Text = Dateien.Dequeue()
                Knopf(f, "Open", "Save").PerformClick()
            End If
        Next
    End Sub

    Private Function Knopf(f As Control, ParamArray Texte() As String) As Button
        Return Steuerelemente(f).OfType(Of Button)().First(Function(b) Texte.Contains(b.Text.Replace("&", "")))
    End Function

    Private Function Steuerelemente(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(Steuerelemente(k)))
    End Function

    ''' <summary>A private field of the form (or of any object).</summary>
    Function Feld(o As Object, Name As String) As Object
        Return o.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>
    ''' The main window, created and shown as My.Application does; Form1_Load reads the settings
    ''' and the database named by FileDB.
    ''' </summary>
    Function Fenster(FileDB As String, ParamArray Pfade() As String) As RevLine
        HRV_MM_1._2.My.MySettings.Default.FileDB = FileDB
        Antworte(Pfade)
        ' The pointer rests beside the windows: Mono's hover timer fails at times when the pointer
        ' moves over a window while the worker thread shows a message box.
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1)
        Dim f As RevLine = HRV_MM_1._2.My.MyProject.Forms.RevLine
        f.Show()
        Warte(Function() True)
        Return f
    End Function

    ''' <summary>Lets the window work until the condition holds (at most 60 s).</summary>
    Sub Warte(Bedingung As Func(Of Boolean))
        Dim Ende As Date = Now.AddSeconds(60)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
            Application.DoEvents()
        Loop Until Bedingung() OrElse Now > Ende
    End Sub

    ''' <summary>Focuses and clicks a button of the form (on a tab page that is shown), as a user would.</summary>
    Sub Klick(b As Button)
        b.Focus()
        b.PerformClick()
        Warte(Function() True)
    End Sub

    Sub Schliessen(f As RevLine)
        Antworte()
        f.Close()
        f.Dispose()
    End Sub

    Function Ordner() As String
        Dim o As String = Path.Combine(Path.GetTempPath(), "hrvmm-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(o)
        Return o
    End Function

    ''' <summary>A database made from src/RVDatabase.sql, holding the rows given as SQL.</summary>
    Function Datenbank(ParamArray Zeilen() As String) As String
        Dim Datei As String = Path.Combine(Ordner(), "RV.mdb")
        Using Verbindung As New SqliteConnection("Data Source=" & Datei)
            Verbindung.Open()
            Dim Schema As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RVDatabase.sql"))
            For Each Befehl As String In {Schema}.Concat(Zeilen)
                Using b As New SqliteCommand(Befehl, Verbindung)
                    b.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return Datei
    End Function

    Function BeispielDatenbank() As String
        Return Datenbank("insert into Objekt values ('Vega', 18, 36, 56.3, 38, 47, 1)",
                         "insert into Objekt values ('Alf Ori', 5, 55, 10.3, 7, 24, 25)",
                         "insert into Beobachtungsort values ('Sonneberg', 11, 11, 0, 50, 22, 0)",
                         "insert into Beobachtungsort values ('Berlin', 13, 24, 0, 52, 31, 0)")
    End Function

    ''' <summary>The rows of a query, each row's columns joined by "|".</summary>
    Function Abfrage(Datei As String, Sql As String) As String()
        Dim Zeilen As New List(Of String)
        Using Verbindung As New SqliteConnection("Data Source=" & Datei)
            Verbindung.Open()
            Using b As New SqliteCommand(Sql, Verbindung), r As SqliteDataReader = b.ExecuteReader()
                While r.Read()
                    Zeilen.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return Zeilen.ToArray()
    End Function

    Public Const c As Double = 299792.5
    Public Const Labor As Double = 6562.817

    ''' <summary>
    ''' A text spectrum with a header line and one Gaussian absorption line at the lab wavelength
    ''' shifted by v km/s, from 6450 to 6680 Å in steps of 0.1 Å.
    ''' </summary>
    Function Spektrum(Verzeichnis As String, Name As String, v As Double, Optional Dezimal As String = ".") As String
        Dim Datei As String = Path.Combine(Verzeichnis, Name)
        Dim Zeilen As New List(Of String) From {"wavelength flux"}
        For i As Integer = 0 To 2300
            Dim x As Double = 6450 + i * 0.1
            Dim y As Double = 1 - 0.6 * Math.Exp(-0.5 * ((x - Labor * (1 + v / c)) / 1.5) ^ 2)
            Zeilen.Add((x.ToString("0.000", Globalization.CultureInfo.InvariantCulture) & vbTab & y.ToString("0.000000", Globalization.CultureInfo.InvariantCulture)).Replace(".", Dezimal))
        Next
        File.WriteAllLines(Datei, Zeilen)
        Return Datei
    End Function

End Module
