''' <summary>
''' Checks that a read function table is saved as a Shift_JIS CSV of 40 columns per line and reopens
''' with the same tabs, choices, filter choice and file label. It also checks that fields are quoted
''' where needed. Files that are not such tables, or hold a value past its limit, are refused with a
''' message and no tabs.
''' </summary>
Public Class CsvTests
    <Test>
    Public Sub SavedTableOpensAgainAsItWasSaved()
        Using s As New Session("--filter", "1")
            s.Form.Button_Start.PerformClick()
            ' Index 3 of outM is Interval. The saved outM row carries that 3 as its fourth number,
            ' and reopening must show Interval again.
            s.Choice("outM").SelectedIndex = 3
            ' Row 0, column 0 holds the title. Every saved line is padded with empty fields to 40
            ' columns, so the title line ends in 39 commas.
            Dim title As String = s.Form.DataTable1.Rows(0).Item(0)
            s.FilePath = IO.Path.Combine(s.Folder, "table.csv")
            s.Form.FileToolStripMenuItem.ShowDropDown()
            s.Form.SaveToolStripMenuItem.PerformClick()

            Dim lines = IO.File.ReadAllLines(s.FilePath, Text.Encoding.GetEncoding("shift_jis"))
            Assert.AreEqual(title & New String(","c, 39), lines(0))
            Assert.AreEqual("SIM-220,Ver 1.04,,,,,1" & New String(","c, 33), lines(1))
            Assert.AreEqual("1,bASIC,Basic functions,1,1,2,2,1,#COND,Cond,Response speed,Fast,Middle,Slow" & New String(","c, 26), lines(3))
            Assert.AreEqual(",,,2,2,3,3,0,#OUTM,outM,Output mode,Key,Auto,Stream,Interval" & New String(","c, 25), lines(6))
            Assert.AreEqual(New String(","c, 39), lines(7))
            Assert.IsTrue(lines.All(Function(l) l.Split(","c).Length = 40))

            ' The restart drops the read table, so what follows can come only from the file.
            s.Restart()
            s.Form.OpenToolStripMenuItem.PerformClick()
            Assert.IsEmpty(s.Messages)
            Assert.AreEqual({"bASIC", "out"}, s.Form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
            Assert.AreEqual("Interval", s.Choice("outM").Text)
            Assert.AreEqual("0.5 s", s.Choice("dF").Text)
            Assert.IsTrue(s.Form.RadioButton2_User.Checked)
            Assert.IsTrue(s.Form.Label7.Text.EndsWith("table.csv"))

            ' 150 more empty rows go past the progress bar's scale.
            IO.File.AppendAllText(s.FilePath, String.Concat(Enumerable.Repeat(New String(","c, 39) & vbCrLf, 150)))
            ' The longer file must still open without a message and with the same choices.
            s.Restart()
            s.Form.OpenToolStripMenuItem.PerformClick()
            Assert.IsEmpty(s.Messages)
            Assert.AreEqual("Interval", s.Choice("outM").Text)
        End Using
    End Sub

    <Test>
    Public Sub FieldsWithCommasQuotesOrSpacesAreQuoted()
        Using s As New Session()
            s.Form.Button_Start.PerformClick()
            Dim title As String = s.Form.DataTable1.Rows(0).Item(0)
            s.Form.DataTable1.Rows(0).Item(1) = "a,b"
            s.Form.DataTable1.Rows(0).Item(2) = "say ""hi"""
            s.Form.DataTable1.Rows(0).Item(3) = " pad "
            s.FilePath = IO.Path.Combine(s.Folder, "quoted.csv")
            s.Form.SaveToolStripMenuItem.PerformClick()
            ' A field with a comma, a quote or an outer space is put in quotes, and each quote
            ' inside is doubled.
            StringAssert.StartsWith(title & ",""a,b"",""say """"hi"""""","" pad "",", IO.File.ReadAllLines(s.FilePath)(0))

            s.Restart()
            s.Form.OpenToolStripMenuItem.PerformClick()
            ' Opening undoes the quoting and gives back all four values as set, outer spaces
            ' included.
            Assert.AreEqual({title, "a,b", "say ""hi""", " pad "}, s.Form.DataTable1.Rows(0).ItemArray.Take(4))
        End Using
    End Sub

    <Test>
    Public Sub PlainTextFileCanNotBeOpened()
        Using s As New Session()
            s.FilePath = IO.Path.Combine(s.Folder, "notes.txt")
            IO.File.WriteAllText(s.FilePath, "just some notes" & vbCrLf & "nothing more" & vbCrLf)
            s.Form.OpenToolStripMenuItem.PerformClick()
            ' A file that is not a table is refused with one message, no tab is made, and
            ' DataTable1 keeps the 4 rows the form already had.
            Assert.AreEqual({"File can not open."}, s.Messages)
            Assert.AreEqual(0, s.Form.TabControl1.TabCount)
            Assert.AreEqual(4, s.Form.DataTable1.Rows.Count)

            ' Nor can a table whose setting value is past its upper limit.
            s.Form.Button_Start.PerformClick()
            s.FilePath = IO.Path.Combine(s.Folder, "table.csv")
            s.Form.SaveToolStripMenuItem.PerformClick()
            IO.File.WriteAllText(s.FilePath, IO.File.ReadAllText(s.FilePath).Replace(",1,1,2,2,1,#COND,", ",1,1,2,3,1,#COND,"))
            s.Restart()
            ' Cleared so the check below sees only the second refusal.
            s.Messages.Clear()
            s.Form.OpenToolStripMenuItem.PerformClick()
            Assert.AreEqual({"File can not open."}, s.Messages)
            Assert.AreEqual(0, s.Form.TabControl1.TabCount)
        End Using
    End Sub
End Class
