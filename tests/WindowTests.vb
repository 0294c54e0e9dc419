''' <summary>
''' Checks that the form opens listing the single port in the session folder as "COM5  Serial Port",
''' and that File &gt; End hides it and closes an open port.
''' </summary>
Public Class WindowTests
    <Test>
    Public Sub OpensAndListsTheBalancePort()
        Using s As New Session()
            Assert.IsTrue(s.Form.Visible)
            Assert.AreEqual({"COM5  Serial Port"}, s.Form.ComboBox_Com.Items)
            Assert.AreEqual("COM5  Serial Port", s.Form.ComboBox_Com.Text)
        End Using
    End Sub

    <Test>
    Public Sub FileEndClosesTheWindowAndThePort()
        Using s As New Session()
            s.Form.SerialPort1.Open()
            s.Form.EndToolStripMenuItem.PerformClick()
            Assert.IsFalse(s.Form.Visible)
            Assert.IsFalse(s.Form.SerialPort1.IsOpen)
        End Using
    End Sub
End Class
