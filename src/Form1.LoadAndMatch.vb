' Loads a tab-separated mass list and an MGF spectrum file into shared form-level arrays, then
' tests a candidate pair of sequence stretches against them. Load_MassLists must run before
' Find_N14N15 and Find_MSMS_L, which index mdx, idx, rtdx and the group arrays by the shared
' position ii. Load_MGF_File must run before Find_MSMS_L, which re-reads fragment peaks from the
' byte offsets it stored. Find_MSMS_L sets pn and the fragment arrays that Fragments_Match_L then
' scores. The sequence routines take residues j..j+i-1 of pr(k) and q..q+p-1 of pr(r) from shared
' variables rather than parameters.
Partial Public Class Form1

    Private Sub Load_MassLists(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = CurDir()
        openFileDialog1.Multiselect = False
        openFileDialog1.Filter = _
            "txt files (*.txt)|*.txt|All files (*.*)|*.*"

        If openFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        filename2 = openFileDialog1.FileName
        ' File number 1 is read twice: a first pass counts lines and builds groups, then a rewind
        ' reads the values. Each line must have at least three tab-separated fields, or sl(2) is
        ' out of range.
        FileOpen(1, filename2, OpenMode.Input)

        ' rts holds the previous line's third field, and a new group starts whenever it changes.
        ' Only adjacent lines share a group: third fields A,A,B,A give groups 1,1,2,3 with ss =
        ' 1,3,4 and np = 2,1,1.
        rts = "" : ns = 0 : ndx = 0
        Do While EOF(1) = False
            line = LineInput(1)
            sl = Split(line, vbTab)
            If sl(2) <> rts Then
                ns = ns + 1
                ReDim Preserve np(ns), ss(ns)
                np(ns) = 0
                ss(ns) = ndx + 1
            End If
            rts = sl(2)
            ndx = ndx + 1
            ReDim Preserve sdx(ndx)
            sdx(ndx) = ns
            np(ns) = np(ns) + 1
        Loop
        mdxmax = 0
        ' Seeking to byte 1 rewinds the file, so the second pass reads the same ndx lines in order
        ' into 1-based arrays.
        Seek(1, 1)
        ReDim mdx(ndx), idx(ndx), rtdx(ndx), ldx(ndx)
        For i = 1 To ndx
            line = LineInput(1)
            ldx(i) = line
            sl = Split(line, vbTab)
            mdx(i) = Val(sl(0))
            idx(i) = Val(sl(1))
            rtdx(i) = Val(sl(2))
            ' mdxmax ends as the largest first-column value, or 0 for an empty file.
            If mdx(i) > mdxmax Then mdxmax = mdx(i)
        Next
        ReDim mdxm(ndx)
        FileClose(1)

    End Sub

    Private Sub Load_MGF_File(sender As System.Object, e As System.EventArgs) Handles Button5.Click

        Dim openFileDialog2 As New OpenFileDialog()
        openFileDialog2.InitialDirectory = CurDir()
        openFileDialog2.Multiselect = False
        openFileDialog2.Filter = _
            "mgf files (*.mgf)|*.mgf|All files (*.*)|*.*"

        If openFileDialog2.ShowDialog() <> DialogResult.OK Then Exit Sub
        MGF_filename = openFileDialog2.FileName
        FileOpen(1, MGF_filename, OpenMode.Input)

        nprec = 0 : nl = 0
        Do While EOF(1) = False
            line = LineInput(1)
            nl = nl + 1
            ' The header must match exactly. The five lines after it are read by position, so they
            ' must come in this order with fixed-length prefixes.
            If line = "BEGIN IONS" Then
                nprec = nprec + 1
                ReDim Preserve pm(nprec), pi(nprec), pc(nprec), rt(nprec), sc(nprec), ps(nprec), p1(nprec)
                ' This is the byte position just after the header; Find_MSMS_L seeks here and
                ' skips five lines to reach the peak list.
                ps(nprec) = Seek(1)
                LineInput(1) : nl = nl + 1
                line = LineInput(1) : nl = nl + 1
                pm(nprec) = Val(Mid(line, 9))
                pi(nprec) = Val(Mid(line, InStr(line, " ") + 1))
                line = LineInput(1) : nl = nl + 1
                ' Only the character at position 8 is taken, so the charge must be a single digit.
                pc(nprec) = Val(Mid(line, 8, 1))
                line = LineInput(1) : nl = nl + 1
                rt(nprec) = Val(Mid(line, 13))
                line = LineInput(1) : nl = nl + 1
                sc(nprec) = Val(Mid(line, 7))
                ' Converts pm at charge pc to charge 1: pm = 500.5 with pc = 2 gives 1001 - H, and
                ' at pc = 1 it equals pm.
                p1(nprec) = pm(nprec) * pc(nprec) - H * (pc(nprec) - 1)
            End If
        Loop
        FileClose(1)

    End Sub

    Public Sub Find_N14N15()

        ' Flags are cleared once here but not between the three checkbox blocks, so a flag set in
        ' one block still counts in a later one.
        N14N15_Found = False : N14N15_1_Found = False : N14N15_2_Found = False : N14N15_3_Found = False
        nn1 = 0 : nn2 = 0 : nn = 0
        ' nn1 and nn2 sum ann over the character codes of each stretch, and the expected shifts
        ' scale linearly: nn1 = 3, nn2 = 2 gives dm = 5 * N14N15dm.
        For n1 As Integer = 1 To i
            nn1 = nn1 + ann(Asc(pr(k).prseq(j - 1 + n1)))
        Next
        For n2 As Integer = 1 To p
            nn2 = nn2 + ann(Asc(pr(r).prseq(q - 1 + n2)))
        Next
        nn = nn1 + nn2
        dm1 = N14N15dm * nn1
        dm2 = N14N15dm * nn2
        dm = N14N15dm * nn
        ' Each enabled block scans only the group holding entry ii, from ss to ss + np - 1, for a
        ' heavier entry whose mass gap matches a shift within dmasst and whose idx differs by less
        ' than intrt. Nothing is searched unless both stretches have a nonzero ann count.
        If CheckBox8.CheckState = CheckState.Checked Then
            If nn1 > 0 And nn2 > 0 Then
                For i1 = ss(sdx(ii)) To ss(sdx(ii)) + np(sdx(ii)) - 1
                    If mdx(i1) > mdx(ii) Then
                        ' This block needs a partner at the combined shift dm.
                        If Math.Abs(mdx(i1) - mdx(ii) - dm) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_3_Found = True
                        If N14N15_3_Found Then N14N15_Found = True : Exit For
                    End If
                Next
            End If
        End If
        If CheckBox7.CheckState = CheckState.Checked Then
            If nn1 > 0 And nn2 > 0 Then
                For i1 = ss(sdx(ii)) To ss(sdx(ii)) + np(sdx(ii)) - 1
                    If mdx(i1) > mdx(ii) Then
                        ' Here either single-stretch shift is enough.
                        If Math.Abs(mdx(i1) - mdx(ii) - dm1) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_1_Found = True
                        If Math.Abs(mdx(i1) - mdx(ii) - dm2) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_2_Found = True
                        If N14N15_1_Found Or N14N15_2_Found Then
                            N14N15_Found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        If CheckBox6.CheckState = CheckState.Checked Then
            If nn1 > 0 And nn2 > 0 Then
                For i1 = ss(sdx(ii)) To ss(sdx(ii)) + np(sdx(ii)) - 1
                    If mdx(i1) > mdx(ii) Then
                        If Math.Abs(mdx(i1) - mdx(ii) - dm1) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_1_Found = True
                        If Math.Abs(mdx(i1) - mdx(ii) - dm2) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_2_Found = True
                        If Math.Abs(mdx(i1) - mdx(ii) - dm) < dmasst And Math.Abs(idx(i1) - idx(ii)) < intrt Then N14N15_3_Found = True
                        ' The three shifts may be matched by different entries, because the flags
                        ' accumulate across the loop until all are set.
                        If N14N15_1_Found And N14N15_2_Found And N14N15_3_Found Then
                            N14N15_Found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    Private Function Find_MSMS_L() As Boolean

        MSMS_L_Found = False
        Dim dm As Double, m1 As Double
        ReDim clclm(4) : pn = 0
        ' Both tolerances are relative: mdx(ii) = 2000 with pt = 10 gives a window of 0.02. rtdx
        ' is multiplied by 60 to compare with rt.
        dm = mdx(ii) * pt / 1000000.0#
        m1 = rtdx(ii) * 60
        ' Every precursor is tested, so when several match, pn ends at the last one in file order.
        For i2 = 1 To nprec
            If Math.Abs(mdx(ii) - p1(i2)) < dm Then
                If Math.Abs(m1 - rt(i2)) < rtt Then
                    pn = i2
                    MSMS_L_Found = True
                End If
            End If
        Next
        If MSMS_L_Found Then
            ' File number 4 keeps this read apart from number 1; the file is reopened at the
            ' stored offset and the five header lines are skipped.
            FileOpen(4, MGF_filename, OpenMode.Input)
            Seek(4, ps(pn))
            For i2 = 1 To 5 : LineInput(4) : Next
            nl = 0
            ReDim frm(nl), fri(nl), frmt(nl)
            Do While EOF(4) = False
                line = LineInput(4)
                nl = nl + 1
                ' A line starting with E ends the block, and nl is stepped back so that line is
                ' not counted. Other lines must hold two space-separated numbers.
                If Mid(line, 1, 1) = "E" Then nl = nl - 1 : Exit Do
                ReDim Preserve frm(nl), fri(nl), frmt(nl)
                sl = Split(line, " ")
                frm(nl) = Val(sl(0))
                fri(nl) = Val(sl(1))
                ' Each peak gets its own tolerance, frt parts per million of its mass.
                frmt(nl) = frm(nl) * frt / 1000000.0#
            Loop
            nfr = nl
            FileClose(4)
            maxfri = 0 : tfri = 0
            ' maxfri and tfri stay 0 when the block has no peaks.
            For i1 = 1 To nfr
                If fri(i1) > maxfri Then maxfri = fri(i1)
                tfri = tfri + fri(i1)
            Next
        End If

        Return MSMS_L_Found

    End Function

    Private Sub Fragments_Match_L()

        ' Arrays are sized to the stretch lengths i and p, but only positions 1..i-1 and 1..p-1
        ' are filled, so a stretch of length 1 yields no ions.
        ReDim y1(i), b1(i), b1cl(i), y1cl(i), y2(p), b2(p), b2cl(p), y2cl(p)
        ReDim y1c(i), b1c(i), b1clc(i), y1clc(i), y2c(p), b2c(p), b2clc(p), y2clc(p)
        For i3 = 1 To i - 1
            ' prpm is used as a running total: b ions add H to the first i3 residues, and y ions
            ' take the total minus the first i - i3 and add H3O. The cl variants add CLM(CL) plus
            ' the other stretch's full mass and end groups.
            b1(i3) = pr(k).prpm(i3, j) + H
            y1(i3) = pr(k).prpm(i, j) - pr(k).prpm(i - i3, j) + H3O
            b1cl(i3) = pr(k).prpm(i3, j) + H + CLM(CL) + pr(r).prpm(p, q) + H + H2O
            y1cl(i3) = pr(k).prpm(i, j) - pr(k).prpm(i - i3, j) + H3O + CLM(CL) + pr(r).prpm(p, q) + H3O
        Next
        For i3 = 1 To p - 1
            b2(i3) = pr(r).prpm(i3, q) + H
            y2(i3) = pr(r).prpm(p, q) - pr(r).prpm(p - i3, q) + H3O
            b2cl(i3) = pr(r).prpm(i3, q) + H + CLM(CL) + pr(k).prpm(i, j) + H + H2O
            y2cl(i3) = pr(r).prpm(p, q) - pr(r).prpm(p - i3, q) + H3O + CLM(CL) + pr(k).prpm(i, j) + H3O
        Next
        ' fmc and fic accumulate over every charge and ion type, so a peak matching two ions, or
        ' one ion at two charges, is counted twice; frmm only records whether a peak matched at
        ' all.
        fmc = 0 : fic = 0 : ReDim frmm(nfr), frmms(nfr), clclm(4)
        ' Charges run from 1 to pc(pn), so pn must come from a successful Find_MSMS_L. Each mass M
        ' becomes (M + H*(z-1))/z, so M = 1001 at z = 2 gives (1001 + H)/2.
        For i4 = 1 To pc(pn)
            For i3 = 1 To i - 1
                b1c(i3) = (b1(i3) + H * (i4 - 1)) / i4
                y1c(i3) = (y1(i3) + H * (i4 - 1)) / i4
                b1clc(i3) = (b1cl(i3) + H * (i4 - 1)) / i4
                y1clc(i3) = (y1cl(i3) + H * (i4 - 1)) / i4
            Next
            For i3 = 1 To p - 1
                b2c(i3) = (b2(i3) + H * (i4 - 1)) / i4
                y2c(i3) = (y2(i3) + H * (i4 - 1)) / i4
                b2clc(i3) = (b2cl(i3) + H * (i4 - 1)) / i4
                y2clc(i3) = (y2cl(i3) + H * (i4 - 1)) / i4
            Next
            ' The four extra masses are built and tested only when CLcl1(CL) is nonzero, and
            ' clclm(1..4) records which of them matched.
            If CLcl1(CL) <> 0 Then
                m1clcl1 = (pr(k).prpm(i, j) + CLcl1(CL) + H2O + H + H * (i4 - 1)) / i4
                m1clcl2 = (pr(k).prpm(i, j) + CLcl2(CL) + H2O + H + H * (i4 - 1)) / i4
                m2clcl1 = (pr(r).prpm(p, q) + CLcl1(CL) + H2O + H + H * (i4 - 1)) / i4
                m2clcl2 = (pr(r).prpm(p, q) + CLcl2(CL) + H2O + H + H * (i4 - 1)) / i4
            End If
            For i2 = 1 To nfr
                If CLcl1(CL) <> 0 Then
                    If Math.Abs(m1clcl1 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True : clclm(1) = True
                    End If
                    If Math.Abs(m1clcl2 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True : clclm(2) = True
                    End If
                    If Math.Abs(m2clcl1 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True : clclm(3) = True
                    End If
                    If Math.Abs(m2clcl2 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True : clclm(4) = True
                    End If
                End If
                For i3 = 1 To i - 1
                    If Math.Abs(b1c(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(y1c(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(b1clc(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(y1clc(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                Next
                For i3 = 1 To p - 1
                    If Math.Abs(b2c(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(y2c(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(b2clc(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                    If Math.Abs(y2clc(i3) - frm(i2)) < frmt(i2) Then fmc = fmc + 1 : fic = fic + fri(i2) : frmm(i2) = True
                Next
            Next
        Next


    End Sub


End Class
