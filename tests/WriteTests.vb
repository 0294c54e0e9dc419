''' <summary>
''' Writes the ID and the function table, each only after a confirmation answered OK, then reads
''' them back to show the balance holds them. Undo restores the read values. Edited saved tables
''' drive the refusals of a value, an initial value or another software version. Two tests end by
''' removing the port, so a write stops at the open error.
''' </summary>
Public Class WriteTests
    ''' <summary>Removes the balance's port, then expects a write to stop at the port's message.</summary>
    Private Shared Sub WriteStopsWhereThePortDoesNotOpen(s As Session, change As Button)
        ' With COM5 gone, the chosen port has nothing behind it and cannot open.
        IO.File.Delete(IO.Path.Combine(s.Folder, "COM5"))
        s.Messages.Clear()
        change.PerformClick()
        ' The confirmation still comes first, and the button stays enabled for another try.
        Assert.AreEqual({"Click 'OK' to change function.", "Can not Open!" & vbCr & "Please Check Setting of Com Port."}, s.Messages)
        Assert.IsTrue(change.Enabled)
    End Sub

    <Test>
    Public Sub ChangeWritesTheIdAndUndoPutsTheReadOneBack()
        Using s As New Session()
            s.Form.Button_Start1.PerformClick()
            s.Form.TextBox_ID.Text = "NEW-01"
            ' Cancel at the confirmation writes nothing: only that message appears, and a new read
            ' gives the old ID.
            s.Answers.Enqueue(DialogResult.Cancel)
            s.Form.Button_Change2.PerformClick()
            Assert.AreEqual(1, s.Messages.Count)
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual("LAB-007", s.Form.TextBox_ID.Text)

            s.Form.TextBox_ID.Text = "NEW-01"
            s.Form.Button_Change2.PerformClick()
            Assert.AreEqual("Successfully completed.", s.Messages.Last())
            Assert.AreEqual("NEW-01", s.Form.TextBox_ID.Text)
            s.Form.TextBox_ID.Text = "X"
            ' Undo gives NEW-01, not the LAB-007 read at first, and a fresh read agrees.
            s.Form.Button_Undo2.PerformClick()
            Assert.AreEqual("NEW-01", s.Form.TextBox_ID.Text)
            s.Form.Button_Start1.PerformClick()
            Assert.AreEqual("NEW-01", s.Form.TextBox_ID.Text)

            WriteStopsWhereThePortDoesNotOpen(s, s.Form.Button_Change2)
        End Using
    End Sub

    <Test>
    Public Sub RefusedIdGivesAnErrorMessage()
        Using s As New Session()
            s.Form.Button_Start1.PerformClick()
            s.Form.TextBox_ID.Text = ""
            ' PerformClick does nothing on a disabled button, so it is enabled by hand to send the
            ' empty ID.
            s.Form.Button_Change2.Enabled = True
            s.Form.Button_Change2.PerformClick()
            Assert.AreEqual("Recieve Data Error!  ", s.Messages.Last())
        End Using
    End Sub

    <Test>
    Public Sub ChangeWritesTheTableAndTheFilter()
        Using s As New Session()
            s.Form.Button_Start.PerformClick()
            s.Choice("Cond").SelectedIndex = 0
            ' Index 24 is the top of Cint's 0-24 range, which reads back as "24".
            s.Choice("Cint").SelectedIndex = 24
            s.Form.RadioButton2_User.PerformClick()
            Assert.IsTrue(s.Form.RadioButton2_User.Checked)
            s.Form.Button_Change.PerformClick()
            Assert.AreEqual({"Click 'OK' to change function.", "Successfully completed."}, s.Messages)

            s.Form.Button_Start.PerformClick()
            Assert.AreEqual("Fast", s.Choice("Cond").Text)
            Assert.AreEqual("24", s.Choice("Cint").Text)
            Assert.IsTrue(s.Form.RadioButton2_User.Checked)

            WriteStopsWhereThePortDoesNotOpen(s, s.Form.Button_Change)
        End Using
    End Sub

    <Test>
    Public Sub UndoPutsTheTableValuesBack()
        Using s As New Session()
            s.Form.Button_Start.PerformClick()
            s.Choice("Cond").SelectedIndex = 0
            s.Choice("dF").SelectedIndex = 10
            ' Undo brings back the values of the last read, Slow and 0.5 s.
            s.Form.Button_Undo.PerformClick()
            Assert.AreEqual("Slow", s.Choice("Cond").Text)
            Assert.AreEqual("0.5 s", s.Choice("dF").Text)
        End Using
    End Sub

    <Test>
    Public Sub InitializeWritesTheInitialValuesAndReadsAgain()
        Using s As New Session()
            s.Form.Button_Start.PerformClick()
            s.Form.Button_Init.PerformClick()
            ' Init writes the initial values and reads the table again, so the lists show Middle,
            ' 0.2 s, Off and Key.
            Assert.AreEqual({"Click 'OK' to initialize function.", "Successfully completed."}, s.Messages)
            Assert.AreEqual("Middle", s.Choice("Cond").Text)
            Assert.AreEqual("0.2 s", s.Choice("dF").Text)
            Assert.AreEqual("Off", s.Choice("Cint").Text)
            Assert.AreEqual("Key", s.Choice("outM").Text)

            ' A refused initial value is reported, after the table is read again.
            s.Messages.Clear()
            ' The number just before #COND in Cond's row goes from 1 to 5. Init then gets a
            ' refusal naming Cond, while Cond reads back as Middle.
            OpenEdited(s, ",1,1,2,1,1,#COND,", ",1,1,2,1,5,#COND,")
            s.Form.Button_Init.PerformClick()
            Assert.AreEqual({"Click 'OK' to initialize function.", "The following parameters could not be set." & vbCr & "1) Cond" & vbCr}, s.Messages)
            Assert.AreEqual("Middle", s.Choice("Cond").Text)
        End Using
    End Sub

    ''' <summary>Reads the table, saves it, changes its text and opens it again.</summary>
    Private Shared Sub OpenEdited(s As Session, text As String, edited As String)
        s.Form.Button_Start.PerformClick()
        s.FilePath = IO.Path.Combine(s.Folder, "edited.csv")
        s.Form.SaveToolStripMenuItem.PerformClick()
        Dim csv = IO.File.ReadAllText(s.FilePath)
        ' The text must be present, or the replace would change nothing.
        StringAssert.Contains(text, csv)
        IO.File.WriteAllText(s.FilePath, csv.Replace(text, edited))
        ' The file dialog is answered with FilePath, so the edited file is what opens.
        s.Form.OpenToolStripMenuItem.PerformClick()
    End Sub

    <Test>
    Public Sub RefusedSettingsAreListedByName()
        Using s As New Session()
            ' Cond's row becomes 1,1,5,4,1 before #COND, a setting the balance will not take. The
            ' message lists Cond as item 1.
            OpenEdited(s, ",1,1,2,2,1,#COND,", ",1,1,5,4,1,#COND,")
            s.Form.Button_Change.PerformClick()
            Assert.AreEqual("The following parameters could not be set." & vbCr & "1) Cond" & vbCr, s.Messages.Last())
        End Using
    End Sub

    <Test>
    Public Sub TableOfAnotherVersionIsNotWritten()
        Using s As New Session()
            ' Only the version text changes. The re-read still shows Slow though Fast was picked,
            ' so nothing was written.
            OpenEdited(s, "Ver 1.04", "Ver 2.00")
            s.Choice("Cond").SelectedIndex = 0
            s.Form.Button_Change.PerformClick()
            Assert.AreEqual("It cannot be changed because the software version of the balance is different.", s.Messages.Last())
            s.Form.Button_Start.PerformClick()
            Assert.AreEqual("Slow", s.Choice("Cond").Text)
        End Using
    End Sub

    <Test>
    Public Sub UserIsRefusedOnABalanceWithoutTheFilter()
        Using s As New Session("--no-filter")
            s.Form.Button_Start.PerformClick()
            s.Form.RadioButton2_User.PerformClick()
            ' Without the filter, choosing User brings a message and Standard stays checked.
            Assert.AreEqual({"For this balance, 'User Setting' cannot be selected."}, s.Messages)
            Assert.IsTrue(s.Form.RadioButton1_Standard.Checked)
            Assert.IsFalse(s.Form.RadioButton2_User.Checked)
        End Using
    End Sub
End Class
