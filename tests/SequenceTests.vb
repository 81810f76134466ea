Imports System.IO

''' <summary>
''' Loads proteins.txt with Button3 and presses Button2, then checks that ListBox4 lists each
''' entry's number and length and that TextBox9 is rewritten as header and sequence lines.
''' </summary>
Public Class SequenceTests

    <Fact>
    Public Sub LoadThenUpdateListsEachEntryWithItsLength()
        Dim folder = DataCopy()
        WithProgram(
            Sub(main)
                Dim box = Find(Of TextBox)(main, "TextBox9")
                Dim list = Find(Of ListBox)(main, "ListBox4")
                ClickAnswering(main, "Button3", Path.Combine(folder, "proteins.txt"))
                ClickAnswering(main, "Button2")
                ' The number is padded to four characters and the length is right-aligned, so both
                ' rows are 24 characters wide.
                Assert.Equal({"   1" & Space(18) & "10", "   2" & Space(19) & "8"}, list.Items.Cast(Of String)())
                Assert.Equal({">P1 FIRST", "AGKLVEKPGR", ">P2 SECOND", "MSKTEEKR"}, box.Lines)

                ' Typed text with no header becomes one entry with an empty header.
                box.Text = "agk lv" & Environment.NewLine & "3 ekr"
                ' Spaces and digits are dropped and letters are uppercased, giving AGKLVEKR, which
                ' is 8 long.
                ClickAnswering(main, "Button2")
                Assert.Equal({"   1" & Space(19) & "8"}, list.Items.Cast(Of String)())
                Assert.Equal({">", "AGKLVEKR"}, box.Lines)
            End Sub)
    End Sub

End Class
