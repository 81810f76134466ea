Imports System.IO
Imports System.Reflection

Public Class SpectrumTests

    ''' <summary>Runs on the test data and selects the match line in the result list.</summary>
    Private Shared Sub RunAndSelectMatch(main As Form, folder As String, withMgf As Boolean)
        LoadFiles(main, folder, If(withMgf, {"masses.txt", "spectra.mgf"}, {"masses.txt"}))
        ClickAnswering(main, "Button1", "OK", "OK")
        Dim results = Find(Of ListBox)(main, "ListBox1")
        results.SelectedIndex = results.Items.Cast(Of String)().ToList().FindIndex(Function(l) l.Contains("AGKLVEK"))
    End Sub

    Private Shared Function OpenSpectrum(main As Form, folder As String) As Form
        RunAndSelectMatch(main, folder, True)
        ClickAnswering(main, "Button6")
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
                Assert.Equal(mgf.Skip(first).Take(mgf.Length - first), view.Controls.OfType(Of ListBox)().Single().Items.Cast(Of String)())

                Dim tables = view.Controls.OfType(Of RichTextBox)().Single()
                Assert.Equal(18, tables.Lines.Count(Function(l) l.StartsWith("b")))
                Assert.Equal({"+1", "+2", "+3"}, tables.Lines.Where(Function(l) l.Contains(" ppm")).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1)))
                tables.Select(tables.Text.IndexOf(" 257.16") + 1, 6)
                Assert.Equal(Color.Red.ToArgb(), tables.SelectionColor.ToArgb())
                tables.Select(tables.Text.IndexOf(" 129.07") + 1, 6)
                Assert.NotEqual(Color.Red.ToArgb(), tables.SelectionColor.ToArgb())

                ' The plot is still there once the window has painted.
                Application.DoEvents()
                Using shot As New Bitmap(730, 400)
                    Using g = Graphics.FromImage(shot)
                        g.CopyFromScreen(view.PointToScreen(New Point(21, 20)), Point.Empty, shot.Size)
                    End Using
                    Assert.Contains(Enumerable.Range(0, 730).SelectMany(Function(x) Enumerable.Range(0, 400).Select(Function(y) shot.GetPixel(x, y).ToArgb())), Function(c) c = Color.Red.ToArgb())
                End Using

                Find(Of CheckBox)(main, "CheckBox9").Checked = True
                ClickAnswering(main, "Button6")
                Dim heavy = SpectrumViews().Last().Controls.OfType(Of RichTextBox)().Single()
                Assert.Equal(3, heavy.Lines.Count(Function(l) l = "15N fragments:"))
                Assert.Equal(36, heavy.Lines.Count(Function(l) l.StartsWith("b")))
            End Sub)
    End Sub

    <Fact>
    Public Sub PlotZoomsToADragResetsOnAClickAndShiftsInTheStripBelow()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                Dim view = OpenSpectrum(main, folder)
                Dim mouse = Sub(name As String, x As Integer, y As Integer)
                                GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                            End Sub
                Dim shown = Function() New Double() {Field(main, "mminst"), Field(main, "mmaxst")}
                Dim largest = 1617.66294

                mouse("OnMouseDown", 100, 430)
                mouse("OnMouseUp", 173, 430)
                Assert.Equal({-largest / 10, largest * 9 / 10}, shown(), New Tolerance())
                mouse("OnMouseDown", 385, 200)
                mouse("OnMouseUp", 111, 200)
                Assert.Equal({largest * (91 / 730 - 1 / 10), largest * (365 / 730 - 1 / 10)}, shown(), New Tolerance())
                mouse("OnMouseDown", 300, 100)
                mouse("OnMouseUp", 300, 100)
                Assert.Equal({0, largest}, shown(), New Tolerance())
            End Sub)
    End Sub

    <Fact>
    Public Sub SpectrumNotInTheMgfFileIsReported()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                RunAndSelectMatch(main, folder, False)
                ClickAnswering(main, "Button6", "OK")
                Assert.Empty(SpectrumViews())
            End Sub)
    End Sub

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
