' Persists and restores the form's state, and shows or exports its results and charts. User
' settings go to My.Settings on every close. A project file (.mmp) holds 24 lines that
' cmdSaveProject writes and cmdOpenProject reads back in the same order, so the two lists must
' change together. Result text moves between txtResults and .txt files, and Sort orders its lines.
' The plot handlers draw xtcc/ytcc into ChartLine, optionally shifted by rvm. SaveChart writes any
' chart to an image in the format picked in the dialog.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading

Partial Public Class RevLine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The value matches the speed of light in km/s, so any velocity divided by it, such as rvm in
    ''' Button2_Click, has to be in km/s as well.
    ''' </summary>
    Private Const Lichtgeschwindigkeit As Double = 299792.5

#Region "save and load data"

    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close. A number field that holds no number keeps the value saved
        ' before.
        My.Settings.FileDB = FileDB
        My.Settings.Objekt = cbxSpekObjekt.Text
        My.Settings.SpekObserver = cbxSpekObserver.Text
        ' resolution, FileT and the check boxes are stored as they are; only the free-text number
        ' fields are guarded by IsNumeric.
        My.Settings.resolution = resolution ' Settings: User
        If IsNumeric(txtPoints.Text) Then My.Settings.points = CDbl(txtPoints.Text) ' Settings: User
        If IsNumeric(txtVelocityRange.Text) Then My.Settings.velocityrange = CDbl(txtVelocityRange.Text) ' Settings: User
        My.Settings.txtSpectralregion = txtSpectralRegion.Text ' Settings: User
        My.Settings.FileT = FileT ' Settings: User
        My.Settings.checkbox1 = CheckBox1.Checked ' Settings: User
        If IsNumeric(txtLowLevel.Text) Then My.Settings.lowlevel = CDbl(txtLowLevel.Text) ' Settings: User
        If IsNumeric(txtHighLevel.Text) Then My.Settings.highlevel = CDbl(txtHighLevel.Text) ' Settings: User
        If IsNumeric(labwavelenght.Text) Then My.Settings.labwavelenght = CDbl(labwavelenght.Text)
        My.Settings.chkObject = Me.ChkObject.Checked
        My.Settings.chkDate = Me.ChkDate.Checked
        My.Settings.chkTime = Me.ChkTime.Checked
        My.Settings.chkHJD = Me.ChkHJD.Checked
        My.Settings.chkHRV = Me.ChkHRV.Checked
        My.Settings.chkRange = Me.ChkRange.Checked
        My.Settings.chkFileName = Me.ChkFileName.Checked
        My.Settings.chkwavelenght = Me.Chkwavelength.Checked
        My.Settings.chkadvanced = Me.ChkAdvancedParameter.Checked
        ' Without Save the assignments above only live in memory and are lost when the process
        ' ends.
        My.Settings.Save()  ' Settings.Save()
    End Sub

    ''' <summary>
    ''' The level fields can be edited only while CheckBox1 is ticked; the same box also decides
    ''' whether the plot handlers draw Series3.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            txtHighLevel.Enabled = True
            txtLowLevel.Enabled = True
        End If
        If CheckBox1.Checked = False Then
            txtHighLevel.Enabled = False
            txtLowLevel.Enabled = False
        End If
    End Sub

    Private Sub cmdSaveProject_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveProject.Click

        Dim SaveFileDialog As New SaveFileDialog
        SaveFileDialog.InitialDirectory = "C:\Eigene Dateien"
        SaveFileDialog.Filter = " alle dateien (*.mmp)|*.mmp"
        SaveFileDialog.Title = "Datei zum Speichern auswählen"
        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            MessageBox.Show("Speichern unter: " & SaveFileDialog.FileName)
        Else
            MessageBox.Show("Abbruch")
            Exit Sub
        End If

        Try

            ' fs is a form-level field shared with cmdOpenProject; FileMode.Create overwrites an
            ' existing file of the same name.
            fs = New FileStream(SaveFileDialog.FileName, FileMode.Create)
            Dim file As New StreamWriter(fs)

            file.WriteLine(cbxSpekObjekt.Text)
            file.WriteLine(cbxSpekObserver.Text)
            file.WriteLine(txtSpectralRegion.Text)
            ' Booleans are written as their text, "True" or "False", which cmdOpenProject turns
            ' back into Checked values by implicit conversion.
            file.WriteLine(CheckBox1.Checked)
            file.WriteLine(txtHighLevel.Text)
            file.WriteLine(txtLowLevel.Text)
            file.WriteLine(txtVelocityRange.Text)
            file.WriteLine(txtPoints.Text)
            file.WriteLine(rbResolution1.Checked)
            file.WriteLine(rbResolution01.Checked)
            file.WriteLine(rbResolution001.Checked)
            file.WriteLine(rbResolution0001.Checked)
            file.WriteLine(resolution)
            file.WriteLine(ChkObject.Checked)
            file.WriteLine(ChkDate.Checked)
            file.WriteLine(ChkTime.Checked)
            file.WriteLine(ChkHJD.Checked)
            file.WriteLine(ChkHRV.Checked)
            file.WriteLine(Chkwavelength.Checked)
            file.WriteLine(ChkAdvancedParameter.Checked)
            file.WriteLine(ChkRange.Checked)
            file.WriteLine(ChkFileName.Checked)
            file.WriteLine(FileT)
            file.WriteLine(labwavelenght.Text)
            ' Closing the writer flushes the buffered lines and also closes fs.
            file.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cmdOpenProject_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenProject.Click
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = "C:\Eigene Dateien"
        OpenFileDialog.Filter = "project (*.mmp)|*.mmp"
        OpenFileDialog.Title = "Datei zum Öffnen auswählen"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            FileP = OpenFileDialog.FileName
        Else
            MessageBox.Show("Abbruch")
            Exit Sub
        End If


        Try
            ' FileMode.Open throws when the file is missing, and the Catch below then closes the
            ' stream without any message.
            fs = New FileStream(FileP, FileMode.Open)
            Dim file As New StreamReader(fs)

            ' Each pass consumes exactly 24 lines, so the order here must match cmdSaveProject
            ' line for line. A line that cannot be converted, such as a non-Boolean text for a
            ' check box, throws and leaves the fields set so far.
            While file.Peek <> -1

                cbxSpekObjekt.Text = file.ReadLine
                cbxSpekObserver.Text = file.ReadLine
                txtSpectralRegion.Text = file.ReadLine
                CheckBox1.Checked = file.ReadLine
                txtHighLevel.Text = file.ReadLine
                txtLowLevel.Text = file.ReadLine
                txtVelocityRange.Text = file.ReadLine
                txtPoints.Text = file.ReadLine
                rbResolution1.Checked = file.ReadLine
                rbResolution01.Checked = file.ReadLine
                rbResolution001.Checked = file.ReadLine
                rbResolution0001.Checked = file.ReadLine
                resolution = file.ReadLine
                ChkObject.Checked = file.ReadLine
                ChkDate.Checked = file.ReadLine
                ChkTime.Checked = file.ReadLine
                ChkHJD.Checked = file.ReadLine
                ChkHRV.Checked = file.ReadLine
                Chkwavelength.Checked = file.ReadLine
                ChkAdvancedParameter.Checked = file.ReadLine
                ChkRange.Checked = file.ReadLine

                ChkFileName.Checked = file.ReadLine
                FileT = file.ReadLine
                labwavelenght.Text = file.ReadLine

            End While
            ToolStripStatusLabel6.Text = (Convert.ToDouble(labwavelenght.Text) - Convert.ToDouble(txtSpectralRegion.Text)) & " - " & (Convert.ToDouble(labwavelenght.Text) + Convert.ToDouble(txtSpectralRegion.Text))
            ToolStripStatusLabel8.Text = resolution
            file.Close()
            fs.Close()
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    Private Sub cmdSaveResults_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveResults.Click

        Dim SaveFileDialog As New SaveFileDialog
        SaveFileDialog.InitialDirectory = "C:\Eigene Dateien"
        SaveFileDialog.Filter = " alle dateien (*.txt)|*.txt"
        SaveFileDialog.Title = "Datei zum Speichern auswählen"
        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            MessageBox.Show("Speichern unter: " & SaveFileDialog.FileName)
        Else
            MessageBox.Show("Abbruch")
            Exit Sub
        End If

        Try

            fs = New FileStream(SaveFileDialog.FileName, FileMode.Create)
            Dim file As New StreamWriter(fs)

            txtResults.Select(0, txtResults.TextLength)
            ' Selecting all text and writing SelectedText saves the whole box. WriteLine adds one
            ' more line break after the text's own trailing one.
            file.WriteLine(txtResults.SelectedText)

            file.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub cmdOpenResults_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenResults.Click
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = "C:\Eigene Dateien"
        OpenFileDialog.Filter = "results (*.txt)|*.txt"
        OpenFileDialog.Title = "Datei zum Öffnen auswählen"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            FileR = OpenFileDialog.FileName
        Else
            MessageBox.Show("Abbruch")
            Exit Sub
        End If

        Dim str As String = ""
        Try
            ' Switches to the tab holding txtResults so the loaded text is visible.
            TabControl2.SelectedIndex = 3

            fr = New FileStream(FileR, FileMode.Open)
            Dim file As New StreamReader(fr)

            While file.Peek <> -1
                ' Inside the loop the box shows the text read so far, one line behind; the
                ' assignment after the loop shows the last line too.
                txtResults.Text = str
                ' Each line is terminated with vbNewLine, the line break that calculation and Sort
                ' write to txtResults, so the finished text ends with one trailing vbNewLine.
                str = str & file.ReadLine & vbNewLine
            End While
            txtResults.Text = str

            file.Close()

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Plots"

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

#Region "plot an cc-file"

        Try

            ' Shows the ChartLine tab before both series are cleared and refilled.
            TabControl2.SelectedIndex = 1

            Me.ChartLine.Series("Series2").Points.Clear()
            Me.ChartLine.Series("Series3").Points.Clear()

            ' The loop runs to L inclusive, giving L + 1 points. Any exception, such as arrays not
            ' yet filled, ends the plot quietly with the points added so far.
            For k As Integer = 0 To L
                Me.ChartLine.Series("Series2").Points.AddXY(xtcc(k), ytcc(k))
            Next

            '-----------Advanced----------------------------
            For k As Integer = 0 To L - 1
                If CheckBox1.Checked = True Then
                    ' The advanced series takes its x values from xs starting at minXIndex and
                    ' pairs them with ysadv from index 0.
                    Me.ChartLine.Series("Series3").Points.AddXY(xs(k + minXIndex), ysadv(k))
                End If
            Next
        Catch ex As Exception

        End Try

#End Region

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click


#Region "plot with correction due to velocity"

        Try

            TabControl2.SelectedIndex = 1

            Me.ChartLine.Series("Series2").Points.Clear()
            Me.ChartLine.Series("Series3").Points.Clear()

            ' Declared as Object, so each element holds a boxed Double that AddXY accepts as an x
            ' value.
            Dim xtccw(L) As Object

            For k As Integer = 0 To L
                ' Every point moves by the same amount. For example, rvm = 30, a lab wavelength of
                ' 6562.8 and the constant 299792.5 give 2 × 30 / 299792.5 × 6562.8 ≈ 1.31 added to
                ' each xtcc value.
                xtccw(k) = xtcc(k) + 2 * (rvm / Lichtgeschwindigkeit * CDbl(labwavelenght.Text))
                Me.ChartLine.Series("Series2").Points.AddXY(xtccw(k), ytcc(k))
            Next

            '-----------Advanced----------------------------
            For k As Integer = 0 To L - 1
                If CheckBox1.Checked = True Then
                    Me.ChartLine.Series("Series3").Points.AddXY(xs(k + minXIndex), ysadv(k))
                End If
            Next
        Catch ex As Exception

        End Try
#End Region

    End Sub

#End Region

    Private Sub cmdStop_Click(sender As System.Object, e As System.EventArgs) Handles cmdStop.Click
        ' Aborts the background task held in Aufgabe, if one was started, then restores the cursor
        ' and returns to the first tab.
        If Aufgabe IsNot Nothing Then Aufgabe.Abort()
        Me.Cursor = Cursors.Default
        TabControl2.SelectedIndex = 0
        cmdStop.BackColor = Color.Tomato
    End Sub

#Region "saving pictures"

    ''' <summary>
    ''' Chartname has no declared type, so SaveImage is resolved at run time; any object passed must
    ''' offer SaveImage(String, ImageFormat).
    ''' </summary>
    Public Sub SaveChart(ByVal Chartname)
        Dim SaveFileDialog As New SaveFileDialog
        ' If the dialog is cancelled, the Exit Sub below returns before this initial value is ever
        ' used.
        Dim strFileName As String = "0"
        Try
            SaveFileDialog.InitialDirectory = "C:\Eigene Dateien"
            SaveFileDialog.Filter = "*.jpeg|*.jpeg|*.gif|*.gif|*.tiff|*.tiff|*.bmp|*.bmp"
            SaveFileDialog.Title = "Datei zum Öffnen auswählen"
            If SaveFileDialog.ShowDialog() = DialogResult.OK Then
                strFileName = SaveFileDialog.FileName
            Else
                MessageBox.Show("Abbruch")
                Exit Sub
            End If


            ' FilterIndex is 1-based and follows the order of the four filter pairs above, so
            ' reordering the filter string changes which format each choice produces.
            Select Case SaveFileDialog.FilterIndex
                Case 1
                    Chartname.SaveImage(strFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                Case 2
                    Chartname.SaveImage(strFileName, System.Drawing.Imaging.ImageFormat.Gif)
                Case 3
                    Chartname.SaveImage(strFileName, System.Drawing.Imaging.ImageFormat.Tiff)
                Case 4
                    Chartname.SaveImage(strFileName, System.Drawing.Imaging.ImageFormat.Bmp)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub cmdSaveSpectrum_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveSpectrum.Click
        ' The chart is widened to the tab width minus 20 before the image is taken, and it keeps
        ' that width afterwards.
        ChartSpektrum.Width = TabControl2.Width - 20
        SaveChart(ChartSpektrum)
    End Sub


    Private Sub cmdSaveCorrLines_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveCorrLines.Click
        ' Uses the same resizing step as cmdSaveSpectrum_Click, here for the line chart.
        ChartLine.Width = TabControl2.Width - 20
        SaveChart(ChartLine)
    End Sub

    Private Sub cmdSort_Click(sender As System.Object, e As System.EventArgs)

        Try
            Dim obertxt As Integer

#Region "Sort lines"

            ' When the text ends with a line break, Lines has a trailing empty entry, and
            ' subtracting one leaves that entry out; a last line without a break is kept. Each
            ' sorted line is appended with vbNewLine, so after a sort the text always ends that way.
            obertxt = txtResults.Lines.GetUpperBound(0) - If(txtResults.Text.EndsWith(vbLf), 1, 0)
            Dim lines() As String = New String(obertxt) {}
            For i As Integer = 0 To obertxt
                lines(i) = txtResults.Lines(i)
            Next i
            txtResults.Clear()


            ' The lines are sorted as strings, not numbers, so the line "10" comes before the line
            ' "9".
            Array.Sort(lines)


            For j As Integer = 0 To obertxt
                txtResults.AppendText(lines(j) & vbNewLine)
            Next j

#End Region

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Sort()

        Try
            Dim obertxt As Integer

#Region "Sort lines"

            ' Example: "b\r\na\r\n" gives Lines {"b","a",""}, so the upper bound is 2 and obertxt
            ' is 1, and only "b" and "a" are sorted. For an empty box, Lines is empty and obertxt
            ' is -1, so New String(-1) {} creates an empty array and neither loop runs.
            obertxt = txtResults.Lines.GetUpperBound(0) - If(txtResults.Text.EndsWith(vbLf), 1, 0)
            Dim lines() As String = New String(obertxt) {}
            For i As Integer = 0 To obertxt
                lines(i) = txtResults.Lines(i)
            Next i
            ' The lines are copied out before the box is cleared, because Lines is read from the
            ' current text.
            txtResults.Clear()


            ' Array.Sort compares with the culture-aware default string comparer, so case and
            ' accents follow culture rules rather than character codes.
            Array.Sort(lines)


            For j As Integer = 0 To obertxt
                txtResults.AppendText(lines(j) & vbNewLine)
            Next j

#End Region

        Catch ex As Exception

        End Try

    End Sub


#End Region

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' The cross-correlation chart gets the same widening step before it is saved.
        ChartCC.Width = TabControl2.Width - 20
        SaveChart(ChartCC)
    End Sub
End Class
