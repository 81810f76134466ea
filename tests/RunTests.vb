Imports System.IO

''' <summary>
''' Runs full searches on a fresh copy of the test data and checks what the run writes to ListBox1
''' and to the report file. Each test starts the program with WithProgram, loads inputs through
''' LoadFiles or Button4, then presses Button1 through ClickAnswering, which also answers the
''' message boxes the run opens. A wrong number of boxes fails the test. Settings changed between
''' runs stay in effect for later runs in the same test.
''' </summary>
Public Class RunTests

    ''' <summary>
    ''' Reads ListBox1 as it stands when called, so callers call it again after each run rather than
    ''' keeping the array.
    ''' </summary>
    Private Shared Function Results(main As Form) As String()
        Return Find(Of ListBox)(main, "ListBox1").Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>The fields of a match line, split as the Spectrum button splits them.</summary>
    Private Shared Function MatchFields(main As Form) As String()
        ' Single throws unless exactly one line contains AGKLVEK, so a run that lists that peptide
        ' twice, or not at all, fails here.
        Dim line = Results(main).Single(Function(l) l.Contains("AGKLVEK"))
        ' Dropping empty entries collapses the column padding, so indexes count words, not
        ' columns: word 8 is the first peptide and word 11 the second.
        Return line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub RunListsTheCrosslinkWithItsScores()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                LoadFiles(main, folder, "masses.txt", "spectra.mgf")
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.Contains("Number of masses matched by mass:  1 out of  3", Results(main))
                Assert.Contains(" 1 masses were matched", Results(main))
                Dim f = MatchFields(main)
                ' Words 2 to 7 are not checked. Each peptide carries its neighbouring residues in
                ' parentheses, with '-' where none comes before it: AGKLVEK starts AGKLVEKPGR and
                ' is followed by P.
                Assert.Equal({"2", "2104.96", "(-)AGKLVEK(P)", "1", "1-7", "(-)MSKTEEK(R)", "2", "1-7"}, {f(0), f(1), f(8), f(9), f(10), f(11), f(12), f(13)})
                Assert.Equal(17, f.Length)
                ' Val yields 0 for text that does not begin with a number, so this also fails if
                ' either score word is not numeric.
                Assert.True(Val(f(14)) > 0 AndAlso Val(f(15)) > 0)
                Assert.Equal("....", f(16))

                ' With 15N fragments, the peak at peptide 1's 15N cleavage mass is found.
                Find(Of CheckBox)(main, "CheckBox9").Checked = True
                ' The run is repeated so the list is rebuilt with CheckBox9 in effect.
                ClickAnswering(main, "Button1", "OK", "OK")
                ' Only the first of the four marks changes, from a dot to 1.
                Assert.Equal("1...", MatchFields(main)(16))
            End Sub)
    End Sub

    ''' <summary>
    ''' The two sequences like AGKLVEK and the two like MSKTEEK have matching masses, so four cross
    ''' pairs are expected, each listed once.
    ''' </summary>
    <Fact>
    Public Sub IsobaricPeptidesArePairedWithEveryPartner()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                ' No MGF file is loaded, and the sequences are typed into TextBox9 instead of
                ' being loaded with Button3.
                ClickAnswering(main, "Button4", Path.Combine(folder, "masses.txt"))
                ' GAKLVEK and SMKTEEK have the masses of AGKLVEK and MSKTEEK.
                Find(Of TextBox)(main, "TextBox9").Text = String.Join(Environment.NewLine, {">P1", "AGKLVEKPGR", ">P2", "MSKTEEKR", ">P3", "GAKLVEKPGR", ">P4", "SMKTEEKR"})
                ClickAnswering(main, "Button1", "OK", "OK")
                ' Lines containing ' ppm ' are taken as match lines, and words 8 and 11 are read
                ' as MatchFields reads them.
                Dim pairs = Results(main).Where(Function(l) l.Contains(" ppm ")).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(f) f(8) & " " & f(11))
                Assert.Equal({"(-)AGKLVEK(P) (-)MSKTEEK(R)", "(-)AGKLVEK(P) (-)SMKTEEK(R)", "(-)GAKLVEK(P) (-)MSKTEEK(R)", "(-)GAKLVEK(P) (-)SMKTEEK(R)"}, pairs.OrderBy(Function(x) x))
            End Sub)
    End Sub

    <Fact>
    Public Sub WriteToFileReportsTheMatchAndTheUnmatchedMasses()
        Dim folder = DataCopy()
        ' Declared outside the steps so the list value is still available after WithProgram has
        ' closed every form and the report is read.
        Dim coverage As String = Nothing
        WithProgram(
            Sub(main)
                LoadFiles(main, folder, "masses.txt", "spectra.mgf")
                Find(Of CheckBox)(main, "CheckBox4").Checked = True
                ' With CheckBox4 checked, the run writes masses_DXMSMS.txt beside the copied mass
                ' list and opens a third message box.
                ClickAnswering(main, "Button1", "OK", "OK", "OK")
                coverage = MatchFields(main)(14)
            End Sub)
        Dim report = File.ReadAllLines(Path.Combine(folder, "masses_DXMSMS.txt"))
        Dim masses = File.ReadAllLines(Path.Combine(folder, "masses.txt"))
        ' The report has one line per mass-list line, and the unmatched entries 0 and 2 are copied
        ' unchanged.
        Assert.Equal(3, report.Length)
        Assert.Equal(masses(0), report(0))
        Assert.Equal(masses(2), report(2))
        Dim row = report(1).Split(ControlChars.Tab)
        Assert.Equal(masses(1).Split(ControlChars.Tab), row.Take(3))
        ' From field 6 there are two groups of seven fields, one per peptide. In each group the
        ' sequence stands apart from its neighbouring residues.
        Assert.Equal({"1", "1", "7", "3", "-", "AGKLVEK", "P", "2", "1", "7", "3", "-", "MSKTEEK", "R"}, row.Skip(6).Take(14))
        Assert.Equal(27, row.Length)
        ' Report field 20 holds the same value as word 14 of the list line.
        Assert.Equal(coverage, row(20))
    End Sub

    ''' <summary>Runs and returns the number of peptides that passed the filters.</summary>
    Private Shared Function Peptides(main As Form) As Integer
        ClickAnswering(main, "Button1", "OK", "OK")
        ' Val reads the leading number of the first result line and stops at the first character
        ' that cannot be part of a number.
        Return CInt(Val(Results(main)(0)))
    End Function

    <Fact>
    Public Sub DigestSiteCrosslinkSiteAndMissedSiteFiltersChooseThePeptides()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                ' The baseline of 9 includes the three one-residue entries. Later counts are taken
                ' with every earlier change still in effect unless it was undone.
                LoadFiles(main, folder, "masses.txt")
                ' Three one-residue entries are always added to the peptides that pass.
                Assert.Equal(9, Peptides(main))
                Find(Of CheckBox)(main, "CheckBox3").Checked = False
                Assert.Equal(7, Peptides(main))
                Find(Of CheckBox)(main, "CheckBox3").Checked = True
                Find(Of ComboBox)(main, "ComboBox4").SelectedIndex = 0
                Assert.Equal(5, Peptides(main))
                Find(Of ComboBox)(main, "ComboBox4").SelectedIndex = 1
                Find(Of CheckBox)(main, "CheckBox5").Checked = True
                ' ComboBox4 is back at index 1, so the 11 reflects CheckBox5 alone.
                Assert.Equal(11, Peptides(main))
                Find(Of CheckBox)(main, "CheckBox5").Checked = False
                Find(Of ComboBox)(main, "ComboBox2").SelectedIndex = 1
                ' CheckBox5 is cleared again and ComboBox4 stays at index 1, so the 10 reflects
                ' ComboBox2 index 1.
                Assert.Equal(10, Peptides(main))
            End Sub)
    End Sub

    <Fact>
    Public Sub DeadEndsAndIntraPeptideOnlyLimitTheMassMatches()
        Dim folder = DataCopy()
        ' AGKLVEK with the linker closed on itself, with each dead end, and the cross-link.
        File.WriteAllLines(Path.Combine(folder, "kinds.txt"), {"1253.557664" & vbTab & "1000" & vbTab & "10", "1270.584214" & vbTab & "1000" & vbTab & "11", "1271.568234" & vbTab & "1000" & vbTab & "12", "2104.96353" & vbTab & "1000" & vbTab & "13"})
        WithProgram(
            Sub(main)
                LoadFiles(main, folder, "kinds.txt")
                ' A function rather than a value, so each call reads the list from the latest run.
                Dim matched = Function() Results(main).Single(Function(l) l.StartsWith("Number of masses matched by mass:"))
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.EndsWith(" 4 out of  4", matched())
                Find(Of CheckBox)(main, "CheckBox1").Checked = True
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.EndsWith(" 2 out of  4", matched())
                Find(Of CheckBox)(main, "CheckBox2").Checked = True
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.EndsWith(" 3 out of  4", matched())
                Find(Of CheckBox)(main, "CheckBox1").Checked = False
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.EndsWith(" 1 out of  4", matched())
            End Sub)
    End Sub

    <Fact>
    Public Sub EachN15ModeNeedsItsOwnPartnerMasses()
        Dim folder = DataCopy()
        ' The cross-link with partners shifted by the nitrogens of one peptide and of both.
        File.WriteAllLines(Path.Combine(folder, "partners.txt"), {"2104.96353" & vbTab & "100000" & vbTab & "25.5", "2113.936845" & vbTab & "95000" & vbTab & "25.5", "2122.91016" & vbTab & "90000" & vbTab & "25.5"})
        WithProgram(
            Sub(main)
                ' Each call reloads the named list and sets all three boxes, so nothing from the
                ' previous call carries over.
                Dim matched = Function(list As String, both As CheckState, one As CheckState, all As CheckState) As String
                                  ClickAnswering(main, "Button4", Path.Combine(folder, list))
                                  Find(Of CheckBox)(main, "CheckBox8").CheckState = both
                                  Find(Of CheckBox)(main, "CheckBox7").CheckState = one
                                  Find(Of CheckBox)(main, "CheckBox6").CheckState = all
                                  ClickAnswering(main, "Button1", "OK", "OK")
                                  ' The count line starts with a space-padded number, which is why
                                  ' the asserts check for the ' 1 ' and ' 0 ' prefixes.
                                  Return Results(main).Single(Function(l) l.EndsWith("masses were matched"))
                              End Function
                ClickAnswering(main, "Button3", Path.Combine(folder, "proteins.txt"))
                Assert.StartsWith(" 1 ", matched("masses.txt", CheckState.Checked, CheckState.Unchecked, CheckState.Unchecked))
                Assert.StartsWith(" 0 ", matched("masses.txt", CheckState.Unchecked, CheckState.Checked, CheckState.Unchecked))
                Assert.StartsWith(" 0 ", matched("masses.txt", CheckState.Unchecked, CheckState.Unchecked, CheckState.Checked))
                Assert.StartsWith(" 1 ", matched("partners.txt", CheckState.Unchecked, CheckState.Checked, CheckState.Unchecked))
                Assert.StartsWith(" 1 ", matched("partners.txt", CheckState.Unchecked, CheckState.Unchecked, CheckState.Checked))
            End Sub)
    End Sub

    <Fact>
    Public Sub MgfFileLoadedBeforeTheMassListStillScoresTheMatch()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                LoadFiles(main, folder, "spectra.mgf", "masses.txt")
                ClickAnswering(main, "Button1", "OK", "OK")
                ' The mass list is loaded after the MGF file, and a full 17-word line shows the
                ' scores are still produced.
                Assert.Equal(17, MatchFields(main).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelledLoadsKeepTheFilesLoadedBefore()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                LoadFiles(main, folder, "masses.txt", "spectra.mgf")
                ' 'Cancel' presses each file dialog's Cancel button. The full match line that
                ' follows shows the earlier files stayed loaded.
                ClickAnswering(main, "Button4", "Cancel")
                ClickAnswering(main, "Button5", "Cancel")
                ClickAnswering(main, "Button1", "OK", "OK")
                Assert.Equal(17, MatchFields(main).Length)
            End Sub)
    End Sub

End Class
