' Builds one report line for a candidate pairing held in shared fields such as k, j, i, r, q and
' p. It also decides, through three Boolean filters, whether that candidate is accepted. Output
' reads the sequences and masses at those indices and adds a fixed-width line to ListBox1. When
' CheckBox4 is checked, it also writes a tab-separated row through PrintLine. CLS_Condition,
' DS_Condition and NMDS_Condition each return True to accept, and each returns early in its own
' bypass cases. Callers must set the shared fields before calling any of these members.
Partial Public Class Form1

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox

    Private rtdx() As Double
    Private idx() As Integer
    Private clsa() As Char
    Private dsa() As Char
    Private ldx() As String

    Private npr As Integer
    Private nm As Integer
    Private ncls As Integer
    Private nds As Integer

    Private ii As Integer
    ''' <summary>
    ''' Shared loop counter that Output and all three condition functions overwrite, so callers
    ''' cannot rely on it keeping its value across these calls.
    ''' </summary>
    Private i1 As Integer
    Private clp1 As Integer
    Private clp2 As Integer
    Private clclmsum As Integer

    Private cls As String
    Private ds As String

    Private mass As Double
    Private cmass As Double
    Private tfri As Double
    Private MSMS_L_Found As Boolean
    Private H As Double
    Private H2O As Double

    Private nmds As Integer
    Private nnmds As Integer
    Private nmdss As String

    Private Sub Output()

        Dim line As String = ""
        Dim b As String
        Dim c As String
        Dim m1, m2, m3, m4 As Integer

        line = line & Format(ii, "#####") & "  " & Format(mass, "######.00  ")
        line = line & Format(nm, "####") & "  " & Str(idx(ii)) & "  "
        line = line & Format(rtdx(ii), "######.00") & "  "
        line = line & Format(pr(k).prpm(i, j) + pr(r).prpm(p, q) + CLM(CL) + H2O + H2O + H + H, "######.00000") & "  "
        ' Relative difference in ppm. For example, if the summed values exceed cmass by 0.001 and
        ' the denominator is 1000, the column shows 1.0.
        line = line & Format(((pr(k).prpm(i, j) + pr(r).prpm(p, q) - cmass) / (cmass + CLM(CL) + H2O + H2O + H + H)) * 1000000, "#####.0") & " ppm "

        b = ""
        For m1 = 1 To i
            b = b & pr(k).prseq(j + m1 - 1)
        Next m1
        line = line & "(" & pr(k).prseq(j - 1) & ")" & b & "(" & pr(k).prseq(j + i) & ")" & "  "
        line = line & Format(k, "###") & "  "
        line = line & Format(j, "###") & "-" & Format(j + i - 1, "###") & "  "

        c = ""
        For m2 = 1 To p
            c = c & pr(r).prseq(q + m2 - 1)
        Next m2
        line = line & "(" & pr(r).prseq(q - 1) & ")" & c & "(" & pr(r).prseq(q + p) & ")" & "  "
        line = line & Format(r, "###") & "  "
        line = line & Format(q, "###") & "-" & Format(q + p - 1, "###")

        If MSMS_L_Found = True Then
            ' These columns are only written when MSMS_L_Found is set; the four clclm flags are
            ' shown as 1 or a dot, and only when CLcl1(CL) holds.
            line = line & "  " & Format((fmc / (2 * (i - 1) + 2 * (p - 1))) * 100 / pc(pn), "###") & "  " & Format((fic / tfri) * 100, "###") & " "
            If CLcl1(CL) Then
                For i1 = 1 To 4
                    If clclm(i1) Then
                        line = line & "1"
                    Else
                        line = line & "."
                    End If
                Next i1
            End If
        End If

        ListBox1.Items.Add(line)

        ' clp1 is the 1-based offset of the first clsa(1) within the first segment, or 0 if it is
        ' absent. For example, a match at the second character gives 2, so the file column
        ' j+clp1-1 becomes j+1.
        clp1 = 0
        For m3 = 1 To i
            If pr(k).prseq(j - 1 + m3) = clsa(1) Then
                clp1 = m3
                Exit For
            End If
        Next m3

        clp2 = 0
        For m4 = 1 To p
            If pr(r).prseq(q - 1 + m4) = clsa(1) Then
                clp2 = m4
                Exit For
            End If
        Next m4

        ' The file row repeats the list data with separate columns, using a 0/1 flag for each
        ' clclm entry plus their count.
        If CheckBox4.CheckState = CheckState.Checked Then
            line = ldx(ii) & vbTab
            line = line & Format(nm, "#####") & vbTab
            line = line & Format(pr(k).prpm(i, j) + pr(r).prpm(p, q) + CLM(CL) + H2O + H2O + H + H, "######.0000") & vbTab
            line = line & Format(((pr(k).prpm(i, j) + pr(r).prpm(p, q) - cmass) / (cmass + CLM(CL) + H2O + H2O + H + H)) * 1000000, "#####.0") & vbTab

            line = line & Format(k, "###") & vbTab
            line = line & Format(j, "###") & vbTab
            line = line & Format(j + i - 1, "###") & vbTab
            line = line & Format(j + clp1 - 1, "###") & vbTab
            line = line & pr(k).prseq(j - 1) & vbTab
            line = line & b & vbTab
            line = line & pr(k).prseq(j + i) & vbTab

            line = line & Format(r, "###") & vbTab
            line = line & Format(q, "###") & vbTab
            line = line & Format(q + p - 1, "###") & vbTab
            line = line & Format(q + clp2 - 1, "###") & vbTab
            line = line & pr(r).prseq(q - 1) & vbTab
            line = line & c & vbTab
            line = line & pr(r).prseq(q + p) & vbTab

            If MSMS_L_Found = True Then
                ' Divided by pc(pn) like the list value.
                line = line & Format((fmc / (2 * (i - 1) + 2 * (p - 1))) * 100 / pc(pn), "###") & vbTab & Format((fic / tfri) * 100, "###") & vbTab
                If CLcl1(CL) Then
                    clclmsum = 0
                    For i1 = 1 To 4
                        If clclm(i1) Then
                            line = line & "1" & vbTab
                            clclmsum = clclmsum + 1
                        Else
                            line = line & "0" & vbTab
                        End If
                    Next i1
                    line = line & Format(clclmsum)
                End If
            End If
            ' PrintLine writes to file number 1, which must already be open for output when
            ' CheckBox4 is checked.
            PrintLine(1, line)
        End If
    End Sub
    Private Function CLS_Condition() As Boolean
        Dim a As Boolean = False
        Dim b As Integer
        Dim m As Integer
        ' Accepts without checking when cls is "all", when the character before j is "-", or when
        ' k is above npr-3.
        If cls = "all" Then
            a = True
            Return a
        End If
        If pr(k).prseq(j - 1) = "-" Then
            a = True
            Return a
        End If
        If k > npr - 3 Then
            a = True
            Return a
        End If
        If CheckBox5.CheckState = CheckState.Checked Then
            b = 1
        Else
            b = 0
        End If
        For i1 = 1 To ncls
            ' The scan covers positions j to j+i-2, plus j+i-1 when CheckBox5 is checked. For
            ' example, with i=4 it checks j..j+2 unchecked and j..j+3 checked.
            For m = 1 To i - 1 + b
                If pr(k).prseq(j - 1 + m) = clsa(i1) Then
                    a = True
                    Return a
                End If
            Next m
        Next i1
        Return a
    End Function
    Private Function DS_Condition() As Boolean
        Dim a As Boolean
        Dim b As Boolean = False
        Dim d As Boolean = False
        a = False
        If ds = "all" Then
            a = True
            Return a
        End If
        If k > npr - 3 Then
            a = True
            Return a
        End If
        ' b needs the preceding character to be "-" or in dsa. d accepts a "-" after the segment
        ' at j+i, or a dsa character at the segment's last position j+i-1.
        If pr(k).prseq(j - 1) = "-" Then b = True
        If pr(k).prseq(j + i) = "-" Then d = True
        For i1 = 1 To nds
            If pr(k).prseq(j - 1) = dsa(i1) Then b = True
            If pr(k).prseq(j + i - 1) = dsa(i1) Then d = True
        Next i1
        ' Both ends must qualify; with nds of 0 only the "-" checks can succeed.
        If b And d Then a = True
        Return a
    End Function

    Private Function NMDS_Condition() As Boolean
        Dim a As Boolean = True
        Dim m As Integer
        ' Index 5 of ComboBox4 turns this filter off regardless of nmdss.
        If ComboBox4.SelectedIndex = 5 Then
            a = True
            Return a
        End If
        If nmdss = "all" Then
            a = True
            Return a
        End If
        nnmds = 0
        ' Counts dsa matches in positions j..j+i-2. A character equal to several dsa entries is
        ' counted once per entry, and the result is left in nnmds.
        For i1 = 1 To nds
            For m = 1 To i - 1
                If pr(k).prseq(j - 1 + m) = dsa(i1) Then
                    nnmds = nnmds + 1
                End If
            Next m
        Next i1
        ' When CheckBox3 is checked, nmds is treated as a maximum; otherwise the count must equal
        ' it exactly. For example, a count of 1 with nmds 2 passes only when the box is checked.
        If CheckBox3.CheckState = CheckState.Checked Then
            If nnmds > nmds Then a = False
        Else
            If nnmds <> nmds Then a = False
        End If
        Return a
    End Function
End Class
