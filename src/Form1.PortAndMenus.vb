' Handles the form's serial link to a device and the File and filter menus around the settings
' table in DataTable1. Initialize and Open disable the controls and show progress at the start,
' then re-enable them through StartRoutine_End, or StartRoutine_Error when a read-back check
' fails. Commands go out through StartCommand with a CR LF ending. Replies come back through the
' DataReceived handler, which takes data into RecvDat only while Com_Start_Flag is set. The
' framing lives in Bps_buff, Length_buff and Parity_buff, which the menu clicks, Auto_Connect and
' the saved settings all write, and OptionSet copies them onto the port before it opens.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Asks for confirmation, then opens the port, sends OFF, checks the lock, writes the
    ''' initialization, and reads the table back through the TN, VR, CAT and FNC checks before
    ''' sending ON and closing the port. Every helper result here is an Integer, and any nonzero
    ''' value counts as an error and goes to Error_Disp.
    ''' </summary>
    Private Sub Button_Init_Click(sender As Object, e As EventArgs) Handles Button_Init.Click
        Dim result As Integer
        Dim write_result As Integer
        Dim sys_name As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim res As DialogResult

        ' Only the exact culture name ja-JP gets the Japanese prompt; any other name, including an
        ' empty invariant name, gets the English text.
        If sys_name = "ja-JP" Then
            res = MessageBox.Show("[OK]をクリックして設定を初期化します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        Else
            res = MessageBox.Show("Click 'OK' to initialize function.", "Confirmation", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        End If

        If res = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Controls are disabled without StartRoutine_Start, so the table and tabs are not reset
        ' until after the write has been sent.
        Function_PN(0)
        '-------------------------------------------
        'Start
        '-------------------------------------------

        Progress = 0
        Progress_ED(True)
        ProgressChanged(Progress + 1)

        ' If the port cannot be opened, StartRoutine_End re-enables the controls and the current
        ' table is left as it was.
        result = RsOpen()
        If result Then
            ErrorMessage_Com()
            StartRoutine_End()
            Exit Sub
        End If
        '-------------------------------------------
        SaveMySettings()
        '-------------------------------------------
        Send_OFF()
        Delay(1)
        ' The flag is set only after OFF and the delay; while it is False, DataReceived leaves
        ' incoming bytes unread.
        Com_Start_Flag = True
        '-------------------------------------------
        result = Lock_check()
        If result Then
            Error_Disp(result)
        Else
            Puse_check()
            ' The write result is kept rather than acted on, so the table is still reset and read
            ' back from the device even when the write reported an error.
            write_result = Fnc_init_write()
            ProgressChanged(100)
            '-------------------------------------------
            StartRoutine_Start(START_TABLE_RESET)
            '-------------------------------------------

            Puse_check()
            result = Lock_check()
            If result Then
                Error_Disp(result)
            Else
                Delay(PUSE_OFF)
                ' The four checks run in a fixed order. The first nonzero result closes the port
                ' without sending ON and leaves through StartRoutine_Error, which re-enables
                ' controls but not TextBox_ID, Button_Change2 or Button_Undo2.
                result = TN_Check(START_FNC)
                If result Then
                    Error_Disp(result)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If
                result = VR_Check(1)
                If result Then
                    Error_Disp(result)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If
                result = CAT_Check()
                If result Then
                    Error_Disp(result)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If

                result = FNC_Check()
                If result Then
                    Error_Disp(result)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If

                ' Open runs the same display sequence, but without the two Separate calls and with
                ' FILE_OPEN_FNC in place of START_READ_FNC.
                CAT_Count()
                FNC_Count()
                CAT_Separate()
                FNC_Separate()
                CAT_Show()
                FNC_Show(START_READ_FNC)
                CAT_Remove()

                ' The write's own result is reported once the table has been read again.
                If write_result Then
                    Error_Disp(write_result)
                Else
                    CompletedMessage()
                End If
            End If
        End If

        ' Both branches of the lock check reach this point, so ON is sent even when the lock check
        ' or the second lock check failed.
        Send_ON()
        RsClose()
        StartRoutine_End()
    End Sub

#Region "File"
    Private Sub FileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileToolStripMenuItem.Click

    End Sub

    Private Sub FileToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles FileToolStripMenuItem.DropDownOpening
        ' Save is offered only when the table holds more than the four header rows DataTable_Reset
        ' creates. For example, 4 rows disables Save and 5 enables it.
        If DataTable1.Rows.Count > 4 Then
            SaveToolStripMenuItem.Enabled = True
        Else
            SaveToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim str As String
        Dim error_flag As Boolean = False

        ' Cancelling the dialog skips the load and goes straight to StartRoutine_End, leaving the
        ' current table untouched.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            '----------------------------------------------------

            StartRoutine_Start(START_TABLE_RESET)

            ' StartRoutine_Start(START_TABLE_RESET) has just written the four header rows. They are
            ' cleared here because the file must supply its own, and at least 4 rows must come back
            ' or the load fails.
            DataTable1.Rows.Clear()

            '------------------------------------------------------
            '***   CSV Open
            '------------------------------------------------------
            Dim MyLine As String() ' これまでの例と違い配列である点に注意する
            ' The Using block closes the reader on every exit, including the jumps to CSV_End,
            ' which lies inside the block.
            Using MyReader As New TextFieldParser(OpenFileDialog1.FileName, Encoding.GetEncoding("shift_jis"))
                'カンマで区切る(CSV形式）が、セミコロンで区切ることもできる
                MyReader.TextFieldType = FieldType.Delimited
                MyReader.SetDelimiters(",")

                'values‐Tの値をくくる " を除く
                MyReader.HasFieldsEnclosedInQuotes = True
                'Delimitedの区切り文字前後にスペース入れる
                MyReader.TrimWhiteSpace = False

                '実行
                While Not MyReader.EndOfData
                    Try
                        ' A line the parser cannot split, such as one with an unmatched quote, is
                        ' skipped without failing the load and without advancing the progress
                        ' count.
                        MyLine = MyReader.ReadFields()
                    Catch ex As Exception
                        Continue While
                    End Try
                    ' A line with fewer than 12 fields stops the read at once and marks the whole
                    ' file as bad.
                    If MyLine.Length < 12 Then
                        error_flag = True
                        GoTo CSV_End
                    End If
                    ' Each field array becomes one row in column order, so the file's first lines
                    ' take the place of the header rows cleared above.
                    DataTable1.Rows.Add(MyLine)
                    ' A function's setting value has to be one of its choices, 0 to the upper limit.
                    If DataTable1.Rows.Count > TABLE_ROW_DATA AndAlso MyLine(TABLE_FNC_CAT) <> "" Then
                        ' Only rows past TABLE_ROW_DATA that carry a class number in the function
                        ' columns are checked. IsNumeric is tested first and AndAlso
                        ' short-circuits, so CInt never sees a non-numeric setting. With an upper
                        ' limit of 5, a setting of 3 passes, while 6 or -1 sets the error flag.
                        If Not (IsNumeric(MyLine(TABLE_FNC_SET)) AndAlso CInt(MyLine(TABLE_FNC_SET)) >= 0 AndAlso CInt(MyLine(TABLE_FNC_SET)) <= CInt(MyLine(TABLE_FNC_LIMIT))) Then
                            error_flag = True
                            GoTo CSV_End
                        End If
                    End If
                    ' Progress was zeroed by StartRoutine_Start, so it counts the lines added to
                    ' the table.
                    Progress = Progress + 1
                    ' This scale assumes about 150 lines. For example, 75 lines gives 50; past
                    ' that the bar stays full.
                    ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
                End While
CSV_End:
                ' This point is reached both at the end of the data and by the jumps above, so the
                ' row-count test also runs after a rejected line.
                If DataTable1.Rows.Count < 4 Then error_flag = True
            End Using
            '----------------------------------------
            If error_flag Then
                ' The partly loaded rows are replaced by fresh header rows. The tabs and the file
                ' name label stay as StartRoutine_Start cleared them.
                Error_Disp(Error_code.CsvData)
                error_flag = False
                DataTable_Reset()
                GoTo Error_Exit
            End If
            '----------------------------------------

            str = OpenFileDialog1.FileName ' フルパスでファイル名取得
            ' Keeps only the part after the last backslash, so C:\data\set.csv shows as set.csv. A
            ' name with no backslash is kept whole because LastIndexOf returns -1.
            str = str.Substring(str.LastIndexOf("\") + 1) ' 指定文字位置以降の文字列
            Label7.Text = str

            DataTable1.Rows.Add()

            '----------------------------------------
            CAT_Count()
            FNC_Count()
            CAT_Show()
            FNC_Show(FILE_OPEN_FNC)
            Flt_Show()
            CAT_Remove()
            ProgressChanged(100)
            ' FileOpen_Flag is set only after a load that passed every check.
            FileOpen_Flag = True
        End If
Error_Exit:
        StartRoutine_End()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        ' Table_Set_Change runs before the write, so its changes to DataTable1 are in the saved
        ' file. No column-name line is written, so the file holds only table rows, like the files
        ' Open reads.
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            '------------------------------------------------------
            '***   CSV Save
            '------------------------------------------------------
            Table_Set_Change()
            ConvertDataTableToCsv(DataTable1, SaveFileDialog1.FileName, False)
            ' Save_Flag stays set until the next StartRoutine_End clears it.
            Save_Flag = True
        End If
    End Sub

    ''' <summary>
    ''' Writes each row as one line in Shift_JIS, the encoding Open reads; the column names come
    ''' first only when writeHeader is True.
    ''' </summary>
    Private Sub ConvertDataTableToCsv(ByVal dt As DataTable, ByVal csvPath As String, ByVal writeHeader As Boolean)
        ' One list is reused for every line and cleared before each row.
        Dim fields As New List(Of String)

        ' Passing False for append overwrites any existing file at csvPath.
        Using writer As New StreamWriter(csvPath, False, Encoding.GetEncoding("shift_jis"))
            If writeHeader Then
                For Each col As DataColumn In dt.Columns
                    fields.Add(EncloseDoubleQuotesIfNeed(col.ColumnName))
                Next
                writer.WriteLine(String.Join(",", fields))
            End If
            For Each row As DataRow In dt.Rows
                fields.Clear()
                For Each col As DataColumn In dt.Columns
                    ' ToString turns a DBNull cell into empty text, so an unset cell is written as
                    ' nothing between two commas.
                    fields.Add(EncloseDoubleQuotesIfNeed(row.Item(col).ToString))
                Next
                writer.WriteLine(String.Join(",", fields))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A field with a comma, a double quote, a line break or spaces at either end is enclosed in
    ''' double quotes, and its double quotes are doubled.
    ''' </summary>
    Private Function EncloseDoubleQuotesIfNeed(ByVal field As String) As String
        ' For example, a"b is written as "a""b", a field with a leading space such as " x" is
        ' quoted, and abc is written unchanged. Only spaces count for the trim test, so a field
        ' padded with a tab is not quoted.
        If field.IndexOfAny({""""c, ","c, ControlChars.Cr, ControlChars.Lf}) >= 0 Or field <> field.Trim(" "c) Then
            Return """" & field.Replace("""", """""") & """"
        End If
        Return field
    End Function

    Private Sub EndToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EndToolStripMenuItem.Click
        ' The close flag is raised before the port closes, so a waiting loop such as the one in
        ' Auto_Connect stops on its next pass.
        Form_End()
        Me.Close()
    End Sub
#End Region

#Region "Menu"
    Private Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1_Standard.Click
        ' Both radio buttons go through Flt_Change with the clicked button passed first.
        Flt_Change(RadioButton1_Standard, RadioButton2_User)
    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2_User.Click
        Flt_Change(RadioButton2_User, RadioButton1_Standard)
    End Sub

    ''' <summary>
    ''' A table without a filter value ("0" or "1" in row 1, column 6) keeps the buttons as Flt_Show
    ''' shows it, whatever the click did to them.
    ''' </summary>
    Private Sub Flt_Change(ByVal Chosen As RadioButton, ByVal Other As RadioButton)
        Dim flt As String = DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET).ToString

        ' Any value other than the text 0 or 1 rejects the change, including the text a fresh
        ' table puts in this cell. Only a click on User reports an error.
        If flt <> "0" And flt <> "1" Then
            If Chosen Is RadioButton2_User Then
                Error_Disp(Error_code.Flt)
            End If
            Flt_Show()
            Exit Sub
        End If
        ' On an accepted click only the buttons and FltChange_Flag change; the table's filter cell
        ' keeps its value here.
        Chosen.Checked = True
        Other.Checked = False
        FltChange_Flag = True
    End Sub

    Private Sub Flt_Show()
        ' Only the exact text 1 selects User; 0, an empty cell or any other text shows Standard.
        If DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET).ToString = "1" Then
            RadioButton2_User.Checked = True
            RadioButton1_Standard.Checked = False
        Else
            RadioButton1_Standard.Checked = True
            RadioButton2_User.Checked = False
        End If
    End Sub
#End Region

    Private Sub Timer_Blink_Tick(sender As Object, e As EventArgs) Handles Timer_Blink.Tick
        If SerialPort1.IsOpen Then
            ' While the port is open, cycl_cnt toggles between 0 and 1 on each tick, alternating
            ' two icons. Once the port closes, the next tick restores the normal icon.
            cycl_cnt = (cycl_cnt + 1) Mod 2

            If cycl_cnt = 0 Then
                Icon = My.Resources.MISC13
            Else
                Icon = My.Resources.MISC15
            End If
        Else
            Icon = My.Resources.ICON
        End If
    End Sub

    Private Sub StartRoutine_Start(table_change As Integer)
        ' Only START_TABLE_RESET clears the table, tabs and file name and rebuilds the header
        ' rows. Any other value only disables the controls and shows progress.
        If table_change = START_TABLE_RESET Then
            DataTable1.Clear()
            TabControl1.TabPages.Clear()
            Label7.Text = ""
            DataTable_Reset()
            StartBtn_Flag = False
            FileOpen_Flag = False
        End If

        Function_PN(0)

        Progress = 0
        Progress_ED(True)
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub StartRoutine_End()
        ' Pairs with StartRoutine_Start. Clearing RecvDat and Com_Start_Flag means the next serial
        ' operation starts from an empty receive buffer, with DataReceived idle until the flag is
        ' set again.
        Function_PN(1)
        Progress_ED(False)
        RecvDat = ""
        Com_Start_Flag = False
        Save_Flag = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub StartRoutine_Error()
        ' Used after a failed read-back check, once the caller has already closed the port. Unlike
        ' StartRoutine_End, it leaves the ID editing controls disabled.
        Start_PN(1)
        Auto_PN(1)
        COM_PN(1)
        RS232C_StripMenu_PN(1)
        File_StripMenu_PN(1)
        Flt_radiobtn_PN(1)
        TabControl1.Enabled = True
        If TabControl1.TabPages.Count > 0 Then
            Button_Change.Enabled = True
            Button_Undo.Enabled = True
            Button_Init.Enabled = True
        End If
        Progress_ED(False)
        RecvDat = ""
        Com_Start_Flag = False
        Save_Flag = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DataTable_Reset()
        ' Builds the four rows every table starts with. Cells not set here stay DBNull. The info
        ' row's setting cell holds text rather than 0 or 1, so Flt_Change rejects a filter change
        ' on a fresh table.
        DataTable1.Clear()

        For i = 0 To 3
            DataTable1.Rows.Add()
        Next
        DataTable1.Rows(TABLE_ROW_NOTE).Item(0) = "WinCT-ParamSet"
        DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET) = "You can only change this column"

        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_CAT_CAT) = "Class number"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_CAT_DISP) = "Display"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_CAT_CAP) = "Description"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_CAT) = "Class number"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_NO) = "Item number"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_LIMIT) = "Upper limit"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_SET) = "Setting value"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_INIT) = "Initial value"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_COM) = "Command name"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_DISP) = "Display"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_CAP) = "Description"
        DataTable1.Rows(TABLE_ROW_CAP).Item(TABLE_FNC_VALCAP) = "Description of setting value"
    End Sub

    Private Function RsOpen()
        ' Returns OK at once when the port is already open, without running OptionSet. A framing
        ' change therefore takes effect only after the port is closed and reopened.
        If SerialPort1.IsOpen = False Then
            OptionSet()
            Try
                SerialPort1.Open()
                ' Drops any bytes received before this open. Any exception from Open or
                ' DiscardInBuffer maps to ERROR_COMOPEN.
                SerialPort1.DiscardInBuffer()
            Catch
                Return ERROR_COMOPEN
            End Try
        End If

        Return OK
    End Function

    Private Sub RsClose()
        If SerialPort1.IsOpen = True Then
            ' Errors from Close are swallowed, so callers can close on any path without handling a
            ' failure.
            Try
                SerialPort1.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub StartCommand(ByVal [Command] As String)
        ' Appends CR LF. With the port closed, the command is dropped without an error.
        [Command] += vbCr & vbLf

        If SerialPort1.IsOpen Then
            SerialPort1.Write([Command])
        End If
    End Sub

    Private Sub Send_OFF()
        StartCommand("OFF")
    End Sub

    Private Sub Send_ON()
        StartCommand("ON")
    End Sub

    ''' <summary>
    ''' Runs on File > End and again on the close that follows; the reading loops stop on
    ''' Form_Close_Flag.
    ''' </summary>
    Private Sub Form_End()
        Form_Close_Flag = True
        RsClose()
    End Sub

    ''' <summary>
    ''' SerialPort raises this event on a worker thread, not the UI thread. RecvChangeFlag is True
    ''' only while RecvDat is being updated.
    ''' </summary>
    Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim recv As String

        Try
            '受信データがあるときのみ
            If (SerialPort1.BytesToRead > 0) Then
                If (Not (SerialPort1.IsOpen)) Then
                    Exit Sub
                End If

                If (Com_Start_Flag = False) Then
                    Exit Sub
                End If

                RecvChangeFlag = True

                recv = SerialPort1.ReadExisting

                ' Line feeds are dropped, so a reply ends in a bare CR, which Auto_Connect waits
                ' for. When character code 6 arrives, it and the first CR in the buffer are
                ' removed. For example, a buffer holding only code 6, CR and LF ends up empty.
                RecvDat = RecvDat & recv.Replace(vbLf, "")
                If RecvDat.Contains(ChrW(6)) Then
                    RecvDat = RecvDat.Remove(RecvDat.IndexOf(ChrW(6)), 1)
                    If RecvDat.Contains(vbCr) Then
                        RecvDat = RecvDat.Remove(RecvDat.IndexOf(vbCr), 1)
                    End If
                End If

                ' Past 1000 characters the whole buffer is dropped rather than trimmed.
                If Len(RecvDat) > 1000 Then
                    RecvDat = ""
                End If
                RecvChangeFlag = False
            End If
        Catch
        End Try
    End Sub

    Private Sub SerialPort1_ErrorReceived(sender As Object, e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort1.ErrorReceived
        ' Only a parity error clears RecvDat; other error types leave it as it is.
        If e.EventType = IO.Ports.SerialError.RXParity Then
            RecvDat = ""
        End If
    End Sub

    Private Sub OptionSet()
        Try
            ' The port name is the text before the first space of an entry such as COM3 followed
            ' by two spaces and the device name. With no selection or no space the exception is
            ' swallowed, and the port keeps its previous name and framing.
            Dim item As String = ComboBox_Com.SelectedItem.ToString
            Dim tgt As Integer = item.IndexOf(" ")
            SerialPort1.PortName = item.Substring(0, tgt)
            SerialPort1.BaudRate = Bps_buff
            SerialPort1.DataBits = Length_buff
            SerialPort1.Parity = Parity_buff
            SerialPort1.StopBits = IO.Ports.StopBits.One
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OptionReset()
        ' Sets 2400 bps, 7 data bits and even parity, the same framing Auto_Connect falls back to
        ' when no device answers.
        Bps_buff = 2400
        Length_buff = 7
        Parity_buff = IO.Ports.Parity.Even
        OptionSet()
        SerialPort1.WriteTimeout = 2000
        SerialPort1.ReadTimeout = 2000
    End Sub

    ''' <summary>
    ''' Tries every rate in BpsArray with three framings, and makes two attempts for each pair, 7 x
    ''' 3 x 2 = 42 attempts in all. An attempt sends OFF and ?SN, then waits until RecvDat holds a
    ''' CR. A WorkDat longer than three characters that starts with SN, counts as a found device. On
    ''' success, or after every attempt fails, the buffered framing is shown on the menu checks and
    ''' saved.
    ''' </summary>
    Private Function Auto_Connect() As Integer
        Dim result As Integer
        Dim BpsArray() As Integer = {2400, 9600, 19200, 38400, 600, 1200, 4800}
        Dim LengthArray() As Integer = {7, 7, 8}
        Dim ParityArray() As Integer = {IO.Ports.Parity.Even, IO.Ports.Parity.Odd, IO.Ports.Parity.None}

        For A As Integer = 0 To BpsArray.Length - 1
            Bps_buff = BpsArray(A)

            ' One index selects from both LengthArray and ParityArray, so the pairs are 7-even,
            ' 7-odd and 8-none, and 8 data bits are only tried without parity.
            For B As Integer = 0 To 2
                Length_buff = LengthArray(B)
                Parity_buff = ParityArray(B)
                ' Progress rises once per framing and once per attempt, up to 21 + 42 = 63 steps.
                Progress = Progress + 1
                ProgressChanged(Progress * 100 / PROGRESS_MAX_AUTO)

                For cnt As Integer = 0 To 1
                    ' A timed-out attempt closes the port, so this open runs OptionSet with the
                    ' new buffers. A port that cannot open ends the whole search at once with that
                    ' error.
                    result = RsOpen()
                    If result Then
                        Return result
                    End If

                    Send_OFF()
                    StartCommand("?SN")
                    sw.Reset()
                    sw.Start()

                    Do
                        ' Loops without sleeping. Each pass either analyses a complete reply or
                        ' passes SERIAL_SWITCH to timeout_comp, and a positive result there ends
                        ' this attempt.
                        If RecvDat.Contains(vbCr) Then

                            'レシーブ解析
                            RecvDataAnalysis()
                            If WorkDat.Length > 3 Then

                                If WorkDat.Substring(0, 3) = "SN," Then
                                    'ＯＮ信号
                                    Com_Start_Flag = False
                                    Send_ON()
                                    RsClose()
                                    sw.Stop()
                                    Auto_Apply()
                                    ProgressChanged(100)
                                    Return Error_code.No_Error
                                End If
                            End If
                        Else
                            result = timeout_comp(SERIAL_SWITCH)
                            If result > 0 Then
                                RsClose()
                                sw.Stop()
                                Exit Do
                            End If
                        End If

                        ' Checked on every pass, so File > End ends the wait even when no reply
                        ' and no timeout arrive.
                        If Form_Close_Flag Then
                            RsClose()
                            sw.Stop()
                            Return Error_code.Connect
                        End If
                    Loop

                    Progress = Progress + 1
                    ProgressChanged(Progress * 100 / PROGRESS_MAX_AUTO)
                Next
            Next
        Next
        ' No framing answered, so the default framing is restored and saved before the connection
        ' error is returned.
        Bps_buff = 2400
        Length_buff = 7
        Parity_buff = IO.Ports.Parity.Even
        Auto_Apply()
        Return Error_code.Connect
    End Function

    Private Sub ComPortCheck()
        Dim computer = "."
        ' Lists serial ports through WMI: Plug and Play devices of the class given by the GUID
        ' whose name contains (COM. For example, USB Serial Port (COM3) splits into USB Serial
        ' Port and 3), giving the entry COM3 followed by two spaces and the device text.
        Dim objWMIService = GetObject("winmgmts:\\" + computer + "\root\cimv2")
        Dim objItems As Object
        Dim Read() As String
        Dim read1() As String

        objItems = objWMIService.ExecQuery("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (Name like '%(COM%)')")

        ComboBox_Com.Items.Clear()
        DeviceID.Clear()

        If objItems.Count <> 0 Then
            For Each objitem In objItems
                Read = Split(objitem.Name, "(COM")
                read1 = Split(Read(1), ")")
                DeviceID.Add("COM" & read1(0))
                ComboBox_Com.Items.Add("COM" & read1(0) & "  " & Read(0))
            Next
        End If
        ' Items.Clear above leaves nothing selected, so a rebuilt list that is not empty gets its
        ' first entry chosen.
        If (ComboBox_Com.SelectedIndex = -1) And (ComboBox_Com.Items.Count <> 0) Then
            ComboBox_Com.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the port list each time the drop-down opens.
    ''' </summary>
    Private Sub ComboBox_COM_DropDown(sender As Object, e As EventArgs) Handles ComboBox_Com.DropDown
        Dim computer = "."
        Dim objWMIService = GetObject("winmgmts:\\" + computer + "\root\cimv2")
        Dim objItems As Object
        Dim Read() As String
        Dim max As Short
        Dim read1() As String

        ' The width is (longest device text + 5) * 10 pixels, with a floor of 7 characters. For
        ' example, a 20-character name gives 250, and any shorter name than 7 gives 120.
        max = 7
        objItems = objWMIService.ExecQuery("Select * from Win32_PNPEntity Where (ClassGuid = '{4D36E978-E325-11CE-BFC1-08002BE10318}') and (Name like '%(COM%)')")

        ComboBox_Com.Items.Clear()
        DeviceID.Clear()

        If objItems.Count <> 0 Then
            For Each objitem In objItems
                Read = Split(objitem.Name, "(COM")
                If Len(Read(0)) > max Then
                    max = Len(Read(0))
                End If
                read1 = Split(Read(1), ")")
                DeviceID.Add("COM" & read1(0))
                ComboBox_Com.Items.Add("COM" & read1(0) & "  " & Read(0))
            Next
        End If
        '-------------------------------------------
        ComboBox_Com.DropDownWidth = (max + 5) * 10
        '-------------------------------------------
    End Sub

    Private Sub ComboBox_COM_DropDownClosed(sender As Object, e As EventArgs) Handles ComboBox_Com.DropDownClosed
        ' If the user closes the list without choosing, the first port is selected whenever one
        ' exists.
        If (ComboBox_Com.SelectedIndex = -1) And (ComboBox_Com.Items.Count <> 0) Then
            ComboBox_Com.SelectedIndex = 0
        End If
    End Sub

    Private Sub COM_PN(Y_N As Byte)
        ' A value of 1 enables and any other value disables; the other _PN helpers below follow
        ' the same rule.
        If Y_N = 1 Then
            ComboBox_Com.Enabled = True
        Else
            ComboBox_Com.Enabled = False
        End If
    End Sub
    Private Sub RS232C_StripMenu_PN(Y_N As Byte)
        If Y_N = 1 Then
            RS232CToolStripMenuItem.Enabled = True
        Else
            RS232CToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub File_StripMenu_PN(Y_N As Byte)
        If Y_N = 1 Then
            FileToolStripMenuItem.Enabled = True
        Else
            FileToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub Flt_radiobtn_PN(Y_N As Byte)
        If Y_N = 1 Then
            RadioButton1_Standard.Enabled = True
            RadioButton2_User.Enabled = True
        Else
            RadioButton1_Standard.Enabled = False
            RadioButton2_User.Enabled = False
        End If
    End Sub

    Private Sub Start_PN(Y_N As Byte)
        If Y_N = 1 Then
            Button_Start.Enabled = True
            Button_Start1.Enabled = True
        Else
            Button_Start.Enabled = False
            Button_Start1.Enabled = False
        End If
    End Sub

    Private Sub Auto_PN(Y_N As Byte)
        If Y_N = 1 Then
            Button_AutoSetting.Enabled = True
        Else
            Button_AutoSetting.Enabled = False
        End If
    End Sub

    Private Sub ID_PN(Y_N As Byte)
        If Y_N = 1 Then
            TextBox_ID.Enabled = True
        Else
            TextBox_ID.Enabled = False
        End If
    End Sub

    Private Sub Function_PN(Y_N As Byte)
        ' With 1, the connection controls are always enabled, the ID editing controls only when
        ' TextBox_ID has text, and the table buttons only when tabs exist. Any other value
        ' disables all of them, including the ones 1 enables only conditionally.
        If Y_N = 1 Then
            RS232CToolStripMenuItem.Enabled = True
            ComboBox_Com.Enabled = True
            Button_Start.Enabled = True
            Button_Start1.Enabled = True
            Button_AutoSetting.Enabled = True
            RadioButton1_Standard.Enabled = True
            RadioButton2_User.Enabled = True
            TabControl1.Enabled = True
            If TextBox_ID.Text.Length > 0 Then
                TextBox_ID.Enabled = True
                Button_Change2.Enabled = True
                Button_Undo2.Enabled = True
            End If
            TabControl1.Enabled = True
            If TabControl1.TabPages.Count > 0 Then
                Button_Change.Enabled = True
                Button_Undo.Enabled = True
                Button_Init.Enabled = True
            End If
            FileToolStripMenuItem.Enabled = True
        Else
            RS232CToolStripMenuItem.Enabled = False
            ComboBox_Com.Enabled = False
            Button_Start.Enabled = False
            Button_Start1.Enabled = False
            Button_AutoSetting.Enabled = False
            TextBox_ID.Enabled = False
            Button_Change.Enabled = False
            Button_Undo.Enabled = False
            Button_Init.Enabled = False
            Button_Change2.Enabled = False
            Button_Undo2.Enabled = False
            FileToolStripMenuItem.Enabled = False
            RadioButton1_Standard.Enabled = False
            RadioButton2_User.Enabled = False
            TabControl1.Enabled = False
        End If
    End Sub

    Private Sub DispReset()
        ' Clears the device identity, date and time fields, and advances the progress bar by one
        ' step.
        Label_TN.Text = ""
        Label_SN.Text = ""
        TextBox_ID.Text = ""
        TextBox_Date.Text = ""
        YM_Reset()
        TextBox_Time.Text = ""
        ProgressChanged(Progress + 1)
    End Sub
    Private Sub YM_Reset()
        RadioButton_YMD.Checked = False
        RadioButton_MDY.Checked = False
        RadioButton_DMY.Checked = False
    End Sub

#Region "Bps, Leng, Parity"
    Private Sub Bps_Check_Reset()
        BPS_600.Checked = False
        BPS_1200.Checked = False
        BPS_2400.Checked = False
        BPS_4800.Checked = False
        BPS_9600.Checked = False
        BPS_19200.Checked = False
        BPS_38400.Checked = False
    End Sub
    Private Sub Length_Check_Reset()
        LENGTH_7.Checked = False
        LENGTH_8.Checked = False
    End Sub
    Private Sub Parity_Check_Reset()
        PARITY_EVEN.Checked = False
        PARITY_ODD.Checked = False
        PARITY_NONE.Checked = False
    End Sub
    Private Sub BPS_600_Click(sender As Object, e As EventArgs) Handles BPS_600.Click
        ' Each menu click unchecks its group, checks itself and stores the value for OptionSet.
        ' RsOpen does not reconfigure an open port, so the change applies at the next open.
        Bps_Check_Reset()
        BPS_600.Checked = True
        Bps_buff = 600
    End Sub

    Private Sub BPS_1200_Click(sender As Object, e As EventArgs) Handles BPS_1200.Click
        Bps_Check_Reset()
        BPS_1200.Checked = True
        Bps_buff = 1200
    End Sub

    Private Sub BPS_2400_Click(sender As Object, e As EventArgs) Handles BPS_2400.Click
        Bps_Check_Reset()
        BPS_2400.Checked = True
        Bps_buff = 2400
    End Sub

    Private Sub BPS_4800_Click(sender As Object, e As EventArgs) Handles BPS_4800.Click
        Bps_Check_Reset()
        BPS_4800.Checked = True
        Bps_buff = 4800
    End Sub

    Private Sub BPS_9600_Click(sender As Object, e As EventArgs) Handles BPS_9600.Click
        Bps_Check_Reset()
        BPS_9600.Checked = True
        Bps_buff = 9600
    End Sub

    Private Sub BPS_19200_Click(sender As Object, e As EventArgs) Handles BPS_19200.Click
        Bps_Check_Reset()
        BPS_19200.Checked = True
        Bps_buff = 19200
    End Sub

    Private Sub BPS_38400_Click(sender As Object, e As EventArgs) Handles BPS_38400.Click
        Bps_Check_Reset()
        BPS_38400.Checked = True
        Bps_buff = 38400
    End Sub

    Private Sub LENGTH_7_Click(sender As Object, e As EventArgs) Handles LENGTH_7.Click
        Length_Check_Reset()
        LENGTH_7.Checked = True
        Length_buff = 7
    End Sub

    Private Sub LENGTH_8_Click(sender As Object, e As EventArgs) Handles LENGTH_8.Click
        Length_Check_Reset()
        LENGTH_8.Checked = True
        Length_buff = 8
    End Sub

    Private Sub PARITY_EVEN_Click(sender As Object, e As EventArgs) Handles PARITY_EVEN.Click
        Parity_Check_Reset()
        PARITY_EVEN.Checked = True
        Parity_buff = IO.Ports.Parity.Even
    End Sub

    Private Sub PARITY_ODD_Click(sender As Object, e As EventArgs) Handles PARITY_ODD.Click
        Parity_Check_Reset()
        PARITY_ODD.Checked = True
        Parity_buff = IO.Ports.Parity.Odd
    End Sub

    Private Sub PARITY_NONE_Click(sender As Object, e As EventArgs) Handles PARITY_NONE.Click
        Parity_Check_Reset()
        PARITY_NONE.Checked = True
        Parity_buff = IO.Ports.Parity.None
    End Sub

    Private Sub Auto_Apply()
        ' Mirrors the buffers onto the menu checks and saves them. A value outside the listed
        ' cases leaves that group's checks unchanged but is still saved.
        Auto_Bps_Apply()
        Auto_Length_Apply()
        Auto_Parity_Apply()
        SaveMySettings()
    End Sub

    Private Sub Auto_Bps_Apply()
        Select Case Bps_buff
            Case 600
                Bps_Check_Reset()
                BPS_600.Checked = True
            Case 1200
                Bps_Check_Reset()
                BPS_1200.Checked = True
            Case 2400
                Bps_Check_Reset()
                BPS_2400.Checked = True
            Case 4800
                Bps_Check_Reset()
                BPS_4800.Checked = True
            Case 9600
                Bps_Check_Reset()
                BPS_9600.Checked = True
            Case 19200
                Bps_Check_Reset()
                BPS_19200.Checked = True
            Case 38400
                Bps_Check_Reset()
                BPS_38400.Checked = True
        End Select
    End Sub

    Private Sub Auto_Length_Apply()
        Select Case Length_buff
            Case 7
                Length_Check_Reset()
                LENGTH_7.Checked = True
            Case 8
                Length_Check_Reset()
                LENGTH_8.Checked = True
        End Select
    End Sub

    Private Sub Auto_Parity_Apply()
        Select Case Parity_buff
            Case IO.Ports.Parity.Even
                Parity_Check_Reset()
                PARITY_EVEN.Checked = True
            Case IO.Ports.Parity.Odd
                Parity_Check_Reset()
                PARITY_ODD.Checked = True
            Case IO.Ports.Parity.None
                Parity_Check_Reset()
                PARITY_NONE.Checked = True
        End Select
    End Sub
#End Region

    Private Sub LoadMySettings()
        ' The saved text goes straight into the box. Auto_Apply then shows the restored framing
        ' and writes it back to the settings.
        ComboBox_Com.Text = My.Settings.Port
        Bps_buff = My.Settings.BPS
        Length_buff = My.Settings.Length
        Parity_buff = My.Settings.Parity
        Auto_Apply()
    End Sub

    Private Sub SaveMySettings()
        ' Stores the whole combo text, including the device name, not only the port name.
        My.Settings.Port = ComboBox_Com.Text
        My.Settings.BPS = Bps_buff
        My.Settings.Length = Length_buff
        My.Settings.Parity = Parity_buff
        My.Settings.Save()
    End Sub

    Private Sub ProgressInit()
        ProgressBar1.MarqueeAnimationSpeed = 25
        ProgressBar1.Value = 0
        Me.Refresh()
    End Sub

    Private Sub ProgressChanged(flaction As Integer)
        ' Values above Maximum are clamped, so progress scales that run past 100 leave the bar
        ' full. DoEvents lets the window repaint and take input during the long loops, which run
        ' on the UI thread.
        ProgressBar1.Value = Math.Min(flaction, ProgressBar1.Maximum)
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub Progress_ED(Y_N As Boolean)
        If Y_N = True Then
            ProgressBar1.Visible = True
            Label_Process.Visible = True
        Else
            ProgressBar1.Visible = False
            Label_Process.Visible = False
        End If
    End Sub

    Private Sub CompletedMessage()
        Dim sys_name As String = System.Globalization.CultureInfo.CurrentCulture.Name

        ' Uses the same culture test as the Initialize prompt: only ja-JP gets the Japanese
        ' message.
        If sys_name = "ja-JP" Then
            MsgBox("正常に完了しました。")
        Else
            MsgBox("Successfully completed.")
        End If
    End Sub
End Class
