Imports System.IO
Imports System.Globalization
Public Class DatenClass

    ''' <summary>
    ''' Lets the user choose one or more spectrum files; on cancel Dateien stays as it was.
    ''' </summary>
    Sub DateienÖffnen(ByRef Dateien() As String)

        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = "C:\Eigene Dateien"
        dlg.Filter = "Spektrum (*.dat;*.txt)|*.dat;*.txt|alle Dateien (*.*)|*.*"
        dlg.Title = "Datei zum Öffnen auswählen"
        dlg.Multiselect = True
        If dlg.ShowDialog = DialogResult.OK Then
            Dateien = dlg.FileNames
        End If

    End Sub

    ''' <summary>
    ''' Reads a two-column text spectrum (wavelength, intensity) into x and y, one element a sample.
    ''' "." and "," are both read as the decimal mark; lines that are not two numbers are skipped.
    ''' </summary>
    Sub Text2Öffnen(ByVal Datei As String, ByRef x() As Double, ByRef y() As Double, ByVal Dezimalzeichen As String)

        Dim xl As New List(Of Double)
        Dim yl As New List(Of Double)
        Dim xw, yw As Double
        For Each Zeile As String In File.ReadAllLines(Datei)
            Dim Spalten() As String = Zeile.Replace(".", Dezimalzeichen).Replace(",", Dezimalzeichen).Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If Spalten.Length = 2 AndAlso Double.TryParse(Spalten(0), NumberStyles.Float, CultureInfo.CurrentCulture, xw) AndAlso Double.TryParse(Spalten(1), NumberStyles.Float, CultureInfo.CurrentCulture, yw) Then
                xl.Add(xw)
                yl.Add(yw)
            End If
        Next
        x = xl.ToArray()
        y = yl.ToArray()

    End Sub

End Class
