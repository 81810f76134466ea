' Sets up a settings form for mass calculations: at load it fills the choice lists, sets default
' tolerances and site letters, and fills tables of residue masses keyed by one-letter code and
' linker masses keyed by position in the linker list. Each small _Change procedure copies one
' control's text, through Val, into a form-level variable, so those variables hold the current
' settings. Linker edits always go to the entry at index CL, so CL has to match the linker list
' before any of the five linker boxes is read. Load_Sequences reads a text file into the sequence
' box. Update_sequences then rewrites that text into headers and residues and builds the
' per-protein arrays nr, pns and pr.
Partial Public Class Form1

    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With these bounds a and ann can be indexed by any character code up to 110. The linker
        ' arrays run from 0 to 11, one slot per item of the 12-item linker list, so the last item,
        ' "User", starts with all five values at 0.
        ReDim a(110), ann(110), CLM(11), CLde(11), CLi(11), CLcl1(11), CLcl2(11)
        ' The starting text has no ">" header, so Update_sequences gives it an empty one.
        TextBox9.AppendText("TRTESTDIKRASSREADYLINKER")
        ComboBox1.Items.Add("DSS")
        ComboBox1.Items.Add("DTSP")
        ComboBox1.Items.Add("EGS")
        ComboBox1.Items.Add("BiPS")
        ComboBox1.Items.Add("DNBDPS")
        ComboBox1.Items.Add("TEABS")
        ComboBox1.Items.Add("DTTDPS")
        ComboBox1.Items.Add("EDC")
        ComboBox1.Items.Add("CBDPS")
        ComboBox1.Items.Add("Cys-Cys")
        ComboBox1.Items.Add("PICUP")
        ComboBox1.Items.Add("User")
        ' Index 8 is "CBDPS". CL is set to the same index by hand because the text boxes below are
        ' filled from the tables at CL.
        ComboBox1.SelectedIndex = 8
        CL = 8
        ComboBox2.Items.Add("KR")
        ComboBox2.Items.Add("DE")
        ComboBox2.Items.Add("WYFL")
        ComboBox2.Items.Add("WYFLMNQ")
        ComboBox2.Items.Add("KRWYFLMNQ")
        ComboBox2.Items.Add("all")
        ComboBox2.SelectedIndex = 0
        ' The default "KR" gives nds = 2, dsa(1) = "K" and dsa(2) = "R". Element 0 is never
        ' filled.
        ds = ComboBox2.Text
        nds = Len(ds)
        ReDim dsa(nds)
        For ii = 1 To nds
            dsa(ii) = Mid(ds, ii, 1)
        Next ii
        ComboBox3.Items.Add("K")
        ComboBox3.Items.Add("KY")
        ComboBox3.Items.Add("KYST")
        ComboBox3.Items.Add("all")
        ComboBox3.SelectedIndex = 0
        cls = ComboBox3.Text
        ncls = Len(cls)
        ReDim clsa(ncls)
        For ii = 1 To ncls
            clsa(ii) = Mid(cls, ii, 1)
        Next ii
        ComboBox4.Items.Add("0")
        ComboBox4.Items.Add("1")
        ComboBox4.Items.Add("2")
        ComboBox4.Items.Add("3")
        ComboBox4.Items.Add("4")
        ComboBox4.Items.Add("all")
        ' Item "1" sits at index 1, which matches NMDS_Change reading the selected index as the
        ' value.
        ComboBox4.SelectedIndex = 1
        nmds = 1
        ComboBox5.Items.Add("2")
        ComboBox5.Items.Add("10")
        ComboBox5.Items.Add("50")
        ComboBox5.Items.Add("100")
        ComboBox5.Items.Add("1000")
        ' The starting tolerances are mt = 2, pt = 2 (typed text that is not one of its list
        ' items), frt = 10, rtt = 10, dmt = 10 and irt = 50.
        ComboBox5.Text = Str(ComboBox5.Items(0))
        mt = Val(ComboBox5.Text)
        ComboBox6.Items.Add("1")
        ComboBox6.Items.Add("5")
        ComboBox6.Items.Add("10")
        ComboBox6.Items.Add("100")
        ComboBox6.Text = "2"
        pt = Val(ComboBox6.Text)
        ComboBox7.Items.Add("10")
        ComboBox7.Items.Add("50")
        ComboBox7.Items.Add("100")
        ComboBox7.Items.Add("500")
        ComboBox7.Items.Add("1000")
        ComboBox7.Text = "10"
        frt = Val(ComboBox7.Text)
        ComboBox8.Items.Add("1")
        ComboBox8.Items.Add("2")
        ComboBox8.Items.Add("5")
        ComboBox8.Items.Add("10")
        ComboBox8.Text = Str(ComboBox8.Items(3))
        rtt = Val(ComboBox8.Text)
        ComboBox9.Items.Add("10")
        ComboBox9.Items.Add("50")
        ComboBox9.Items.Add("100")
        ComboBox9.Text = Str(ComboBox9.Items(0))
        dmt = Val(ComboBox9.Text)
        ComboBox17.Items.Add("10")
        ComboBox17.Items.Add("20")
        ComboBox17.Items.Add("50")
        ComboBox17.Items.Add("100")
        ComboBox17.Text = Str(ComboBox17.Items(2))
        irt = Val(ComboBox17.Text)
        CheckBox1.CheckState = CheckState.Unchecked
        CheckBox2.CheckState = CheckState.Unchecked
        CheckBox3.CheckState = CheckState.Checked
        CheckBox4.CheckState = CheckState.Unchecked
        CheckBox5.CheckState = CheckState.Unchecked
        CheckBox8.CheckState = CheckState.Checked
        CheckBox7.CheckState = CheckState.Unchecked
        CheckBox6.CheckState = CheckState.Unchecked
        ' Proton, water and hydronium masses, and the 15N-14N mass difference per nitrogen.
        H = 1.007276
        H2O = 18.010565
        H3O = H2O + H
        N14N15dm = 0.997035
        ' a is indexed by the character code of the upper-case one-letter residue, so a(65)
        ' belongs to "A" and a(89) to "Y". Codes given no value, such as 66 or 74, stay 0, and ann
        ' uses the same keys.
        a(65) = 71.037114
        a(67) = 103.00919
        a(68) = 115.02694
        a(69) = 129.04259
        a(70) = 147.06841
        a(71) = 57.021464
        a(72) = 137.05891
        a(73) = 113.08406
        a(75) = 128.09496
        a(76) = 113.08406
        a(77) = 131.04049
        a(78) = 114.04293
        a(80) = 97.052764
        a(81) = 128.05858
        a(82) = 156.10111
        a(83) = 87.032029
        a(84) = 101.04768
        a(86) = 99.068414
        a(87) = 186.07931
        a(89) = 163.06333
        ann(65) = 1
        ann(67) = 1
        ann(68) = 1
        ann(69) = 1
        ann(70) = 1
        ann(71) = 1
        ann(72) = 3
        ann(73) = 1
        ann(75) = 2
        ann(76) = 1
        ann(77) = 1
        ann(78) = 2
        ann(80) = 1
        ann(81) = 2
        ann(82) = 4
        ann(83) = 1
        ann(84) = 1
        ann(86) = 1
        ann(87) = 2
        ann(89) = 1
        ' The five linker tables are parallel: index n in CLM, CLde, CLi, CLcl1 and CLcl2
        ' describes item n of ComboBox1, from 0 = "DSS" to 10 = "PICUP". Every CLi entry holds the
        ' same value.
        CLM(0) = 137.06025
        CLM(1) = 172.9731
        CLM(2) = 225.03991
        CLM(3) = 363.04732
        CLM(4) = 338.97455
        CLM(5) = 652.22885
        CLM(6) = 264.04845
        CLM(7) = -19.01839
        CLM(8) = 508.08899
        CLM(9) = -3.02158
        CLM(10) = -3.02402
        CLde(0) = 0
        CLde(1) = 0
        CLde(2) = 0
        CLde(3) = 0
        CLde(4) = 0
        CLde(5) = 0
        CLde(6) = 0
        CLde(7) = 0
        CLde(8) = 0
        CLde(9) = -15.99492
        CLde(10) = 0
        CLi(0) = -18.01057
        CLi(1) = -18.01057
        CLi(2) = -18.01057
        CLi(3) = -18.01057
        CLi(4) = -18.01057
        CLi(5) = -18.01057
        CLi(6) = -18.01057
        CLi(7) = -18.01057
        CLi(8) = -18.01057
        CLi(9) = -18.01057
        CLi(10) = -18.01057
        CLcl1(0) = 0
        CLcl1(1) = 87.99829
        CLcl1(2) = 82.00548
        CLcl1(3) = 87.99829
        CLcl1(4) = 87.99829
        CLcl1(5) = 82.00548
        CLcl1(6) = 132.02395
        CLcl1(7) = 0
        CLcl1(8) = 54.01002
        CLcl1(9) = -33.98772
        CLcl1(10) = 0
        CLcl2(0) = 0
        CLcl2(1) = 0
        CLcl2(2) = 144.04226
        CLcl2(3) = 278.07251
        CLcl2(4) = 0
        CLcl2(5) = 571
        CLcl2(6) = 0
        CLcl2(7) = 0
        CLcl2(8) = 455.08625
        CLcl2(9) = 31.97207
        CLcl2(10) = 0
        ' The boxes map as TextBox12 to CLM, TextBox2 to CLcl1, TextBox3 to CLcl2, TextBox4 to
        ' CLde and TextBox5 to CLi. Str puts a leading space before a positive number, and Val
        ' skips it when the text is read back.
        TextBox12.Text = Str(CLM(CL))
        TextBox2.Text = Str(CLcl1(CL))
        TextBox3.Text = Str(CLcl2(CL))
        TextBox4.Text = Str(CLde(CL))
        TextBox5.Text = Str(CLi(CL))
        ' TextBox1 is the box that Systematic_Error_Change reads into se.
        TextBox1.Text = "0"
    End Sub
    Private Sub CL_Change()
        ' CL has to change first because every write and read-back below is indexed by it.
        CL = ComboBox1.SelectedIndex
        CLN = ComboBox1.Text
        TextBox12.Text = Str(CLM(CL))
        TextBox2.Text = Str(CLcl1(CL))
        TextBox3.Text = Str(CLcl2(CL))
        TextBox4.Text = Str(CLde(CL))
        TextBox5.Text = Str(CLi(CL))
        ' Reading the boxes straight back leaves each stored value equal to what Val parses from
        ' the text just shown.
        CLM(CL) = Val(TextBox12.Text)
        CLde(CL) = Val(TextBox4.Text)
        CLi(CL) = Val(TextBox5.Text)
        CLcl1(CL) = Val(TextBox2.Text)
        CLcl2(CL) = Val(TextBox3.Text)
    End Sub
    Private Sub Mip_Change()
        ' Each of these five handlers writes one box into the entry at the current CL, so
        ' selecting "User" and editing the boxes is how slot 11 gets filled. Val takes only the
        ' leading number, so "12.5x" gives 12.5 and text with no leading number gives 0.
        CLM(CL) = Val(TextBox12.Text)
    End Sub
    Private Sub Mde_Change()
        CLde(CL) = Val(TextBox4.Text)
    End Sub
    Private Sub Mi_Change()
        CLi(CL) = Val(TextBox5.Text)
    End Sub
    Private Sub Mcl1_Change()
        CLcl1(CL) = Val(TextBox2.Text)
    End Sub
    Private Sub Mcl2_Change()
        CLcl2(CL) = Val(TextBox3.Text)
    End Sub
    Private Sub Digest_Sites_Change()
        ds = ComboBox2.Text
        nds = Len(ds)
        ' The "all" item at index 5 is replaced by the 20 residue letters, so nds becomes 20
        ' rather than 3.
        If ComboBox2.SelectedIndex = 5 Then
            nds = 20
            ds = "ACDEFGHIKLMNPQRSTVWY"
        End If
        ReDim dsa(nds)
        For ii = 1 To nds
            dsa(ii) = Mid(ds, ii, 1)
        Next ii
    End Sub
    Private Sub Digest_Sites_Text_Change()
        ' Typed text is upper-cased and trimmed, so " kr " gives the sites K and R. Typed "all" is
        ' not expanded here and splits into its three letters.
        ComboBox2.Text = UCase(ComboBox2.Text)
        ds = ComboBox2.Text
        ds = Trim(ds)
        nds = Len(ds)
        ReDim dsa(nds)
        For ii = 1 To nds
            dsa(ii) = Mid(ds, ii, 1)
        Next ii
    End Sub
    Private Sub CLSites_Change()
        cls = ComboBox3.Text
        ncls = Len(cls)
        ReDim clsa(ncls)
        For ii = 1 To ncls
            clsa(ii) = Mid(cls, ii, 1)
        Next ii
    End Sub
    Private Sub CLSites_Text_Change()
        ' Typed text gets the same upper-casing and trimming as the digest-site text.
        ComboBox3.Text = UCase(ComboBox3.Text)
        cls = ComboBox3.Text
        cls = Trim(cls)
        ncls = Len(cls)
        ReDim clsa(ncls)
        For ii = 1 To ncls
            clsa(ii) = Mid(cls, ii, 1)
        Next ii
    End Sub
    Private Sub NMDS_Change()
        ' For the items "0" to "4" the index equals the shown number. "all" gives nmds = 5 and
        ' sets nmdss, which any other choice clears.
        nmds = ComboBox4.SelectedIndex
        nmdss = ""
        If ComboBox4.SelectedIndex = 5 Then
            nmdss = "all"
        End If
    End Sub
    Private Sub NMDS_Text_Change()
        ' Typed text goes through Val, so "all" or other non-numeric text gives 0 and leaves nmdss
        ' as it was.
        nmds = Val(ComboBox4.Text)
    End Sub
    Private Sub Systematic_Error_Change()
        se = Val(TextBox1.Text)
    End Sub
    Private Sub Mass_Tolerance_Change()
        ' Each tolerance pair assigns the same variable in the same way. Val takes the leading
        ' number, so "10 ppm" gives 10 and an empty box gives 0.
        mt = Val(ComboBox5.Text)
    End Sub
    Private Sub Mass_Tolerance_Choice_Change()
        mt = Val(ComboBox5.Text)
    End Sub
    Private Sub Precursor_Mass_Tolerance_Change()
        pt = Val(ComboBox6.Text)
    End Sub
    Private Sub Precursor_Mass_Tolerance_Choice_Change()
        pt = Val(ComboBox6.Text)
    End Sub
    Private Sub Fragments_Mass_Tolerance_Change()
        frt = Val(ComboBox7.Text)
    End Sub
    Private Sub Fragments_Mass_Tolerance_Choice_Change()
        frt = Val(ComboBox7.Text)
    End Sub
    Private Sub RT_Tolerance_Change()
        rtt = Val(ComboBox8.Text)
    End Sub
    Private Sub RT_Tolerance_Choice_Change()
        rtt = Val(ComboBox8.Text)
    End Sub
    Private Sub dMass_Tolerance_Choice_Change()
        dmt = Val(ComboBox9.Text)
    End Sub
    Private Sub Int_Ratio_Tolerance_Choice_Change()
        irt = Val(ComboBox17.Text)
    End Sub
    ''' <summary>
    ''' Rewrites the box as header/sequence pairs and then fills nr, pns and pr from the rewritten
    ''' text. Every pass ends a header at the first character of Environment.NewLine, the line
    ''' break that the box's text holds.
    ''' </summary>
    Private Sub Update_sequences()
        ' Upper-casing first lets lower-case residues pass the AAs filter. Header text is
        ' upper-cased as well.
        TextBox9.Text = UCase(TextBox9.Text)
        Dim AAs As String = "ACDEFGHIKLMNPQRSTVWY"
        Dim b As String
        Dim x As String = TextBox9.Text
        b = ""
        i1 = 1
        ' Text that does not start with ">" gets an empty header, so b always begins with ">" and
        ' the counting pass below finds at least one protein.
        If Mid(x, 1, 1) <> ">" Then
            b = ">" + Environment.NewLine
        Else
            b = ">"
            ' Copies the first header up to the first line-break character. i1 is left on that
            ' character, and the scan below drops it and the rest of the break because they are
            ' not in AAs.
            For ii = i1 + 1 To Len(x)
                If Mid(x, ii, 1) <> Environment.NewLine(0) Then
                    b = b + Mid(x, ii, 1)
                Else
                    b = b + Environment.NewLine
                    i1 = ii
                    Exit For
                End If
            Next ii
        End If
        For i = i1 To Len(x)
            c = Mid(x, i, 1)
            ' Only the 20 letters of AAs are kept. Digits, spaces, line breaks and letters such as
            ' B or X are dropped, which joins a sequence spread over several lines into one.
            If InStr(AAs, c, CompareMethod.Binary) > 0 Then b = b + c
            If c = ">" Then
                i1 = i
                b = b + Environment.NewLine + ">"
                ' This copies the header text after ">" and ends it with a full line break.
                For ii = i1 + 1 To Len(x)
                    If Mid(x, ii, 1) <> Environment.NewLine(0) Then
                        b = b + Mid(x, ii, 1)
                    Else
                        b = b + Environment.NewLine
                        Exit For
                    End If
                Next ii
                ' Assigning ii to the loop variable makes Next i resume just past the header's
                ' line-break character, so header letters are never taken as residues. A header
                ' running to the end of the text pushes i past the end and stops the loop.
                i = ii
            End If
        Next i
        ' For example, "MKR", a line break, ">P2", a line break and "A C" become ">", a line
        ' break, "MKR", a line break, ">P2", a line break and "AC".
        TextBox9.Text = b
        TextBox9.SelectionStart = Len(b)
        i1 = 1
        npr = 0
        ReDim nr(npr)
        ReDim pns(npr)
        nr(npr) = 0
        ' npr counts headers, and nr(k) counts the residues after header k, skipping each header
        ' line the same way as above. nr(0) stays 0 because b starts with ">". The example gives
        ' npr = 2, nr(1) = 3 and nr(2) = 2.
        For i = 1 To Len(b)
            c = Mid(b, i, 1)
            If c = ">" Then
                npr = npr + 1
                ReDim Preserve nr(npr)
                ReDim Preserve pns(npr)
                i1 = i
                For ii = i1 + 1 To Len(b)
                    If Mid(b, ii, 1) = Environment.NewLine(0) Then Exit For
                Next ii
                i = ii
            End If
            If InStr(AAs, c, CompareMethod.Binary) > 0 Then nr(npr) = nr(npr) + 1
        Next i
        ListBox4.Items.Clear()
        ' nr(1) always exists here because npr is at least 1.
        maxL = nr(1)
        For i = 1 To npr
            If nr(i) > maxL Then maxL = nr(i)
            ' Each row shows the protein number right-aligned in four characters, then its residue
            ' count right-aligned in the next 20.
            ListBox4.Items.Add(Space(4 - Len(Format(i, "###"))) + Format(i, "####") + Space(20 - Len(Format(nr(i), "#####"))) + Format(nr(i), "#####"))
        Next i
        ' pr gets three slots beyond npr, and those slots get no prseq array here. Each prseq is
        ' sized nr(k) + 2: residues go in 1 to nr(k), and the two ends are left for markers.
        ReDim pr(npr + 3)
        For k = 1 To npr
            ReDim pr(k).prseq(nr(k) + 1)
        Next k
        j = 0
        k = 0
        ' This third pass meets the headers in the same order, so k matches the counts above. It
        ' collects each header's text without ">" into pns(k), and restarting j at each header
        ' stores residues from position 1.
        For i = 1 To Len(b)
            c = Mid(b, i, 1)
            If c = ">" Then
                k = k + 1
                i1 = i
                For ii = i1 + 1 To Len(b)
                    If Mid(b, ii, 1) <> Environment.NewLine(0) Then
                        pns(k) = pns(k) + Mid(b, ii, 1)
                    Else
                        Exit For
                    End If
                Next ii
                i = ii
                j = 0
            End If
            If InStr(AAs, c, CompareMethod.Binary) > 0 Then
                j = j + 1
                pr(k).prseq(j) = c
            End If
        Next i
        For k = 1 To npr
            ' A "-" at both ends turns "MKR" into "-", "M", "K", "R", "-".
            pr(k).prseq(0) = "-"
            pr(k).prseq(nr(k) + 1) = "-"
        Next k
    End Sub
    Private Sub Load_Sequences(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The box is cleared before the dialog opens, so cancelling leaves it empty.
        TextBox9.Clear()
        Dim filePicker As OpenFileDialog = New OpenFileDialog()
        filePicker.InitialDirectory = CurDir()
        filePicker.Multiselect = False
        filePicker.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If filePicker.ShowDialog() <> DialogResult.OK Then Exit Sub
        filename1 = filePicker.FileName
        ' Each line is appended with its line break, and Update_sequences is not called here, so
        ' nr, pns and pr keep their old contents until it runs.
        FileOpen(1, filename1, OpenMode.Input)
        Do While Not EOF(1)
            ' LineInput strips the line ending, so it is added back to keep headers ending at a
            ' line break.
            line = LineInput(1) + Environment.NewLine
            TextBox9.AppendText(line)
        Loop
        FileClose(1)
    End Sub
End Class
