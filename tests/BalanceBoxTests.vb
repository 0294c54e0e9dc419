''' <summary>
''' Exercises the balance box's read, auto-setting and ID paths, each test in its own Session so
''' settings, port list and messages start fresh. Reads and auto setting get an answer only when the
''' speed, length and parity menus match the options the balance was started with, and the settings
''' found must survive a restart.
''' </summary>
Public Class BalanceBoxTests
    <Test>
    Public Sub ReadShowsModelSerialNumberAndId()
        Using s As New Session()
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual("SIM-220", s.Form.Label_TN.Text)
            Assert.AreEqual("T3071529", s.Form.Label_SN.Text)
            Assert.AreEqual("LAB-007", s.Form.TextBox_ID.Text)
            Assert.IsEmpty(s.Messages)
        End Using
    End Sub

    <Test>
    Public Sub ReadTimesOutAtOtherSettingsAndWorksOnceTheMenuMatches()
        ' The balance answers at 19200, 8 bits, no parity, but the menus start elsewhere, so the
        ' first read gets no answer.
        Using s As New Session("--baud", "19200", "--length", "8", "--parity", "none")
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual({"Serial Port Read Timed Out!  "}, s.Messages)
            Assert.AreEqual("", s.Form.Label_TN.Text)

            s.Form.BPS_19200.PerformClick()
            s.Form.LENGTH_8.PerformClick()
            s.Form.PARITY_NONE.PerformClick()
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual("SIM-220", s.Form.Label_TN.Text)
            ' Still one message: the successful read adds none.
            Assert.AreEqual(1, s.Messages.Count)
        End Using
    End Sub

    <Test>
    Public Sub AutoSettingFindsTheBalanceAndKeepsItsSettings()
        Using s As New Session("--baud", "9600", "--length", "8", "--parity", "none")
            ' An empty COM1 entry joins COM5, and the restart lists both, sorted by the number
            ' after "Serial Port(COM". That puts COM1 at index 0 and COM5 at index 1.
            IO.File.WriteAllText(IO.Path.Combine(s.Folder, "COM1"), "")
            s.Restart()
            s.Form.ComboBox_Com.SelectedIndex = 1
            s.Form.Button_AutoSetting.PerformClick()
            Assert.AreEqual({"Successfully completed."}, s.Messages)
            Assert.IsTrue(s.Form.BPS_9600.Checked And s.Form.LENGTH_8.Checked And s.Form.PARITY_NONE.Checked)
            Assert.IsFalse(s.Form.BPS_2400.Checked Or s.Form.LENGTH_7.Checked Or s.Form.PARITY_EVEN.Checked)

            ' A new form loads the saved settings, so the menus and the port must come back as
            ' auto setting left them.
            s.Restart()
            Assert.IsTrue(s.Form.BPS_9600.Checked And s.Form.LENGTH_8.Checked And s.Form.PARITY_NONE.Checked)
            StringAssert.StartsWith("COM5 ", s.Form.ComboBox_Com.Text)
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual("SIM-220", s.Form.Label_TN.Text)
        End Using
    End Sub

    <Test>
    Public Sub AutoSettingFallsBackWhenNoFramingAnswers()
        Using s As New Session("--length", "8", "--parity", "even")
            s.Form.BPS_600.PerformClick()
            s.Form.Button_AutoSetting.PerformClick()
            ' No setting finds the balance. The error is shown, and the menus end at 2400, 7 bits,
            ' even parity, not the 600 picked before.
            Assert.AreEqual({"Communication Error!  "}, s.Messages)
            Assert.IsTrue(s.Form.BPS_2400.Checked And s.Form.LENGTH_7.Checked And s.Form.PARITY_EVEN.Checked)
            Assert.IsFalse(s.Form.BPS_600.Checked)
        End Using
    End Sub
End Class
