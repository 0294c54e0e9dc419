''' <summary>
''' Reads the balance's function table into one tab per category, each function a label followed by
''' its drop-down list, which Session.Choice finds. It also covers a locked balance and a mismatched
''' speed, where no tab is made.
''' </summary>
Public Class FunctionTableTests
    ''' <summary>
    ''' Tab captions in order, for comparing whole lists.
    ''' </summary>
    Private Shared Function Tabs(s As Session) As String()
        Return s.Form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray()
    End Function

    <Test>
    Public Sub ReadShowsATabPerCategoryWithTheBalanceValues()
        ' With --filter 1, the read leaves User Setting chosen and Change enabled.
        Using s As New Session("--filter", "1")
            s.Form.Button_Start.PerformClick()
            Assert.IsEmpty(s.Messages)
            ' The category without functions and the #LOCK function are left out.
            Assert.AreEqual({"bASIC", "out"}, Tabs(s))
            Assert.IsNull(s.Choice("LoCK"))
            Assert.AreEqual({"Fast", "Middle", "Slow"}, s.Choice("Cond").Items)
            Assert.AreEqual("Slow", s.Choice("Cond").Text)
            ' dF is widened to 0-10 and Cint to 0-24, each read with its own command.
            Assert.AreEqual(11, s.Choice("dF").Items.Count)
            Assert.AreEqual("0.5 s", s.Choice("dF").Text)
            Assert.AreEqual(25, s.Choice("Cint").Items.Count)
            Assert.AreEqual("10 s", s.Choice("Cint").Items(4))
            Assert.AreEqual("5", s.Choice("Cint").Text)
            Assert.IsTrue(s.Form.RadioButton2_User.Checked)
            Assert.IsFalse(s.Form.RadioButton1_Standard.Checked)
            Assert.IsTrue(s.Form.Button_Change.Enabled)
        End Using
    End Sub

    <Test>
    Public Sub LockedBalanceGivesThePasswordLockMessageAndNoTabs()
        ' The table file lies outside the session folder, which Dispose deletes, so the locked
        ' session can still open it. It is removed at the end.
        Dim table = IO.Path.GetTempFileName()
        Using s As New Session()
            s.Form.Button_Start.PerformClick()
            s.FilePath = table
            s.Form.SaveToolStripMenuItem.PerformClick()
        End Using
        Dim lockMessage = "Please disable the password lock function of the balance."
        Using s As New Session("--locked")
            s.Form.Button_Start.PerformClick()
            Assert.AreEqual({lockMessage}, s.Messages)
            Assert.AreEqual(0, s.Form.TabControl1.TabCount)

            ' Both Change buttons meet the lock too, the function box's with a table from a file.
            s.Form.Button_Start1.PerformClick()
            s.Form.Button_Change2.PerformClick()
            s.FilePath = table
            s.Form.OpenToolStripMenuItem.PerformClick()
            s.Form.Button_Change.PerformClick()
            Assert.AreEqual({lockMessage, "Click 'OK' to change function.", lockMessage, "Click 'OK' to change function.", lockMessage}, s.Messages)
        End Using
        IO.File.Delete(table)
    End Sub

    <Test>
    Public Sub ReadAtOtherSettingsTimesOut()
        ' With the balance at 4800, the read at the form's starting speed gets no answer and no
        ' tab is made.
        Using s As New Session("--baud", "4800")
            s.Form.Button_Start.PerformClick()
            Assert.AreEqual({"Serial Port Read Timed Out!  "}, s.Messages)
            Assert.AreEqual(0, s.Form.TabControl1.TabCount)
        End Using
    End Sub
End Class
