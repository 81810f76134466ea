Partial Public Class Form1

    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

#Region " DXMSMS Matching heavy SIH-peptides to MS/MS"
    Dim mdx(), pml() As Double
    Dim mdxm(), N14N15_Found As Boolean
    Dim nr() As Integer
    Dim ann() As Integer
    Dim ss() As Integer
    Dim a() As Double
    Dim CLde() As Double
    Dim CLi() As Double
    Dim n As Integer
    Dim nmax As Integer
    Dim nmm As Integer
    Dim npep As Integer
    Dim ndx As Integer
    Dim i5 As Integer
    Dim i6 As Integer
    Dim i8 As Integer
    Dim i5start As Integer
    Dim i5end As Integer
    Dim s4 As String
    Dim cmassmax As Double
    Dim cmasshmax As Double
    Dim masst As Double
    Dim mt As Double
    Dim se As Double
    Dim dmt As Double
    Dim dmasst As Double
    Dim irt As Double
    Dim intrt As Double
    Dim mdxmax As Double
    Dim H3O As Double
    Dim start As Date
    Dim filename2 As String
    Dim pepi(), pepj(), pepk() As Integer

    Private Sub Run(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Update_sequences() ' redefine protein sequences in accord with possible SILAC 15N modifications
        CL_Change()
        ListBox1.Items.Clear()

        If CheckBox4.CheckState = CheckState.Checked Then
            ' Drops the last 4 characters of filename2; "run1.csv" becomes "run1_DXMSMS.txt". The
            ' name must be at least 4 characters long.
            FileOpen(1, Mid(filename2, 1, Len(filename2) - 4) & "_DXMSMS.txt", OpenMode.Output)
        End If

        ' preparing master protein file rather than for each MSMS spectra
        ' calculating for each protein the arrays of possibilities prpm(ni,ci) and prpnn(ni,ci)
        For k = 1 To npr ' all proteins
            ' Clears the arrays from a previous click before they are resized with the new nmax.
            Erase pr(k).prpm
        Next
        ' 57 is the lightest residue mass, so this bounds the peptide length. For example, 3000
        ' left after CL and water gives Int(52.6)+1 = 53.
        nmax = Int((mdxmax - CLM(CL) - H2O) / (57)) + 1
        cmassmax = mdx(ndx) - CLM(CL) - H2O - H
        cmasshmax = cmassmax + H
        For k = 1 To npr ' all proteins
            ReDim pr(k).prpm(nmax, nr(k))
            ReDim pr(k).prpnn(nmax, nr(k))
            For j = 1 To nr(k)   ' all positions of the sequence
                ' Residue mass and nitrogen count tables are indexed by character code.
                pr(k).prpm(1, j) = a(Asc(pr(k).prseq(j)))
                pr(k).prpnn(1, j) = ann(Asc(pr(k).prseq(j)))
            Next
        Next
        ' adding proteins #npr+1, 2, 3 of one residue each for the possible modifications
        ReDim Preserve nr(npr + 3)
        For k = 1 To 3
            nr(npr + k) = 1
            ' Positions 0 and nr+1 of prseq hold "-" as terminal markers around the single
            ' residue.
            ReDim Preserve pr(npr + k).prseq(nr(npr + k) + 1), pr(npr + k).prpm(nmax, nr(npr + k)), pr(npr + k).prpnn(nmax, nr(npr + k))
            pr(npr + k).prseq(0) = "-"
            pr(npr + k).prseq(nr(npr + k) + 1) = "-"
        Next
        pr(npr + 1).prseq(1) = "O"
        pr(npr + 2).prseq(1) = "n"
        pr(npr + 3).prseq(1) = "i"
        pr(npr + 1).prpm(1, 1) = CLde(CL)
        pr(npr + 2).prpm(1, 1) = -0.98402
        pr(npr + 3).prpm(1, 1) = CLi(CL)
        pr(npr + 1).prpnn(1, 1) = 0
        pr(npr + 2).prpnn(1, 1) = 0
        pr(npr + 3).prpnn(1, 1) = 0
        npr = npr + 3

        For k = 1 To npr ' all proteins including extra ones
            For i = 2 To nmax ' peptide length
                For j = 1 To nr(k) - i + 1  ' all positions in proteins 
                    ' Length i is built from length i-1, so i must run upward. The one-residue
                    ' entries have nr = 1, so for them this loop never runs.
                    pr(k).prpm(i, j) = pr(k).prpm(i - 1, j) + pr(k).prpm(1, j + i - 1)   ' calculating peptide masses
                    pr(k).prpnn(i, j) = pr(k).prpnn(i - 1, j) + pr(k).prpnn(1, j + i - 1)   ' and nitrogen numbers with increasing (i) peptide length
                Next j
            Next i
        Next k

        ' creating list of sorted by DX_mass peptides with their Peptide positions   

        npep = 0  ' count all possible peptides from all proteins less than the maximum DX mass
        Dim LI As New List(Of Long)
        Dim ll As Long
        ' Skips the three added entries; they are placed by hand at pml(0..2) instead of through
        ' the sort.
        For kl As Long = 1 To npr - 3 ' all proteins
            For il As Long = 1 To nmax ' peptide length
                For jl As Long = 1 To nr(kl) - il + 1  ' all positions in proteins
                    ' Copies the Long loop counters into the shared i, j, k; the condition
                    ' functions take no arguments.
                    i = il
                    j = jl
                    k = kl
                    If DS_Condition() Then
                        If NMDS_Condition() Then
                            If CLS_Condition() Then
                                If pr(kl).prpm(il, jl) < cmasshmax Then
                                    ' Packs each peptide into one Long so that sorting orders by
                                    ' mass first, then length, start and protein. The fields fit
                                    ' only if protein < 10000, start < 10000, length < 100 and
                                    ' mass < about 92233. For example, mass 1234.56789, length 12,
                                    ' start 345 and protein 7 give 1234567891203450007.
                                    ll = Int(pr(kl).prpm(il, jl) * 100000)   ' mass value with 5 decimal digits as long integer 
                                    ll = (ll * 10000000000)         ' shifting the mass 10 digits to the left
                                    ll = ll + il * 100000000         ' adding the peptide length 
                                    ll = ll + jl * 10000         ' adding the peptide start position 
                                    ll = ll + kl            ' adding the protein number 
                                    LI.Add(ll) ' adding value to the list
                                    npep = npep + 1
                                End If
                            End If
                        End If
                    End If
                Next jl
            Next il
        Next kl
        ' List of masses with lengths, starts, proteins   
        LI.Sort()

        ' converting the list to masses and related peptide features arrays

        npep = npep + 3 ' 3 for empty protein peptides for three modifications

        ReDim pml(npep), pepi(npep), pepj(npep), pepk(npep)
        pml(0) = CLi(CL)
        pepi(0) = 1
        pepj(0) = 1
        pepk(0) = npr
        pml(1) = -0.98402
        pepi(1) = 1
        pepj(1) = 1
        pepk(1) = npr - 1
        pml(2) = CLde(CL)
        pepi(2) = 1
        pepj(2) = 1
        pepk(2) = npr - 2
        ' The arrays pml,pepi,pepj,pepk are the list of peptide with possible to achieve masses in increasing order
        For i1 = 3 To npep - 1
            ll = LI(i1 - 3) \ 10000000000   ' extract only the mass value 
            pml(i1) = ll / 100000     ' finalize the mass value from 5 digits integer to double mass
            ll = LI(i1 - 3) \ 10000000000
            pepi(i1) = (LI(i1 - 3) - ll * 10000000000) \ 100000000 ' peptide length
            ll = LI(i1 - 3) \ 100000000
            pepj(i1) = (LI(i1 - 3) - ll * 100000000) \ 10000 ' peptide start position
            ll = LI(i1 - 3) \ 10000
            pepk(i1) = LI(i1 - 3) - ll * 10000 ' protein number
        Next i1

        MsgBox(Str(npep) & " satisfying conditions peptides of length up to " & Str(nmax))
        ListBox1.Items.Add(Str(npep) & " satisfying conditions peptides.")
        ListBox1.Items.Add("Start time: " & TimeString)
        start = Now()

        ''''''''''''''''''''''''''''''''''''''''''''
        '''  1 identifying of all peptides based only on mass matching 
        i5start = 0
        i5end = npep - 1
        If CheckBox1.CheckState = CheckState.Checked Then
            i5start = 1 ' excluding H3O correction 
            i5end = 2 ' excluding CL corrections 
        End If
        If CheckBox2.CheckState = CheckState.Checked Then
            i5start = 0 ' exclusively H3O  corrections 
            i5end = 0
        End If

        ' With both boxes checked, this range replaces the two single-box ranges above.
        If CheckBox1.CheckState = CheckState.Checked And CheckBox2.CheckState = CheckState.Checked Then
            i5start = 0 ' excluding H3O and CL corrections
            i5end = 2
        End If
        nmm = 0
        For ii = 1 To ndx ' loop to all tested DX masses ii
            Dim ncount, llm, lnpep As Integer
            Dim dy, cmh, mh, cmh0 As Double
            ' se is in ppm; se = 5 scales the mass by 1.000005.
            mass = mdx(ii) * (1 + se / (1000000)) ' correction for overall average mass error se determined previously
            n = Int((mass - CLM(CL) - H2O) / (57)) + 1 ' approximate peptide length from DX mass minus H2O and CL masses
            ' Removes CLM once and H2O and H twice each.
            cmass = mass - CLM(CL) - H2O - H2O - H - H
            ' mt is in ppm; mass 2000 with mt 10 gives ±0.02.
            masst = mass / 1000000 * mt   ' the mass tolerance
            mdxm(ii) = False
            ' Identifying the first (lowest) peptide mass larger than cmass
            llm = npep - 1
            For i8 = 0 To npep - 1
                If pml(i8) > cmass Then
                    llm = i8
                    Exit For
                End If
            Next i8
            nm = 0
            lnpep = llm
            For i5 = i5start To i5end
                dy = pml(i5)
                cmh0 = cmass - masst - dy
                mh = cmass + masst - dy
                ' pml ascends, so once dy exceeds the remaining window every later i5 does too.
                ' Each pair is therefore taken once, with the lighter peptide as i5.
                If dy > mh Then Exit For
                ncount = 0
                ' Stops at 1, so slot 0 is never the second partner.
                For i6 = llm To 1 Step -1
                    cmh = pml(i6)
                    If cmh < mh Then
                        llm = i6
                        If cmh > cmh0 Then
                            If ncount = 0 Then lnpep = llm
                            ncount = ncount + 1
                            nm = nm + 1
                            mdxm(ii) = True
                        Else
                            ' Everything further down is lighter than the window. llm is reset to
                            ' the first (highest) match because a larger dy moves the window down
                            ' and the next scan can start there.
                            llm = lnpep
                            Exit For
                        End If
                    End If
                Next i6
            Next i5
            If nm = 0 Then
            Else
                nmm = nmm + 1
            End If
        Next ii

        ''''''''''''

        ListBox1.Items.Add("End time: " & TimeString)
        ListBox1.Items.Add("Run time: " & Now.Subtract(start).ToString("hh\:mm\:ss"))

        ListBox1.Items.Add("Number of masses matched by mass: " & Str(nmm) & " out of " & Str(ndx))
        MsgBox("Number of masses matched by mass: " & Str(nmm) & " out of " & Str(ndx))
        ' main DX MS/MS testing loop ii=1,ndx
        ListBox1.Items.Add("Start time: " & TimeString)
        start = Now()
        nmm = 0
        For ii = 1 To ndx ' loop to all tested DX masses ii
            Dim ncount, llm, lnpep As Integer
            Dim dy, cmh, mh, cmh0 As Double
            mass = mdx(ii) * (1 + se / (1000000)) ' correction for overall average mass error se determined previously
            n = Int((mass - CLM(CL) - H2O) / (57)) + 1 ' approximate peptide length from DX mass minus H2O and CL masses
            cmass = mass - CLM(CL) - H2O - H2O - H - H
            masst = mass / 1000000 * mt   ' mass tolerance
            dmasst = mass / 1000000 * dmt
            ' irt is a percentage of idx; irt 20 and idx 5000 give 1000.
            intrt = irt / 100 * idx(ii)
            nm = 0

            ' Identifying the first (lowest) peptide mass larger than cmass
            llm = npep - 1
            For i8 = 0 To npep - 1
                If pml(i8) > cmass Then
                    llm = i8
                    Exit For
                End If
            Next i8
            lnpep = llm

            For i5 = i5start To i5end ' cycle through pml's with mass below the specified cmass
                dy = pml(i5)
                cmh0 = cmass - masst - dy
                mh = cmass + masst - dy
                If dy > mh Then Exit For
                ncount = 0
                For i6 = llm To 1 Step -1
                    ' scanning down through pml( from llm
                    cmh = pml(i6)
                    If cmh < mh Then
                        llm = i6
                        If cmh > cmh0 Then  ' match criterion: cmh0 < cmh < mh
                            If ncount = 0 Then lnpep = llm
                            ncount = ncount + 1
                            i = pepi(i5)
                            j = pepj(i5)
                            k = pepk(i5)
                            p = pepi(i6)
                            q = pepj(i6)
                            r = pepk(i6)
                            ' The second pass tests only masses flagged by the mass-only first
                            ' pass.
                            If mdxm(ii) Then
                                Find_N14N15()
                                If N14N15_Found Then
                                    nm = nm + 1
                                    If i > 0 Then
                                        If Find_MSMS_L() Then
                                            Fragments_Match_L()
                                            If CheckBox9.CheckState = CheckState.Checked Then Fragments_Match_H()
                                        End If
                                        Output()
                                    End If
                                End If
                            End If
                        Else ' match criterion not satisfied
                            llm = lnpep ' restore llm
                            Exit For
                        End If
                    End If
                Next i6
            Next i5

            If nm = 0 Then
                s4 = Format(ii, "#####") & " " & vbTab & Format(mdx(ii), "######.00")
                If Find_MSMS_L() Then
                    s4 = s4 & "  ."
                Else
                    s4 = s4 & vbTab
                End If
                ' Only masses with no accepted match are written to the report.
                If CheckBox4.CheckState = CheckState.Checked Then PrintLine(1, ldx(ii))
            Else
                nmm = nmm + 1
            End If
        Next ii
        ListBox1.Items.Add("check is completed")
        ListBox1.Items.Add(Str(nmm) & " masses were matched")
        ListBox1.Items.Add("End time: " & TimeString)
        ListBox1.Items.Add("Run time: " & Now.Subtract(start).ToString("hh\:mm\:ss"))
        If CheckBox4.CheckState = CheckState.Checked Then
            FileClose(1)
        End If

        If CheckBox4.CheckState = CheckState.Checked Then MsgBox("Total list is written to file: " & Mid(filename2, 1, Len(filename2) - 4) & "_DXMSMS.txt")
    End Sub
#End Region
End Class
