Imports System.Data.OleDb
Imports System.IO
Imports System.Array
Imports System.Threading
Imports System.Collections
Imports System.Windows.Forms.DataVisualization.Charting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RevLine
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label26 As System.Windows.Forms.Label

    ''' <summary>
    ''' As Double covers every name in the list, so all ten are Double arrays. Each bound of (1)
    ''' gives two elements, at indices 0 and 1.
    ''' </summary>
    Public xs(1), ys(1), ysrange(1), ysadv(1), xscc(1), yscc(1), xtcc(1), ytcc(1), lnxs(1), lnxt(1) As Double '' xs=lnlambda, ys=lnI, ysdrange=ysrange bei verschobenen CC, ysadv bei der alternativen Methode
    ''' <summary>
    ''' Same rule as above: four Double arrays of two elements each.
    ''' </summary>
    Public xres(1), ysres(1), ytres(1), cc(1) As Double
    Public hcs, hct, hrv, resolution, points As Double
    ''' <summary>
    ''' Both L and Länge are Integer, because As Integer covers the whole list.
    ''' </summary>
    Public L, Länge As Integer
    Public splinex(1), spliney(1), minX, maxX As Double
    Public zeile As String = ""
    ''' <summary>
    ''' These are Double even though they hold indices. Visual Basic converts a Double used as an
    ''' array index by rounding to the nearest integer, with halves going to the even one.
    ''' </summary>
    Public minXIndex, maxXIndex As Double
    Public SpekObjekt, TempObjekt, SpekObserver, TempObserver As Integer

    Dim LowLevel As Double
    Dim HighLevel As Double

    Dim Mat As New MathClass ' Mathe-Funktionen
    Dim Astro As New AstroClass ' Astronomie-Funktionen
    Dim con As New OleDbConnection ' Datenbank-Verbindung
    Dim cmd As New OleDbCommand ' Datenbank-Befehl
    Dim cmd1 As New OleDbCommand ' zweiter Datenbank-Befehl
    Dim reader As OleDbDataReader ' Datenbank-Reader
    Dim reader1 As OleDbDataReader ' zweiter Datenbank-Reader
    Dim Datei As New DatenClass ' Datei-Funktion
    ''' <summary>
    ''' SpekDateien(-1) is an empty array with upper bound -1, so its Length is 0 and a loop from 0
    ''' To UBound runs zero times. The other names in this list are plain String fields and start as
    ''' Nothing.
    ''' </summary>
    Dim SpekDateien(-1), FileDB, FileS, FileT, FileP, FileR As String '' DB-File, Spektrum, Template, Projekt
    ''' <summary>
    ''' These streams stay Nothing until opened. Whoever opens one has to close it, because nothing
    ''' in this class does.
    ''' </summary>
    Dim fs, ft, fr As FileStream '' Spektrum, Template, Result
    ''' <summary>
    ''' The As New applies to each name, so ArrayName and ArrayOrt get two separate ArrayList
    ''' instances rather than sharing one.
    ''' </summary>
    Dim ArrayName, ArrayOrt As New ArrayList ' Recorde Objektname, Zielfernrohr
    Dim ste, rvm, rvcc As Double '' SterbergesFouriertemplate, RVmitDLines, RVmitCC

    Dim Dateiname As String ''' SortierungsVariablen
    Dim sortiert(1) As String
    Dim Anzahl As Integer

    Dim Dezimalzeichen As String
    ''' <summary>
    ''' Ergebnis() has no bounds, so it stays Nothing until an array is assigned. Reading Length or
    ''' UBound before then throws, unlike SpekDateien, which is allocated empty.
    ''' </summary>
    Dim Ergebnis() As String, Jahr, Monat, Tage, Stunde, Minute, Sekunde As Integer, Korrektur, HJDWert As Double ''' Heliocentrischer Julianischer Tag

    Public Ja, Mo, Ta, St, Mi, Se As Integer

    ''' <summary>
    ''' This is Nothing until a thread is created, so check it before calling Join or Abort.
    ''' </summary>
    Dim Aufgabe As Threading.Thread

    ''' <summary>
    ''' Field initializers such as Mat, Astro, con, cmd and the ArrayLists run before this body.
    ''' They already exist when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only components is released here. The connection, commands, readers, file streams and
        ' the Aufgabe thread are not in components, so this override never closes or stops them.
        Try
            ' components is Nothing when the designer created no components. Disposing is False on
            ' the finalizer path, where other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block runs the base Dispose even if components.Dispose throws, so the
            ' window handle and controls are still released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
