Imports System.IO
Imports System.Reflection

''' <summary>
''' Opens the spectrum window with Button6 for the match line selected in ListBox1. The tests check
''' the window's peak list, fragment tables, plot, 15N tables and zoom, and the case where the MGF
''' file is missing. RunAndSelectMatch runs the search and picks the line. Views are found by their
''' title, and each Button6 click adds one more, so the newest is last. Field reads private state of
''' the main form by reflection.
''' </summary>
Public Class SpectrumTests

    ''' <summary>Runs on the files given and selects the match line that holds the peptide.</summary>
    Private Shared Sub RunAndSelectMatch(main As Form, folder As String, peptide As String, ParamArray files() As String)
        LoadFiles(main, folder, files)
        ClickAnswering(main, "Button1", "OK", "OK")
        Dim results = Find(Of ListBox)(main, "ListBox1")
        ' FindIndex gives -1 when no line holds the peptide, which leaves nothing selected.
        results.SelectedIndex = results.Items.Cast(Of String)().ToList().FindIndex(Function(l) l.Contains(peptide))
    End Sub

    Private Shared Function OpenSpectrum(main As Form, folder As String) As Form
        RunAndSelectMatch(main, folder, "AGKLVEK", "masses.txt", "spectra.mgf")
        ClickAnswering(main, "Button6")
        ' Single fails unless exactly one view is open.
        Return SpectrumViews().Single()
    End Function

    Private Shared Function SpectrumViews() As Form()
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "MS/MS spectrum view").ToArray()
    End Function

    <Fact>
    Public Sub SpectrumShowsTheBlockTablesAndPlot()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                Dim view = OpenSpectrum(main, folder)
                Dim mgf = File.ReadAllLines(Path.Combine(folder, "spectra.mgf"))
                Dim first = Array.IndexOf(mgf, "TITLE=crosslink scan 100")
                ' The view lists the MGF file from the matched scan's TITLE line to the end of the
                ' file.
                Assert.Equal(mgf.Skip(first).Take(mgf.Length - first), view.Controls.OfType(Of ListBox)().Single().Items.Cast(Of String)())

                Dim tables = view.Controls.OfType(Of RichTextBox)().Single()
                Assert.Equal(18, tables.Lines.Count(Function(l) l.StartsWith("b")))
                Assert.Equal({"+1", "+2", "+3"}, tables.Lines.Where(Function(l) l.Contains(" ppm")).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1)))
                ' IndexOf finds the space before the mass, and adding 1 selects just its six
                ' characters to read their colour.
                tables.Select(tables.Text.IndexOf(" 257.16") + 1, 6)
                Assert.Equal(Color.Red.ToArgb(), tables.SelectionColor.ToArgb())
                tables.Select(tables.Text.IndexOf(" 129.07") + 1, 6)
                Assert.NotEqual(Color.Red.ToArgb(), tables.SelectionColor.ToArgb())

                ' The plot is still there once the window has painted again.
                view.Refresh()
                Application.DoEvents()
                Using shot As New Bitmap(730, 400)
                    Using g = Graphics.FromImage(shot)
                        g.CopyFromScreen(view.PointToScreen(New Point(21, 20)), Point.Empty, shot.Size)
                    End Using
                    Assert.Contains(Enumerable.Range(0, 730).SelectMany(Function(x) Enumerable.Range(0, 400).Select(Function(y) shot.GetPixel(x, y).ToArgb())), Function(c) c = Color.Red.ToArgb())
                End Using

                Find(Of CheckBox)(main, "CheckBox9").Checked = True
                ClickAnswering(main, "Button6")
                ' Last picks the view opened with CheckBox9 checked. That view has three 15N
                ' headings and twice as many b lines.
                Dim heavy = SpectrumViews().Last().Controls.OfType(Of RichTextBox)().Single()
                Assert.Equal(3, heavy.Lines.Count(Function(l) l = "15N fragments:"))
                Assert.Equal(36, heavy.Lines.Count(Function(l) l.StartsWith("b")))

                ' A 15N table shifts the cleavage masses of each labelled peptide by its nitrogens.
                Dim shift = Function(peptide As String) As Double
                                ' Word 3 of each line that starts with the peptide is a mass. The
                                ' shift is the fourth such mass minus the first.
                                Dim masses = SpectrumViews().Last().Controls.OfType(Of RichTextBox)().Single().Lines.Where(Function(l) l.StartsWith(peptide)).Select(Function(l) Val(l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(3))).ToArray()
                                Return masses(3) - masses(0)
                            End Function
                Assert.InRange(shift("(-)AGKLVEK"), 8.96, 8.99)
                Assert.InRange(shift("(-)MSKTEEK"), 8.96, 8.99)
                ' Under CheckBox7 instead of CheckBox8, only MSKTEEK keeps its shift.
                Find(Of CheckBox)(main, "CheckBox8").Checked = False
                Find(Of CheckBox)(main, "CheckBox7").Checked = True
                ClickAnswering(main, "Button6")
                Assert.Equal(0.0, shift("(-)AGKLVEK"))
                Assert.InRange(shift("(-)MSKTEEK"), 8.96, 8.99)
            End Sub)
    End Sub

    <Fact>
    Public Sub PeptidesOfUnequalLengthMatchOnlyInTheirOwnRows()
        Dim folder = DataCopy()
        ' AGKLVEK cross-linked to TEEKR, with one peak at TEEKR's b4.
        File.WriteAllLines(Path.Combine(folder, "unequal.txt"), {"1914.89716" & vbTab & "100000" & vbTab & "30", "1932.84379" & vbTab & "90000" & vbTab & "30"})
        ' A one-scan MGF file with a single peak. The trailing empty string makes the file end
        ' with a line break.
        File.WriteAllText(Path.Combine(folder, "unequal.mgf"), String.Join(vbCrLf, {"BEGIN IONS", "TITLE=unequal", "PEPMASS=638.97057 1000", "CHARGE=3+", "RTINSECONDS=1800", "SCANS=7", "488.23510 5000", "END IONS", ""}))
        WithProgram(
            Sub(main)
                RunAndSelectMatch(main, folder, "TEEKR", "unequal.txt", "unequal.mgf")
                ClickAnswering(main, "Button6")
                Assert.Equal("1b4+1", CType(Field(main, "frmms"), String())(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub PlotZoomsToADragResetsOnAClickAndShiftsInTheStripBelow()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                Dim view = OpenSpectrum(main, folder)
                Dim mouse = Sub(name As String, x As Integer, y As Integer)
                                ' Calls Control's protected OnMouseDown and OnMouseUp by
                                ' reflection, so no real pointer is involved.
                                GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                            End Sub
                Dim shown = Function() New Double() {Field(main, "mminst"), Field(main, "mmaxst")}
                Dim largest = 1617.66294

                ' A drag from x 100 to 173 in the strip below the plot covers 73 of 730 pixels, a
                ' tenth. So 0..largest moves to -largest/10..9·largest/10.
                mouse("OnMouseDown", 100, 430)
                mouse("OnMouseUp", 173, 430)
                Assert.Equal({-largest / 10, largest * 9 / 10}, shown(), New Tolerance())
                mouse("OnMouseDown", 385, 200)
                ' A right-to-left drag in the plot zooms to x 111..385. With the plot starting at
                ' x 20, these are 91 and 365 of 730 pixels, each added to the minimum of
                ' -largest/10.
                mouse("OnMouseUp", 111, 200)
                Assert.Equal({largest * (91 / 730 - 1 / 10), largest * (365 / 730 - 1 / 10)}, shown(), New Tolerance())
                mouse("OnMouseDown", 300, 100)
                ' A click without moving resets the range to 0..largest.
                mouse("OnMouseUp", 300, 100)
                Assert.Equal({0, largest}, shown(), New Tolerance())
            End Sub)
    End Sub

    <Fact>
    Public Sub SpectrumNotInTheMgfFileIsReported()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                RunAndSelectMatch(main, folder, "AGKLVEK", "masses.txt")
                ' With no MGF file loaded, Button6 shows one message box and opens no view.
                ClickAnswering(main, "Button6", "OK")
                Assert.Empty(SpectrumViews())
            End Sub)
    End Sub

    ''' <summary>
    ''' Two doubles count as equal within 1e-6. GetHashCode returns 0 for every value, so equal
    ''' values always share a hash.
    ''' </summary>
    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(x - y) < 0.000001
        End Function
        Public Overloads Function GetHashCode(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class

End Class
