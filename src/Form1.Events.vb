' Draws and navigates a line spectrum of peaks on a separate spectrum window, and routes the
' settings controls' events to their change routines. A left-button press in the plot area stores
' a start x, and the release there zooms to the dragged pixel span. A press and release in the
' strip under the axis shifts the window sideways by the dragged distance. Both paths redraw into
' the background image of myForms.SpectrumForm and then invalidate that form. The mass window
' lives in mminst and mmaxst between events, so each zoom or shift works relative to the previous
' one, and MouseDown must run before MouseUp.
Partial Public Class Form1

    'Variables used to draw the frm axis limits and to plot the mfr peak listing
    Dim frmms() As String
    ''' <summary>
    ''' pp holds the 1-based position of the decimal point that InStr finds, and it is reused for
    ''' every label; zero means the text has no point.
    ''' </summary>
    Dim pp As Integer
    ''' <summary>
    ''' maxfri is the intensity mapped to the full 400-pixel height of the y axis, and it is printed
    ''' as the top label.
    ''' </summary>
    Dim maxfri As Double
    ''' <summary>
    ''' g2 is created over the spectrum form's background image for each redraw and disposed when
    ''' that redraw ends.
    ''' </summary>
    Dim g2 As Graphics
    ''' <summary>
    ''' lmbdx and lmbux are the press and release x for zooming, lmbdxsh and lmbuxsh the same for
    ''' shifting; xmin and xmax are the press and release x put in order.
    ''' </summary>
    Dim lmbdx, lmbux, lmbdxsh, lmbuxsh, xmin, xmax, xshift, ltx, lty As Integer
    ''' <summary>
    ''' mminst and mmaxst keep the displayed mass window between events, mmin and mmax are the newly
    ''' computed bounds, mr is their span, and maxfrm is the upper bound used when the view is
    ''' reset.
    ''' </summary>
    Dim mmin, mmax, mminst, mmaxst, mr, mshift, maxfrm As Double

    'The following is for zooming
    Public Sub form2_MouseDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only x strictly between 20 and 750 counts; a press anywhere else leaves the previously
        ' stored start position in place.
        If e.Button = MouseButtons.Left Then
            If 20 < e.X And e.X < 750 Then
                ' The plot area (y 20 to 420) and the strip under the axis (y 420 to 450) share no
                ' points, so one press sets at most one of the two start positions.
                If 20 < e.Y And e.Y < 420 Then lmbdx = e.X
                If 420 < e.Y And e.Y < 450 Then lmbdxsh = e.X
            End If
        End If
    End Sub

    'The following is for zooming
    Public Sub form2_MouseUp(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)


        'Subroutine to draw the mrts axis and line spectrum - 31 March 2012
        ltx = 20
        ' The plot origin sits 20 pixels in on each axis, so the x axis runs from 20 to 750 and
        ' the y axis from 20 to 420.
        lty = 20
        Dim ff1 As New Font("Courier New", 8.25)
        Dim t, t1, t2 As String
        Dim x1, tx, y1, y2 As Integer

        'The following is for zooming
        If e.Button = MouseButtons.Left Then
            If 20 < e.X And e.X < 750 Then
                If 20 < e.Y And e.Y < 420 Then

                    lmbux = e.X
                    ' Drawn into the window's background image, which a repaint shows again.
                    g2 = Graphics.FromImage(myForms.SpectrumForm.BackgroundImage)
                    g2.Clear(SystemColors.Control)

                    xmin = lmbdx
                    xmax = lmbux
                    ' Swapping the ends lets a drag from right to left zoom the same way as a drag
                    ' from left to right.
                    If lmbux < lmbdx Then
                        xmin = lmbux
                        xmax = lmbdx
                    End If
                    ' A click with no drag resets the view to the full range, 0 to maxfrm, across
                    ' the whole 730-pixel width.
                    If lmbux = lmbdx Then
                        mminst = 0
                        mmaxst = maxfrm
                        xmin = ltx
                        xmax = 730 + ltx
                    End If
                    ' Pixels map linearly into the current window; with a window of 0 to 2000,
                    ' xmin 93 and xmax 458 give mmin = 73*2000/730 = 200 and mmax = 438*2000/730 =
                    ' 1200.
                    mmin = mminst + (xmin - ltx) * (mmaxst - mminst) / 730
                    mmax = mminst + (xmax - ltx) * (mmaxst - mminst) / 730
                    mr = mmax - mmin
                    ' Storing the new bounds makes the next zoom or shift nest inside this view.
                    mminst = mmin
                    mmaxst = mmax

                    g2.DrawLine(Pens.Black, ltx, 400 + lty, 730 + ltx, 400 + lty)
                    g2.DrawLine(Pens.Black, ltx, lty, ltx, 400 + lty)

                    ' Axis labels keep only the integer part by cutting the text just before the
                    ' decimal point.
                    t = Str(maxfri)
                    pp = InStr(t, ".")
                    If pp > 0 Then t = Mid(t, 1, pp - 1)
                    g2.DrawString(t, ff1, Brushes.Black, ltx, lty)

                    t = Str(mmin)
                    pp = InStr(t, ".")
                    If pp > 0 Then t = Mid(t, 1, pp - 1)
                    g2.DrawString(t, ff1, Brushes.Black, ltx - 10, 400 + lty)

                    t = Str(mmax)
                    pp = InStr(t, ".")
                    If pp > 0 Then t = Mid(t, 1, pp - 1)
                    g2.DrawString(t, ff1, Brushes.Black, 710 + ltx, 400 + lty)

                    ' A peak is drawn only if it lies strictly inside the window; peaks exactly on
                    ' either bound are skipped.
                    For i1 = 1 To nfr
                        If frm(i1) > mmin And frm(i1) < mmax Then
                            ' For example, with mmin 200 and mr 1000, a peak at 700 lands at 20 +
                            ' Round(500*0.73) = 385.
                            x1 = ltx + Math.Round((frm(i1) - mmin) * 730 / mr)
                            tx = x1
                            y1 = lty + 400
                            ' Height is scaled to maxfri; a peak at half of maxfri ends at y = 420
                            ' - 200 = 220.
                            y2 = lty + 400 - fri(i1) * 400 / maxfri
                            ' Peaks whose frmm entry is True are drawn in red with their value and
                            ' their frmms text; the others are drawn in black.
                            If frmm(i1) = True Then
                                g2.DrawLine(Pens.Red, x1, y1, tx, y2)
                                ' A red peak gets labels only when its top is above y 380, which
                                ' means it is at least 40 pixels tall, so the text stays clear of
                                ' the axis.
                                If y2 < 20 + 360 Then
                                    t1 = Trim(Str(frm(i1)))
                                    pp = InStr(t1, ".")
                                    ' Trim removes the leading space that Str adds, and Mid keeps
                                    ' two decimals, so "1234.5678" becomes "1234.56".
                                    If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                    g2.DrawString(t1, ff1, Brushes.Red, tx, y2 - 12)
                                    t2 = frmms(i1)
                                    g2.DrawString(t2, ff1, Brushes.Red, tx, y2 - 22)
                                End If
                            Else
                                g2.DrawLine(Pens.Black, x1, y1, tx, y2)
                            End If
                            ' When the window spans 50 or less, every line taller than 4 pixels is
                            ' labelled, black peaks included; red peaks may then get the same
                            ' labels drawn twice in the same place.
                            If mr <= 50 Then
                                If y2 < 400 + lty - 4 Then
                                    If frmm(i1) = True Then
                                        t1 = Trim(Str(frm(i1)))
                                        pp = InStr(t1, ".")
                                        If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                        g2.DrawString(t1, ff1, Brushes.Red, tx, y2 - 12)
                                        t2 = frmms(i1)
                                        g2.DrawString(t2, ff1, Brushes.Red, tx, y2 - 22)
                                    Else
                                        t1 = Trim(Str(frm(i1)))
                                        pp = InStr(t1, ".")
                                        If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                        g2.DrawString(t1, ff1, Brushes.Black, tx, y2 - 12)
                                    End If
                                End If
                            End If
                        End If

                    Next
                    ' Invalidate makes the form repaint so that the updated background image
                    ' shows.
                    g2.Dispose()
                    myForms.SpectrumForm.Invalidate()
                End If
            End If
        End If

        'The following is for shifting
        If 20 < e.X And e.X < 750 Then
            ' This y band does not overlap the zoom band, so one release runs at most one of the
            ' two redraws.
            If 420 < e.Y And e.Y < 450 Then
                lmbuxsh = e.X
                ' Dragging to the left gives a positive shift and moves the view to higher values;
                ' in a 200 to 1200 window, a drag from 400 to 327 gives xshift 73, mshift 100 and
                ' a new window of 300 to 1300.
                xshift = lmbdxsh - lmbuxsh
                ' The shift moves both bounds by the same amount, so the window keeps its width.
                mshift = xshift * (mmaxst - mminst) / 730
                mmin = mminst + mshift
                mmax = mmaxst + mshift
                mminst = mmin
                mmaxst = mmax
                g2 = Graphics.FromImage(myForms.SpectrumForm.BackgroundImage)
                g2.Clear(SystemColors.Control)
                g2.DrawLine(Pens.Black, ltx, 400 + lty, 730 + ltx, 400 + lty)
                g2.DrawLine(Pens.Black, ltx, lty, ltx, 400 + lty)
                t = Str(maxfri)
                pp = InStr(t, ".")
                If pp > 0 Then t = Mid(t, 1, pp - 1)
                g2.DrawString(t, ff1, Brushes.Black, ltx, lty)
                t = Str(mmin)
                pp = InStr(t, ".")
                If pp > 0 Then t = Mid(t, 1, pp - 1)
                g2.DrawString(t, ff1, Brushes.Black, ltx - 10, 400 + lty)
                t = Str(mmax)   'max
                pp = InStr(t, ".")
                If pp > 0 Then t = Mid(t, 1, pp - 1)
                g2.DrawString(t, ff1, Brushes.Black, 710 + ltx, 400 + lty)

                For i1 = 1 To nfr
                    If frm(i1) > mmin And frm(i1) < mmax Then
                        ' mr is not recomputed here; after a zoom it still equals mmax - mmin,
                        ' because a shift keeps the width.
                        x1 = ltx + Math.Round((frm(i1) - mmin) * 730 / mr)
                        tx = x1
                        y1 = lty + 400
                        y2 = lty + 400 - fri(i1) * 400 / maxfri
                        If frmm(i1) = True Then
                            g2.DrawLine(Pens.Red, x1, y1, tx, y2)
                            If y2 < 20 + 360 Then
                                t1 = Trim(Str(frm(i1)))
                                pp = InStr(t1, ".")
                                If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                g2.DrawString(t1, ff1, Brushes.Red, tx, y2 - 12)
                                t2 = frmms(i1)
                                g2.DrawString(t2, ff1, Brushes.Red, tx, y2 - 22)
                            End If
                        Else
                            g2.DrawLine(Pens.Black, x1, y1, tx, y2)
                        End If
                        If mr <= 50 Then
                            If y2 < 400 + lty - 4 Then
                                If frmm(i1) = True Then
                                    t1 = Trim(Str(frm(i1)))
                                    pp = InStr(t1, ".")
                                    If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                    g2.DrawString(t1, ff1, Brushes.Red, tx, y2 - 12)
                                    t2 = frmms(i1)
                                    g2.DrawString(t2, ff1, Brushes.Red, tx, y2 - 22)
                                Else
                                    t1 = Trim(Str(frm(i1)))
                                    pp = InStr(t1, ".")
                                    If pp > 0 Then t1 = Mid(t1, 1, pp + 2)
                                    g2.DrawString(t1, ff1, Brushes.Black, tx, y2 - 12)
                                End If
                            End If
                        End If
                    End If
                Next
                g2.Dispose()
                myForms.SpectrumForm.Invalidate()
            End If
        End If
        ' The one font serves both branches and is released only after both have run.
        ff1.Dispose()
    End Sub

    ''' <summary>
    ''' Each handler below only passes its control's event on to a routine with a matching name.
    ''' </summary>
    Private Sub Button2_Click_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Update_sequences()
    End Sub

    Private Sub TextBox3_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        Mcl2_Change()
    End Sub

    Private Sub TextBox2_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Mcl1_Change()
    End Sub

    ''' <summary>
    ''' Picking a list item in a ComboBox also changes its text, so a selection can run both this
    ''' routine and the TextChanged routine below.
    ''' </summary>
    Private Sub ComboBox8_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
        RT_Tolerance_Choice_Change()
    End Sub

    Private Sub ComboBox8_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox8.TextChanged
        RT_Tolerance_Change()
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        Fragments_Mass_Tolerance_Choice_Change()
    End Sub

    Private Sub ComboBox7_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox7.TextChanged
        Fragments_Mass_Tolerance_Change()
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        Precursor_Mass_Tolerance_Choice_Change()
    End Sub

    Private Sub ComboBox6_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.TextChanged
        Precursor_Mass_Tolerance_Change()
    End Sub

    Private Sub TextBox1_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Systematic_Error_Change()
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        Mass_Tolerance_Choice_Change()
    End Sub

    Private Sub ComboBox5_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.TextChanged
        Mass_Tolerance_Change()
    End Sub

    Private Sub ComboBox4_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.TextChanged
        NMDS_Text_Change()
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        NMDS_Change()
    End Sub

    Private Sub TextBox12_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.TextChanged
        Mip_Change()
    End Sub

    Private Sub ComboBox3_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.TextChanged
        CLSites_Text_Change()
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        CLSites_Change()
    End Sub

    Private Sub ComboBox2_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.TextChanged
        Digest_Sites_Text_Change()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Digest_Sites_Change()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        CL_Change()
    End Sub

    Private Sub TextBox4_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        Mde_Change()
    End Sub

    Private Sub TextBox5_TextChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Mi_Change()
    End Sub

    Private Sub ComboBox17_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox17.SelectedIndexChanged
        Int_Ratio_Tolerance_Choice_Change()
    End Sub

    Private Sub ComboBox9_SelectedIndexChanged_Handler(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox9.SelectedIndexChanged
        dMass_Tolerance_Choice_Change()
    End Sub

    'Declare special types ans variables for the protein name, sequence, peptide masses and number of peptides
    Public Structure protein
        ''' <summary>
        ''' The array fields start as Nothing, so each must be sized with ReDim before it is
        ''' indexed.
        ''' </summary>
        Dim prpm(,) As Double
        Dim prseq() As Char
        Dim prpnn(,) As Integer
    End Structure

End Class
