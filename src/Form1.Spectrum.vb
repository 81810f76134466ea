' Draws a spectrum view for the row picked in ListBox1. The row's fields give two sequence ranges,
' and two calls run before anything is shown: Find_MSMS_L and Fragments_Match_L. When Find_MSMS_L
' returns True, a new window gets three parts: a list of the MGF lines read from position ps(pn),
' a read-only table of computed values for each i4 with matched values colored red, and a plot
' drawn into the window's background bitmap. The table loops write a label into frmms for each
' matched peak, and the plot reads frmms afterwards, so the table must be built before peaks are
' labeled. With CheckBox9 checked, Fragments_Match_H runs and extra 15N tables follow, after which
' matched peaks are drawn again.
Partial Public Class Form1

    Public Sub drawR(ByVal sender As System.Object, ByVal e1 As System.EventArgs) Handles Button6.Click

        Dim us1 As Double, us2 As Double, os1 As Double, os2 As Double, ds1 As Double, ds2 As Double, ts1 As Double, ts2 As Double
        Dim st() As String
        Dim lbl As String
        Dim ax1 As Integer, ax2 As Integer, ay1 As Integer, ay2 As Integer
        Dim s1 As String, s2 As String, s3 As String, s4 As String, s5 As String, s6 As String
        Dim sb As String, sb2 As String, ss As String, seq1 As String
        Dim lt As Integer, l1 As Integer, fmax As Integer

        ' Nothing happens without a selection, and no window is created.
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim form2 As New Form

        Dim msmsList As New ListBox
        Dim msmsList2 As New ListBox

        ' ltx and lty are the left and top margins in pixels. The list position, the table
        ' position and every plot coordinate below are built from them.
        ltx = 20
        lty = 20
        ' The form-level variable line holds the selected row here and is reused below for the
        ' lines read from the file.
        line = ListBox1.SelectedItem

        ' Runs of spaces are squeezed to single spaces so that Split yields fixed field positions.
        ' The selected row must then have at least 14 fields, since index 13 is read.
        Do While (InStr(1, line, "  ", CompareMethod.Binary) <> 0)
            line = Replace(line, "  ", " ")
        Loop


        sl = Split(line, " ")
        ' Val turns a numeric field into a number and yields 0 for text that does not start with
        ' digits. ppms stays text and is printed unchanged in each header line.
        ii = Val(sl(0))
        ppms = sl(6)

        k = Val(sl(9))
        ' Field 10 is a range written as "start-end" and must contain "-", since st(1) is read. j
        ' takes the start and i the count of positions, so "12-18" gives j = 12 and i = 18 - 12 +
        ' 1 = 7.
        st = Split(sl(10), "-")
        j = Val(st(0))
        i = Val(st(1)) - j + 1

        r = Val(sl(12))
        ' Fields 12 and 13 describe the second sequence the same way: r, then q as its start and p
        ' as its count.
        st = Split(sl(13), "-")
        q = Val(st(0))
        p = Val(st(1)) - q + 1

        ' Everything up to the Else runs only when Find_MSMS_L returns True. Otherwise only a
        ' message is shown, and form2, already created above, is never displayed.
        If (Find_MSMS_L()) Then


            ' Fragments_Match_L runs before the table and the plot, both of which read nfr, frm,
            ' frmt, fri and frmm.
            Fragments_Match_L()


            form2.Text = "MS/MS spectrum view"
            form2.Width = 950
            form2.Height = 800
            form2.Show()

            form2.Controls.Add(msmsList)
            msmsList.Location = New Point(770, lty)
            msmsList.Width = 150
            msmsList.Height = 740
            ' The list uses a fixed-width font, like the table below.
            msmsList.Font = New System.Drawing.Font("Courier New", 8.25)
            msmsList.HorizontalScrollbar = True

            ' File number 4 is opened on MGF_filename for input. Seek moves to the position stored
            ' in ps(pn), counted from byte 1.
            FileOpen(4, MGF_filename, OpenMode.Input, OpenAccess.Default)
            Seek(4, ps(pn))


            ' Lines are added to the list up to and including the first one that starts with "E".
            ' If no line does, reading stops at end of file. Either way the file is closed before
            ' the table is built.
            Do While (Not EOF(4))
                line = LineInput(4)
                msmsList.Items.Add(line)
                If (Mid(line, 1, 1) = "E") Then
                    Exit Do
                End If
            Loop
            FileClose(4)


            ' The table sits below the plot area, at y = 450, and left of the list. Its
            ' fixed-width font is what makes the character offsets used for highlighting line up
            ' with the columns.
            Dim rc As New RichTextBox
            form2.Controls.Add(rc)
            rc.Location = New Point(ltx, 450)
            rc.Width = 730
            rc.Height = 300
            rc.Font = New System.Drawing.Font("Courier New", 8.25)
            rc.Multiline = True
            rc.ReadOnly = True

            ' fmax is the larger of the two counts, so the rows reach the end of the longer
            ' sequence. The shorter side is filled with spaces once pos reaches its count.
            fmax = Math.Max(i, p)
            ' l1 is the width, in characters, to which every number in the rows is padded on the
            ' left.
            l1 = 9
            rc.Clear()
            ' One block is written for each i4 from 1 to pc(pn). Every value in a block adds H
            ' once more for each step of i4 above 1 and then divides by i4, matching the "+i4"
            ' shown in its header.
            For i4 = 1 To pc(pn)

                ' The header line sums both full values, CLM(CL), H2O twice and H twice, then adds
                ' H*(i4-1) and divides by i4. With i4 = 2 the sum gains one more H and is halved.
                rc.AppendText(Format((pr(k).prpm(i, j) + pr(r).prpm(p, q) + CLM(CL) + H2O + H2O + H + H + H * (i4 - 1)) / i4, "######.00000") + "  +" + Format(i4, "#") + "  " + ppms + " ppm " + vbNewLine)
                seq1 = ""
                For n As Integer = 1 To i
                    seq1 = seq1 + pr(k).prseq(j - 1 + n)
                Next
                ' The range is wrapped by the entry before it and the entry after it, each in
                ' parentheses, so prseq of pr(k) must hold entries at j - 1 and j + i. The line
                ' ends with k and the first and last positions, j to j + i - 1.
                seq1 = "(" + pr(k).prseq(j - 1) + ")" + seq1 + "(" + pr(k).prseq(j + i) + ")  " + Format(k, "###") + "  " + Format(j, "###") + "-" + Format(j + i - 1, "###")

                ' The two extra values are only computed and printed when CLcl1(CL) is above zero.
                ' Otherwise the line carries just the sequence and positions, and the matching
                ' below is skipped for it.
                If (CLcl1(CL) > 0) Then
                    m1clcl1 = (pr(k).prpm(i, j) + CLcl1(CL) + H2O + H + H * (i4 - 1)) / i4
                    m1clcl2 = (pr(k).prpm(i, j) + CLcl2(CL) + H2O + H + H * (i4 - 1)) / i4
                    seq1 = seq1 + "  " + Format(m1clcl1, "######.00") + "  " + Format(m1clcl2, "######.00")
                End If
                rc.AppendText(seq1 + vbNewLine)
                ' lt is the text length just after this line and its line break, so the offsets
                ' below count back from its end. The box keeps a line break as one character. For
                ' values with four integer digits such as "1234.56", lt - 17 covers the first
                ' value and the space after it, and lt - 9 covers the space before the second
                ' value and that value.
                lt = rc.TextLength
                If (CLcl1(CL) > 0) Then
                    For i2 = 1 To nfr
                        ' A peak i2 is matched when its frm lies within its own tolerance frmt(i2)
                        ' of a computed value. A later match for the same peak overwrites its
                        ' label in frmms, so the last matching test wins.
                        If (Math.Abs(m1clcl1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt - 17, 8)
                            rc.SelectionColor = Color.Red
                            ' Labels read like "1clcl1+2": the leading 1 marks the first sequence
                            ' (2 marks the second), followed by "+" and i4.
                            frmms(i2) = "1clcl1+" + Trim(Str(i4))

                        End If
                        If (Math.Abs(m1clcl2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt - 9, 8)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "1clcl2+" + Trim(Str(i4))
                        End If

                    Next

                End If
                seq1 = ""
                For n As Integer = 1 To p
                    seq1 = seq1 + pr(r).prseq(q - 1 + n)
                Next
                ' The second sequence line is built the same way from r, q and p, so prseq of
                ' pr(r) must hold entries at q - 1 and q + p.
                seq1 = "(" + pr(r).prseq(q - 1) + ")" + seq1 + "(" + pr(r).prseq(q + p) + ")  " + Format(r, "###") + "  " + Format(q, "###") + "-" + Format(q + p - 1, "###")

                If (CLcl1(CL) > 0) Then
                    m2clcl1 = (pr(r).prpm(p, q) + CLcl1(CL) + H2O + H + H * (i4 - 1)) / i4
                    m2clcl2 = (pr(r).prpm(p, q) + CLcl2(CL) + H2O + H + H * (i4 - 1)) / i4
                    seq1 = seq1 + "  " + Format(m2clcl1, "######.00") + "  " + Format(m2clcl2, "######.00")
                End If
                rc.AppendText(seq1 + vbNewLine)
                ' lt is reset after the second sequence line. The highlights that follow then
                ' address that line, and from the first row on, lt marks the start of the current
                ' row.
                lt = rc.TextLength

                If (CLcl1(CL) > 0) Then
                    For i2 = 1 To nfr
                        If (Math.Abs(m2clcl1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt - 17, 8)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2clcl1+" + Trim(Str(i4))
                        End If
                        If (Math.Abs(m2clcl2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt - 9, 8)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2clcl2+" + Trim(Str(i4))
                        End If

                    Next
                End If

                ' Row pos splits each sequence after its first pos positions. With fmax = 1 no
                ' rows are written.
                For pos As Integer = 1 To fmax - 1

                    If (pos < i) Then
                        ' us1 and ds1 split the first sequence's value at pos: prpm(pos, j) is the
                        ' leading part, and prpm(i, j) - prpm(pos, j) is the rest, which also
                        ' gains H2O. us2 and ds2 add CLM(CL) plus the full second value, with its
                        ' H2O and H, to each part.
                        us1 = (pr(k).prpm(pos, j) + H + H * (i4 - 1)) / i4
                        us2 = (pr(k).prpm(pos, j) + H + CLM(CL) + pr(r).prpm(p, q) + H2O + H + H * (i4 - 1)) / i4
                        ds1 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + H * (i4 - 1)) / i4
                        ds2 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + CLM(CL) + pr(r).prpm(p, q) + H + H2O + H * (i4 - 1)) / i4
                        s1 = Format(pos, "###")
                        ' The position number is padded right to 3 characters, so pos = 7 gives "7
                        ' ". s3 holds the remaining count i - pos, padded the same way.
                        s1 = s1 + Space(3 - Len(s1))
                        s3 = Format(i - pos, "###")
                        s3 = s3 + Space(3 - Len(s3))
                        s2 = Format(us1, "######.00")
                        ' Numbers are padded left to l1 characters, so "523.27" gets three spaces
                        ' and every value takes 9 columns.
                        s2 = Space(l1 - Len(s2)) + s2
                        s5 = Format(us2, "######.00")
                        s5 = Space(l1 - Len(s5)) + s5

                        s6 = Format(ds1, "######.00")
                        s6 = Space(l1 - Len(s6)) + s6
                        s4 = Format(ds2, "######.00")
                        s4 = Space(l1 - Len(s4)) + s4
                        ' Assuming one-character prseq entries, the left half is 48 characters
                        ' wide. "b" is at 0, pos at 1-3, a residue at 4, us1 at 5-13 and us2 at
                        ' 14-22. "  y" is at 23-25, i - pos at 26-28, a residue at 29, ds1 at
                        ' 30-38 and ds2 at 39-47. The highlight offsets lt + 5, 14, 30 and 39
                        ' depend on this layout.
                        sb = "b" + s1 + pr(k).prseq(j - 1 + pos) + s2 + s5 + "  y" + s3 + pr(k).prseq(j + pos) + s6 + s4
                    Else
                        ' Once pos has passed the first sequence, 48 spaces keep the second half
                        ' at the same columns.
                        sb = Space(48)
                    End If
                    If (pos < p) Then
                        ' os1, os2, ts1 and ts2 are built like us1, us2, ds1 and ds2 but for
                        ' pr(r), with the roles of the two sequences swapped.
                        os1 = (pr(r).prpm(pos, q) + H + H * (i4 - 1)) / i4
                        os2 = (pr(r).prpm(pos, q) + H + CLM(CL) + pr(k).prpm(i, j) + H2O + H + H * (i4 - 1)) / i4
                        ts1 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + H * (i4 - 1)) / i4
                        ts2 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + CLM(CL) + pr(k).prpm(i, j) + H + H2O + H * (i4 - 1)) / i4
                        s1 = Format(pos, "###")
                        s1 = s1 + Space(3 - Len(s1))
                        s3 = Format(p - pos, "###")
                        s3 = s3 + Space(3 - Len(s3))
                        s2 = Format(os1, "######.00")
                        s2 = Space(l1 - Len(s2)) + s2
                        s5 = Format(os2, "######.00")
                        s5 = Space(l1 - Len(s5)) + s5

                        s6 = Format(ts1, "######.00")
                        s6 = Space(l1 - Len(s6)) + s6
                        s4 = Format(ts2, "######.00")
                        s4 = Space(l1 - Len(s4)) + s4

                        ' The right half starts at column 48 with four spaces and "b". This puts
                        ' os1 at 57, os2 at 66, ts1 at 82 and ts2 at 91 within the row, which are
                        ' the offsets used for highlighting.
                        sb2 = "    b" + s1 + pr(r).prseq(q - 1 + pos) + s2 + s5 + "  y" + s3 + pr(r).prseq(q + pos) + s6 + s4

                    Else
                        ' When pos has passed the second sequence, spaces take the place of its
                        ' half of the row.
                        sb2 = Space(64)
                    End If

                    ss = sb + sb2
                    rc.AppendText(ss + vbNewLine)

                    ' Every peak is tested against the predicted values of each peptide that this
                    ' row reaches. frmt(i2) is the peak's own tolerance.
                    For i2 = 1 To nfr
                        ' The pos < i and pos < p tests stop values left over from an earlier row
                        ' or block from matching after a sequence has run out. rc.Select uses lt,
                        ' which still marks the start of this row because lt is only moved after
                        ' the loop.
                        If (pos < i And Math.Abs(us1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 5, 9)
                            rc.SelectionColor = Color.Red
                            ' Labels read like "1b3+2": the sequence, the kind, the count of
                            ' positions (pos for b, the remainder for y), "+" and i4.
                            frmms(i2) = "1b" + Trim(Str(pos)) + "+" + Trim(Str(i4))

                        End If
                        If (pos < i And Math.Abs(us2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 14, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "1bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4))
                        End If

                        If (pos < i And Math.Abs(ds1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 30, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "1y" + Trim(Str(i - pos)) + "+" + Trim(Str(i4))
                        End If
                        If (pos < i And Math.Abs(ds2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 39, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "1ycl" + Trim(Str(i - pos)) + "+" + Trim(Str(i4))
                        End If

                        If (pos < p And Math.Abs(os1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 57, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2b" + Trim(Str(pos)) + "+" + Trim(Str(i4))
                        End If
                        If (pos < p And Math.Abs(os2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 66, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4))
                        End If

                        If (pos < p And Math.Abs(ts1 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 82, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2y" + Trim(Str(p - pos)) + "+" + Trim(Str(i4))
                        End If
                        If (pos < p And Math.Abs(ts2 - frm(i2)) < frmt(i2)) Then
                            rc.Select(lt + 91, 9)
                            rc.SelectionColor = Color.Red
                            frmms(i2) = "2ycl" + Trim(Str(p - pos)) + "+" + Trim(Str(i4))
                        End If

                    Next
                    ' lt moves to the end of the row just added, which is where the next row
                    ' starts.
                    lt = rc.TextLength

                Next

                ' A blank line separates the blocks of successive i4 values.
                rc.AppendText(vbNewLine)
            Next

            AddHandler form2.MouseDown, AddressOf form2_MouseDown
            AddHandler form2.MouseUp, AddressOf form2_MouseUp

            Dim myFont As New System.Drawing.Font("Courier New", 8.25)
            Dim myGraph As Graphics

            ' The plot is drawn into the window's background image, which every repaint shows
            ' again. Zoom and shift redraw into the image of the last window shown.
            myForms.SpectrumForm = form2
            ' ImageLayout.None draws the bitmap at the top-left without scaling, so pixel
            ' positions in the bitmap match the client area.
            form2.BackgroundImageLayout = ImageLayout.None
            form2.BackgroundImage = New Bitmap(form2.ClientSize.Width, form2.ClientSize.Height)
            myGraph = Graphics.FromImage(form2.BackgroundImage)

            ' The horizontal axis runs 730 pixels along y = lty + 400 = 420. The vertical axis
            ' runs from the top margin down to it, giving intensities 400 pixels of height.
            myGraph.DrawLine(Pens.Black, ltx, 400 + lty, 730 + ltx, 400 + lty)
            myGraph.DrawLine(Pens.Black, ltx, lty, ltx, 400 + lty)
            ' The top of the vertical axis is labeled with maxfri. Str adds a leading space for
            ' positive values, and everything from the decimal point on is cut, so 1523.7 becomes
            ' " 1523".
            lbl = Str(maxfri)
            pp = InStr(lbl, ".")
            If (pp > 0) Then
                lbl = Mid(lbl, 1, pp - 1)
            End If
            myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Black, ltx, lty)


            ' The x scale is based on maxfrm, the largest frm. With no peaks it stays 0, and the
            ' drawing loop below does not run.
            maxfrm = 0
            For i1 = 1 To nfr
                If (frm(i1) > maxfrm) Then
                    maxfrm = frm(i1)
                End If
            Next

            For i1 = 1 To nfr
                ' Both position and height are scaled to the largest values. With frm = 500 and
                ' maxfrm = 1000, ax1 = 20 + 365 = 385. With fri = 50 and maxfri = 200, the line
                ' runs from y = 420 up to 420 - 100 = 320.
                ax1 = ltx + Math.Round(frm(i1) * 730 / maxfrm)
                ax2 = ax1
                ay1 = lty + 400
                ay2 = lty + 400 - (fri(i1) * 400 / maxfri)


                ' Peaks flagged in frmm are drawn red, and all others black.
                If (frmm(i1) = True) Then

                    myGraph.DrawLine(Pens.Red, ax1, ay1, ax2, ay2)
                    ' Only red lines reaching above y = 380, that is more than 40 pixels tall, get
                    ' labels. The value is cut to two decimals: "123.4567" has its point at 4, so
                    ' Mid keeps "123.45". The frmms label is drawn 10 pixels above the value.
                    If (ay2 < 380) Then
                        lbl = Trim(Str(frm(i1)))
                        pp = InStr(lbl, ".")
                        If (pp > 0) Then
                            lbl = Mid(lbl, 1, pp + 2)
                        End If
                        myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Red, ax2, ay2 - 12)
                        lbl = frmms(i1)
                        myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Red, ax2, ay2 - 22)
                    End If

                Else
                    myGraph.DrawLine(Pens.Black, ax1, ay1, ax2, ay2)

                End If

            Next

            ' mminst and mmaxst keep the plotted range, 0 to maxfrm, and mr its width. The two
            ' bottom corners get the end values, cut at the decimal point.
            mminst = 0
            mmaxst = maxfrm
            mr = mmaxst - mminst
            lbl = Str(mminst)
            pp = InStr(lbl, ".")
            If (pp > 0) Then
                lbl = Mid(lbl, 1, pp - 1)
            End If
            myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Black, ltx - 10, 400 + lty)
            lbl = Str(mmaxst)
            pp = InStr(lbl, ".")
            If (pp > 0) Then
                lbl = Mid(lbl, 1, pp - 1)
            End If
            myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Black, 710 + ltx, 400 + lty)

            ' With CheckBox9 checked, Fragments_Match_H runs, and one or two more table parts
            ' follow. They use the same formulas plus N14N15dm times prpnn counts.
            If (CheckBox9.CheckState = CheckState.Checked) Then
                Fragments_Match_H()


                ' With CheckBox8 or CheckBox6 checked, both sequences are shifted. Each prpnn term
                ' is combined exactly like the prpm term beside it, so ds1, for example, uses
                ' prpnn(i, j) - prpnn(pos, j).
                If ((CheckBox8.CheckState = CheckState.Checked) Or (CheckBox6.CheckState = CheckState.Checked)) Then

                    For i4 = 1 To pc(pn)

                        ' Each i4 block of this part is headed "15N fragments:". Its layout
                        ' matches the first pass, so the same highlight offsets apply.
                        rc.AppendText("15N fragments:" + vbNewLine)
                        ' The header adds the shift for both full ranges, prpnn(i, j) of pr(k) and
                        ' prpnn(p, q) of pr(r).
                        rc.AppendText(Format((pr(k).prpm(i, j) + pr(r).prpm(p, q) + CLM(CL) + H2O + H2O + H + H + (N14N15dm * (pr(k).prpnn(i, j) + pr(r).prpnn(p, q))) + H * (i4 - 1)) / i4, "######.00000") + "  +" + Format(i4, "#") + "  " + ppms + " ppm " + vbNewLine)
                        seq1 = ""
                        For n As Integer = 1 To i
                            seq1 = seq1 + pr(k).prseq(j - 1 + n)
                        Next
                        seq1 = "(" + pr(k).prseq(j - 1) + ")" + seq1 + "(" + pr(k).prseq(j + i) + ")  " + Format(k, "###") + "  " + Format(j, "###") + "-" + Format(j + i - 1, "###")

                        If (CLcl1(CL) > 0) Then
                            m1clcl1 = (pr(k).prpm(i, j) + CLcl1(CL) + H2O + H + (N14N15dm * pr(k).prpnn(i, j)) + H * (i4 - 1)) / i4
                            m1clcl2 = (pr(k).prpm(i, j) + CLcl2(CL) + H2O + H + (N14N15dm * pr(k).prpnn(i, j)) + H * (i4 - 1)) / i4
                            seq1 = seq1 + "  " + Format(m1clcl1, "######.00") + "  " + Format(m1clcl2, "######.00")
                        End If
                        rc.AppendText(seq1 + vbNewLine)
                        lt = rc.TextLength

                        If (CLcl1(CL) > 0) Then
                            For i2 = 1 To nfr
                                If (Math.Abs(m1clcl1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 17, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1clcl1+" + Trim(Str(i4))

                                End If
                                If (Math.Abs(m1clcl2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 9, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1clcl2+" + Trim(Str(i4))
                                End If

                            Next

                        End If
                        seq1 = ""
                        For n As Integer = 1 To p
                            seq1 = seq1 + pr(r).prseq(q - 1 + n)
                        Next
                        seq1 = "(" + pr(r).prseq(q - 1) + ")" + seq1 + "(" + pr(r).prseq(q + p) + ")  " + Format(r, "###") + "  " + Format(q, "###") + "-" + Format(q + p - 1, "###")

                        If (CLcl1(CL) > 0) Then
                            m2clcl1 = (pr(r).prpm(p, q) + CLcl1(CL) + H2O + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                            m2clcl2 = (pr(r).prpm(p, q) + CLcl2(CL) + H2O + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                            seq1 = seq1 + "  " + Format(m2clcl1, "######.00") + "  " + Format(m2clcl2, "######.00")
                        End If
                        rc.AppendText(seq1 + vbNewLine)
                        lt = rc.TextLength

                        If (CLcl1(CL) > 0) Then
                            For i2 = 1 To nfr
                                If (Math.Abs(m2clcl1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 17, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2clcl1+" + Trim(Str(i4))
                                End If
                                If (Math.Abs(m2clcl2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 9, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2clcl2+" + Trim(Str(i4))
                                End If

                            Next
                        End If

                        For pos As Integer = 1 To fmax - 1

                            If (pos < i) Then
                                ' The b and y values here mirror those of the first pass. The
                                ' shift terms follow the same split at pos, and values that
                                ' include the whole other sequence also carry that sequence's full
                                ' count.
                                us1 = (pr(k).prpm(pos, j) + H + (N14N15dm * pr(k).prpnn(pos, j)) + H * (i4 - 1)) / i4
                                us2 = (pr(k).prpm(pos, j) + H + CLM(CL) + pr(r).prpm(p, q) + H2O + H + (N14N15dm * (pr(k).prpnn(pos, j) + pr(r).prpnn(p, q))) + H * (i4 - 1)) / i4
                                ds1 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + (N14N15dm * (pr(k).prpnn(i, j) - pr(k).prpnn(pos, j))) + H * (i4 - 1)) / i4
                                ds2 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + CLM(CL) + pr(r).prpm(p, q) + H + H2O + (N14N15dm * (pr(k).prpnn(i, j) - pr(k).prpnn(pos, j) + pr(r).prpnn(p, q))) + H * (i4 - 1)) / i4
                                s1 = Format(pos, "###")
                                s1 = s1 + Space(3 - Len(s1))
                                s3 = Format(i - pos, "###")
                                s3 = s3 + Space(3 - Len(s3))
                                s2 = Format(us1, "######.00")
                                s2 = Space(l1 - Len(s2)) + s2
                                s5 = Format(us2, "######.00")
                                s5 = Space(l1 - Len(s5)) + s5

                                s6 = Format(ds1, "######.00")
                                s6 = Space(l1 - Len(s6)) + s6
                                s4 = Format(ds2, "######.00")
                                s4 = Space(l1 - Len(s4)) + s4
                                sb = "b" + s1 + pr(k).prseq(j - 1 + pos) + s2 + s5 + "  y" + s3 + pr(k).prseq(j + pos) + s6 + s4
                            Else
                                sb = Space(48)
                            End If
                            If (pos < p) Then
                                os1 = (pr(r).prpm(pos, q) + H + (N14N15dm * pr(r).prpnn(pos, q)) + H * (i4 - 1)) / i4
                                os2 = (pr(r).prpm(pos, q) + H + CLM(CL) + pr(k).prpm(i, j) + H2O + H + (N14N15dm * (pr(r).prpnn(pos, q) + pr(k).prpnn(i, j))) + H * (i4 - 1)) / i4
                                ts1 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + (N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(pos, q))) + H * (i4 - 1)) / i4
                                ts2 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + CLM(CL) + pr(k).prpm(i, j) + H + H2O + (N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(pos, q) + pr(k).prpnn(i, j))) + H * (i4 - 1)) / i4
                                s1 = Format(pos, "###")
                                s1 = s1 + Space(3 - Len(s1))
                                s3 = Format(p - pos, "###")
                                s3 = s3 + Space(3 - Len(s3))
                                s2 = Format(os1, "######.00")
                                s2 = Space(l1 - Len(s2)) + s2
                                s5 = Format(os2, "######.00")
                                s5 = Space(l1 - Len(s5)) + s5

                                s6 = Format(ts1, "######.00")
                                s6 = Space(l1 - Len(s6)) + s6
                                s4 = Format(ts2, "######.00")
                                s4 = Space(l1 - Len(s4)) + s4

                                sb2 = "    b" + s1 + pr(r).prseq(q - 1 + pos) + s2 + s5 + "  y" + s3 + pr(r).prseq(q + pos) + s6 + s4

                            Else
                                sb2 = Space(64)
                            End If

                            ss = sb + sb2
                            rc.AppendText(ss + vbNewLine)

                            For i2 = 1 To nfr
                                If (pos < i And Math.Abs(us1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 5, 9)
                                    rc.SelectionColor = Color.Red
                                    ' Labels from the 15N parts end with an apostrophe, as in
                                    ' "1b3+2'", and overwrite earlier labels for the same peak.
                                    frmms(i2) = "1b" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"

                                End If
                                If (pos < i And Math.Abs(us2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 14, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < i And Math.Abs(ds1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 30, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1y" + Trim(Str(i - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < i And Math.Abs(ds2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 39, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1ycl" + Trim(Str(i - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < p And Math.Abs(os1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 57, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2b" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < p And Math.Abs(os2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 66, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < p And Math.Abs(ts1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 82, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2y" + Trim(Str(p - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < p And Math.Abs(ts2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 91, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2ycl" + Trim(Str(p - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                            Next
                            lt = rc.TextLength

                        Next

                        rc.AppendText(vbNewLine)
                    Next

                End If

                ' CheckBox7 adds a part of its own, independent of CheckBox8 and CheckBox6. Only
                ' terms from pr(r) are shifted here: the first sequence's own values match the
                ' first pass, and values that include the whole second sequence carry its shift.
                If (CheckBox7.CheckState = CheckState.Checked) Then

                    For i4 = 1 To pc(pn)

                        rc.AppendText("15N fragments:" + vbNewLine)
                        ' The header adds the shift for prpnn(p, q) of pr(r) only.
                        rc.AppendText(Format((pr(k).prpm(i, j) + pr(r).prpm(p, q) + CLM(CL) + H2O + H2O + H + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4, "######.00000") + "  +" + Format(i4, "#") + "  " + ppms + " ppm " + vbNewLine)
                        seq1 = ""
                        For n As Integer = 1 To i
                            seq1 = seq1 + pr(k).prseq(j - 1 + n)
                        Next
                        seq1 = "(" + pr(k).prseq(j - 1) + ")" + seq1 + "(" + pr(k).prseq(j + i) + ")  " + Format(k, "###") + "  " + Format(j, "###") + "-" + Format(j + i - 1, "###")

                        If (CLcl1(CL) > 0) Then
                            m1clcl1 = (pr(k).prpm(i, j) + CLcl1(CL) + H2O + H + H * (i4 - 1)) / i4
                            m1clcl2 = (pr(k).prpm(i, j) + CLcl2(CL) + H2O + H + H * (i4 - 1)) / i4
                            seq1 = seq1 + "  " + Format(m1clcl1, "######.00") + "  " + Format(m1clcl2, "######.00")
                        End If
                        rc.AppendText(seq1 + vbNewLine)
                        lt = rc.TextLength

                        If (CLcl1(CL) > 0) Then
                            For i2 = 1 To nfr
                                If (Math.Abs(m1clcl1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 17, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1clcl1+" + Trim(Str(i4))

                                End If
                                If (Math.Abs(m1clcl2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 9, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1clcl2+" + Trim(Str(i4))
                                End If

                            Next

                        End If
                        seq1 = ""
                        For n As Integer = 1 To p
                            seq1 = seq1 + pr(r).prseq(q - 1 + n)
                        Next
                        seq1 = "(" + pr(r).prseq(q - 1) + ")" + seq1 + "(" + pr(r).prseq(q + p) + ")  " + Format(r, "###") + "  " + Format(q, "###") + "-" + Format(q + p - 1, "###")

                        If (CLcl1(CL) > 0) Then
                            m2clcl1 = (pr(r).prpm(p, q) + CLcl1(CL) + H2O + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                            m2clcl2 = (pr(r).prpm(p, q) + CLcl2(CL) + H2O + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                            seq1 = seq1 + "  " + Format(m2clcl1, "######.00") + "  " + Format(m2clcl2, "######.00")
                        End If
                        rc.AppendText(seq1 + vbNewLine)
                        lt = rc.TextLength

                        If (CLcl1(CL) > 0) Then
                            For i2 = 1 To nfr
                                If (Math.Abs(m2clcl1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 17, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2clcl1+" + Trim(Str(i4))
                                End If
                                If (Math.Abs(m2clcl2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt - 9, 8)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2clcl2+" + Trim(Str(i4))
                                End If

                            Next
                        End If

                        For pos As Integer = 1 To fmax - 1

                            If (pos < i) Then
                                us1 = (pr(k).prpm(pos, j) + H + H * (i4 - 1)) / i4
                                us2 = (pr(k).prpm(pos, j) + H + CLM(CL) + pr(r).prpm(p, q) + H2O + H + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                                ds1 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + H * (i4 - 1)) / i4
                                ds2 = (pr(k).prpm(i, j) - pr(k).prpm(pos, j) + H + H2O + CLM(CL) + pr(r).prpm(p, q) + H + H2O + (N14N15dm * pr(r).prpnn(p, q)) + H * (i4 - 1)) / i4
                                s1 = Format(pos, "###")
                                s1 = s1 + Space(3 - Len(s1))
                                s3 = Format(i - pos, "###")
                                s3 = s3 + Space(3 - Len(s3))
                                s2 = Format(us1, "######.00")
                                s2 = Space(l1 - Len(s2)) + s2
                                s5 = Format(us2, "######.00")
                                s5 = Space(l1 - Len(s5)) + s5

                                s6 = Format(ds1, "######.00")
                                s6 = Space(l1 - Len(s6)) + s6
                                s4 = Format(ds2, "######.00")
                                s4 = Space(l1 - Len(s4)) + s4
                                sb = "b" + s1 + pr(k).prseq(j - 1 + pos) + s2 + s5 + "  y" + s3 + pr(k).prseq(j + pos) + s6 + s4
                            Else
                                sb = Space(48)
                            End If
                            If (pos < p) Then
                                os1 = (pr(r).prpm(pos, q) + H + (N14N15dm * pr(r).prpnn(pos, q)) + H * (i4 - 1)) / i4
                                ' os2 gains the shift only for the first pos positions of pr(r).
                                ' The first sequence's full value added to it is not shifted.
                                os2 = (pr(r).prpm(pos, q) + H + CLM(CL) + pr(k).prpm(i, j) + H2O + H + (N14N15dm * pr(r).prpnn(pos, q)) + H * (i4 - 1)) / i4
                                ts1 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + (N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(pos, q))) + H * (i4 - 1)) / i4
                                ts2 = (pr(r).prpm(p, q) - pr(r).prpm(pos, q) + H + H2O + CLM(CL) + pr(k).prpm(i, j) + H + H2O + (N14N15dm * (pr(r).prpnn(p, q) - pr(r).prpnn(pos, q))) + H * (i4 - 1)) / i4
                                s1 = Format(pos, "###")
                                s1 = s1 + Space(3 - Len(s1))
                                s3 = Format(p - pos, "###")
                                s3 = s3 + Space(3 - Len(s3))
                                s2 = Format(os1, "######.00")
                                s2 = Space(l1 - Len(s2)) + s2
                                s5 = Format(os2, "######.00")
                                s5 = Space(l1 - Len(s5)) + s5

                                s6 = Format(ts1, "######.00")
                                s6 = Space(l1 - Len(s6)) + s6
                                s4 = Format(ts2, "######.00")
                                s4 = Space(l1 - Len(s4)) + s4

                                sb2 = "    b" + s1 + pr(r).prseq(q - 1 + pos) + s2 + s5 + "  y" + s3 + pr(r).prseq(q + pos) + s6 + s4

                            Else
                                sb2 = Space(64)
                            End If

                            ss = sb + sb2
                            rc.AppendText(ss + vbNewLine)

                            For i2 = 1 To nfr
                                If (pos < i And Math.Abs(us1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 5, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1b" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"

                                End If
                                If (pos < i And Math.Abs(us2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 14, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < i And Math.Abs(ds1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 30, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1y" + Trim(Str(i - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < i And Math.Abs(ds2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 39, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "1ycl" + Trim(Str(i - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < p And Math.Abs(os1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 57, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2b" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < p And Math.Abs(os2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 66, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2bcl" + Trim(Str(pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                                If (pos < p And Math.Abs(ts1 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 82, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2y" + Trim(Str(p - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If
                                If (pos < p And Math.Abs(ts2 - frm(i2)) < frmt(i2)) Then
                                    rc.Select(lt + 91, 9)
                                    rc.SelectionColor = Color.Red
                                    frmms(i2) = "2ycl" + Trim(Str(p - pos)) + "+" + Trim(Str(i4)) + "'"
                                End If

                            Next
                            lt = rc.TextLength

                        Next

                        rc.AppendText(vbNewLine)
                    Next
                End If
            End If


            ' Matched peaks are drawn again after the 15N parts so that labels written into frmms
            ' there appear. Black peaks are left as first drawn, and the new text lands over the
            ' earlier labels on the same bitmap.
            For i1 = 1 To nfr

                ax1 = ltx + Math.Round(frm(i1) * 730 / maxfrm)
                ax2 = ax1
                ay1 = lty + 400
                ay2 = lty + 400 - (fri(i1) * 400 / maxfri)


                If (frmm(i1) = True) Then

                    myGraph.DrawLine(Pens.Red, ax1, ay1, ax2, ay2)
                    If (ay2 < 380) Then
                        lbl = Trim(Str(frm(i1)))
                        pp = InStr(lbl, ".")
                        If (pp > 0) Then
                            lbl = Mid(lbl, 1, pp + 2)
                        End If
                        myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Red, ax2, ay2 - 12)
                        lbl = frmms(i1)
                        myGraph.DrawString(lbl, myFont, System.Drawing.Brushes.Red, ax2, ay2 - 22)
                    End If

                End If

            Next
            ' The Graphics object and the font are released. The bitmap remains as form2's
            ' background image.
            myGraph.Dispose()
            myFont.Dispose()
        Else
            ' Shown when Find_MSMS_L returns False. form2 was created but is never shown.
            MsgBox("MSMS spectrum is not found.", MsgBoxStyle.OkOnly)

        End If

    End Sub

End Class
