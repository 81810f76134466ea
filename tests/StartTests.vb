''' <summary>
''' Checks the title, the default crosslinker CBDPS and its field values, and that an edit to
''' TextBox12 is kept for the crosslinker it was made under.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub WindowStartsWithCrosslinkerDefaultsAndKeepsEditsPerCrosslinker()
        WithProgram(
            Sub(main)
                Dim crosslinker = Find(Of ComboBox)(main, "ComboBox1")
                Dim mip = Find(Of TextBox)(main, "TextBox12")
                Assert.Equal("14N15N DX MSMS Match  ESI Sorting 20131216", main.Text)
                Assert.Equal("CBDPS", crosslinker.Text)
                Assert.Equal(508.08899, Val(mip.Text))
                Assert.Equal(0.0, Val(Find(Of TextBox)(main, "TextBox4").Text))
                Assert.Equal(-18.01057, Val(Find(Of TextBox)(main, "TextBox5").Text))
                Assert.Equal(54.01002, Val(Find(Of TextBox)(main, "TextBox2").Text))
                Assert.Equal(455.08625, Val(Find(Of TextBox)(main, "TextBox3").Text))

                crosslinker.SelectedIndex = 0
                Assert.Equal("DSS", crosslinker.Text)
                Assert.Equal(137.06025, Val(mip.Text))
                mip.Text = "140.5"
                ' Index 8 shows 508.08899 again, and returning to DSS restores the edited 140.5
                ' rather than 137.06025.
                crosslinker.SelectedIndex = 8
                Assert.Equal(508.08899, Val(mip.Text))
                crosslinker.SelectedIndex = 0
                Assert.Equal(140.5, Val(mip.Text))
            End Sub)
    End Sub

End Class
