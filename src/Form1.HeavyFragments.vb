' Scores one candidate pair of linked peptides against a list of measured fragments by predicting
' their fragment m/z values and counting how many measured fragments lie within tolerance.
' Fragments_Match_H reads shared form fields as its inputs: pr(k) with length i and column j,
' pr(r) with length p and column q, the linker index CL, the charge limit pc(pn), and the measured
' arrays frm, fri and frmt. It first builds singly charged b and y masses, then divides them by
' each charge from 1 to pc(pn), then compares every result with every measured fragment. Matches
' only increase fmc and fic and set frmm and clclm to True, so the caller must size and reset
' these before each call.
Partial Public Class Form1

    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Indexed by CL: CLM(CL) is added to a fragment that still carries the partner peptide, and
    ''' CLcl1(CL) = 0 switches off the whole-peptide checks below.
    ''' </summary>
    Dim CLM() As Double
    Dim CLcl1() As Double
    Dim CLcl2() As Double
    Dim frm() As Double
    Dim fri() As Double
    Dim frmt() As Double
    ''' <summary>
    ''' Measured fragments are read from index 1 to nfr, so frm, fri, frmt and frmm need at least
    ''' nfr + 1 elements.
    ''' </summary>
    Dim nfr As Integer
    Dim pn As Integer
    ''' <summary>
    ''' fmc counts matches and fic sums the matched intensities fri; this file never resets them.
    ''' </summary>
    Dim fmc As Integer
    Dim i As Integer
    Dim i2 As Integer
    Dim i3 As Integer
    Dim i4 As Integer
    Dim j As Integer
    Dim k As Integer
    Dim p As Integer
    Dim q As Integer
    Dim r As Integer
    Dim fic As Double
    Dim m1clcl1 As Double
    Dim m1clcl2 As Double
    Dim m2clcl1 As Double
    Dim m2clcl2 As Double
    ''' <summary>
    ''' frmm(i2) records that fragment i2 matched at least one prediction; clclm(1) to clclm(4)
    ''' record which of the four whole-peptide masses matched.
    ''' </summary>
    Dim frmm() As Boolean
    Dim clclm() As Boolean
    ''' <summary>
    ''' Added once per count taken from prpnn, so a residue range with 3 counts shifts by 3 *
    ''' N14N15dm.
    ''' </summary>
    Dim N14N15dm As Double
    Dim CL As Integer
    Dim d As Double
    Dim pc() As Integer
    Dim y1() As Double
    Dim y2() As Double
    Dim b1() As Double
    Dim b2() As Double
    Dim b1cl() As Double
    Dim b2cl() As Double
    Dim y1cl() As Double
    Dim y2cl() As Double
    Dim y1c() As Double
    Dim y2c() As Double
    Dim b1c() As Double
    Dim b2c() As Double
    Dim b1clc() As Double
    Dim b2clc() As Double
    Dim y1clc() As Double
    Dim y2clc() As Double
    Dim pr() As protein
    Dim line, rts, MGF_filename, filename1, ppms, CLN, c As String
    Dim sl(), pns() As String
    Dim nl, nprec, ns, nn1, nn2, nn, maxL As Integer
    Dim np(), sdx(), sc() As Integer
    Dim ps() As Long
    Dim pm(), pi(), rt(), p1() As Double
    Dim pt, rtt, frt, dm, dm1, dm2 As Double
    Dim N14N15_1_Found, N14N15_2_Found, N14N15_3_Found As Boolean


Private Sub Fragments_Match_H()
        ' ReDim without Preserve zeroes these arrays on every call; only indices 1 to i-1 and 1 to
        ' p-1 are filled and read.
        ReDim y1(i), b1(i), b1cl(i), y1cl(i)
        ReDim y2(p), b2(p), b2cl(p), y2cl(p)
        ReDim y1c(i), b1c(i), b1clc(i), y1clc(i)
        ReDim y2c(p), b2c(p), b2clc(p), y2clc(p)
        ' b1(i3), b1cl(i3), y1(i3), y1cl(i3) are the b and y ions with and without internal CLs...
        'for the light (pr[k]) peptide in pm ...
        If CheckBox8.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Then
            ' prpm(n, j) is treated as the cumulative mass of the first n residues: b takes the
            ' first i3, and y takes prpm(i) - prpm(i-i3), the last i3. For i = 5 and i3 = 2, y
            ' uses prpm(5,j) - prpm(3,j).
            For i3 = 1 To i - 1
                b1(i3) = pr(k).prpm(i3, j) + H + N14N15dm * pr(k).prpnn(i3, j)
                y1(i3) = (pr(k).prpm(i, j) - pr(k).prpm(i - i3, j)) + H3O + N14N15dm * (pr(k).prpnn(i, j) - pr(k).prpnn(i - i3, j))
                ' The cl variants add CLM(CL) and the whole partner peptide, including its own end
                ' groups and shift, to the same fragment.
                b1cl(i3) = pr(k).prpm(i3, j) + H + CLM(CL) + pr(r).prpm(p, q) + H + H2O + N14N15dm * (pr(k).prpnn(i3, j) + pr(r).prpnn(p, q))
                y1cl(i3) = (pr(k).prpm(i, j) - pr(k).prpm(i - i3, j)) + H3O + CLM(CL) + pr(r).prpm(p, q) + H3O + N14N15dm * (pr(k).prpnn(i, j) - pr(k).prpnn(i - i3, j) + pr(r).prpnn(p, q))
            Next i3
            ' and for the heavy (pr[r]) peptides in pm....
            For i3 = 1 To p - 1
                b2(i3) = pr(r).prpm(i3, q) + H + N14N15dm * pr(r).prpnn(i3, q)
                y2(i3) = (pr(r).prpm(p, q) - pr(r).prpm(p - i3, q)) + H3O + N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(p - i3, q))
                b2cl(i3) = pr(r).prpm(i3, q) + H + CLM(CL) + pr(k).prpm(i, j) + H + H2O + N14N15dm * (pr(r).prpnn(i3, q) + pr(k).prpnn(i, j))
                y2cl(i3) = (pr(r).prpm(p, q) - pr(r).prpm(p - i3, q)) + H3O + CLM(CL) + pr(k).prpm(i, j) + H3O + N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(p - i3, q) + pr(k).prpnn(i, j))
            Next i3
        End If
        ' Runs after the first block, so when both are enabled these values overwrite it. Here
        ' pr(k) residues never get the N14N15dm shift, while pr(r) residues keep theirs.
        If CheckBox7.CheckState = CheckState.Checked Then
            'to accont for the cases where the two CL's interfere with each other which causes b and y ions to be smaller than 
            'in that case b1cl(i3) containes one CL but not the other one....
            'CLcl2(CL) if calculated with 7 h
            For i3 = 1 To i - 1
                b1(i3) = pr(k).prpm(i3, j) + H
                y1(i3) = (pr(k).prpm(i, j) - pr(k).prpm(i - i3, j)) + H3O
                b1cl(i3) = pr(k).prpm(i3, j) + H + CLM(CL) + pr(r).prpm(p, q) + H + H2O + N14N15dm * pr(r).prpnn(p, q)
                y1cl(i3) = (pr(k).prpm(i, j) - pr(k).prpm(i - i3, j)) + H3O + CLM(CL) + pr(r).prpm(p, q) + H3O + N14N15dm * pr(r).prpnn(p, q)
            Next i3
            ' and for the heavy (pr[r]) peptides in pm....
            For i3 = 1 To p - 1
                b2(i3) = pr(r).prpm(i3, q) + H + N14N15dm * pr(r).prpnn(i3, q)
                y2(i3) = (pr(r).prpm(p, q) - pr(r).prpm(p - i3, q)) + H3O + N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(p - i3, q))
                b2cl(i3) = pr(r).prpm(i3, q) + H + CLM(CL) + pr(k).prpm(i, j) + H + H2O + N14N15dm * (pr(r).prpnn(i3, q))
                y2cl(i3) = (pr(r).prpm(p, q) - pr(r).prpm(p - i3, q)) + H3O + CLM(CL) + pr(k).prpm(i, j) + H3O + N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(p - i3, q))
            Next i3
        End If
        'i4 is the charge state of the peptide....
        For i4 = 1 To pc(pn)
            For i3 = 1 To i - 1
                b1c(i3) = (b1(i3) + H * (i4 - 1)) / i4
                y1c(i3) = (y1(i3) + H * (i4 - 1)) / i4
                b1clc(i3) = (b1cl(i3) + H * (i4 - 1)) / i4
                y1clc(i3) = (y1cl(i3) + H * (i4 - 1)) / i4
            Next i3
            For i3 = 1 To p - 1
                b2c(i3) = (b2(i3) + H * (i4 - 1)) / i4
                y2c(i3) = (y2(i3) + H * (i4 - 1)) / i4
                b2clc(i3) = (b2cl(i3) + H * (i4 - 1)) / i4
                y2clc(i3) = (y2cl(i3) + H * (i4 - 1)) / i4
            Next i3
            'Finally to take into account the false CL's on termal K amino acids........
            If CLcl1(CL) <> 0 Then
                ' These are whole-peptide masses plus CLcl1 or CLcl2, shifted as the blocks above
                ' shift them: pr(r) always, pr(k) only when CheckBox7 is not checked.
                m1clcl1 = (pr(k).prpm(i, j) + CLcl1(CL) + H2O + H + If(CheckBox7.CheckState = CheckState.Checked, 0, N14N15dm * pr(k).prpnn(i, j)) + H * (i4 - 1)) / i4
                m1clcl2 = (pr(k).prpm(i, j) + CLcl2(CL) + H2O + H + If(CheckBox7.CheckState = CheckState.Checked, 0, N14N15dm * pr(k).prpnn(i, j)) + H * (i4 - 1)) / i4
                m2clcl1 = (pr(r).prpm(p, q) + CLcl1(CL) + H2O + H + N14N15dm * pr(r).prpnn(p, q) + H * (i4 - 1)) / i4
                m2clcl2 = (pr(r).prpm(p, q) + CLcl2(CL) + H2O + H + N14N15dm * pr(r).prpnn(p, q) + H * (i4 - 1)) / i4
            End If
            ' Every fragment is tested against every prediction at this charge, so one fragment
            ' can add to fmc and fic several times across ions and charges, while frmm marks it
            ' only once.
            For i2 = 1 To nfr
                If CLcl1(CL) <> 0 Then
                    ' The test is strict, so a difference exactly equal to frmt(i2) is not a
                    ' match; frmt gives each fragment its own tolerance in the units of frm.
                    If Math.Abs(m1clcl1 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                        clclm(1) = True
                    End If
                    If Math.Abs(m1clcl2 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                        clclm(2) = True
                    End If
                    If Math.Abs(m2clcl1 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                        clclm(3) = True
                    End If
                    If Math.Abs(m2clcl2 - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                        clclm(4) = True
                    End If
                End If
                ' Covers fragments of pr(k) with 1 to i-1 residues, both without and with the
                ' attached partner.
                For i3 = 1 To i - 1
                    If Math.Abs(b1c(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(y1c(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(b1clc(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(y1clc(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                Next i3
                ' The same four ion types for pr(r) fragments with 1 to p-1 residues.
                For i3 = 1 To p - 1
                    If Math.Abs(b2c(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(y2c(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(b2clc(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                    If Math.Abs(y2clc(i3) - frm(i2)) < frmt(i2) Then
                        fmc = fmc + 1
                        fic = fic + fri(i2)
                        frmm(i2) = True
                    End If
                Next i3
            Next i2
        Next i4
    End Sub
End Class
