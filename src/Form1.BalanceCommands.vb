' Serial command layer of the form: it queries a balance for its identity, lock and pause state,
' categories and functions, stores the replies in DataTable1, builds a tab of settings per
' category, writes chosen settings back and shows localized errors. Each query sends a command,
' resets the shared stopwatch sw, and takes lines one at a time from RecvDat into WorkDat until
' the expected prefix arrives or the time limit passes. Categories and functions must be read and
' split before CAT_Show and FNC_Show run, because tab k and DataTable1 row TABLE_ROW_DATA + k hold
' the same category. Functions return Error_code values, which Error_Disp turns into messages, and
' most steps advance the shared Progress counter.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Error Message"
    Private Sub ErrorMessage_Com()

        Dim CurrentCultureName As String

        ' Only the exact culture name "ja-JP" gets the Japanese text; every other culture,
        ' including other Japanese variants, gets English, and the other message routines here
        ' choose their language the same way.
        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("ポートが開けません。" + vbCr + "COMポートの設定を確認してください。", MsgBoxStyle.Critical)
        Else
            MsgBox("Can not Open!" + vbCr + "Please Check Setting of Com Port.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub ErrorMessage_Connect()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("通信エラー", MsgBoxStyle.Critical)
        Else
            MsgBox("Communication Error!  ", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub ErrorMessage_Rx()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("データ受信エラー", MsgBoxStyle.Critical)
        Else
            MsgBox("Recieve Data Error!  ", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub ErrorMessage_Timeout()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("シリアルポートの読み取りがタイムアウトしました。", MsgBoxStyle.Critical)
        Else
            MsgBox("Serial Port Read Timed Out!  ", MsgBoxStyle.Critical)
        End If
    End Sub
    Private Sub ErrorMessage_Flt()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("この天びんでは、「ユーザー設定」を選択できません。", MsgBoxStyle.Critical)
        Else
            MsgBox("For this balance, 'User Setting' cannot be selected.", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' Builds a numbered list of the settings named in DataTable3 and shows it; with two refused
    ''' rows the text reads "1) name" and "2) name" on separate lines.
    ''' </summary>
    Private Sub ErrorMessage_SetPrameter()
        Dim CurrentCultureName As String
        Dim Param_Name As String = ""
        Try

            ' Each DataTable3 row holds a command name, or "Filter Setting"; a command is turned
            ' into its display name by matching it against the TABLE_FNC_COM column of each
            ' function row.
            For I As Integer = 0 To DataTable3.Rows.Count - 1
                If DataTable3.Rows(I).Item(0) = "Filter Setting" Then
                    Param_Name = DataTable3.Rows(I).Item(0)
                End If
                For J As Integer = 0 To Fnc_Num - 1
                    If DataTable3.Rows(I).Item(0) = DataTable1.Rows(TABLE_ROW_DATA + J).Item(TABLE_FNC_COM).ToString Then
                        Param_Name = DataTable1.Rows(TABLE_ROW_DATA + J).Item(TABLE_FNC_DISP).ToString
                    End If
                Next J
                ' The list is appended to the shared SetErrDat, so the Try only guards the table
                ' lookups and the message is still shown if a lookup throws.
                SetErrDat = SetErrDat & I + 1 & ") " & Param_Name & vbCr
            Next I
        Catch

        End Try

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name
        If CurrentCultureName = "ja-JP" Then
            MsgBox("次のパラメーターを設定できませんでした。" & vbCr & SetErrDat, MsgBoxStyle.Critical)
        Else
            MsgBox("The following parameters could not be set." & vbCr & SetErrDat, MsgBoxStyle.Critical)
        End If
        ' Cleared after display so the next refused write starts a fresh list instead of adding to
        ' this one.
        SetErrDat = ""

    End Sub


    Private Sub ErrorMessage_PasswordLock()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("天びんのパスワードロック機能を無効にしてください。", MsgBoxStyle.Critical)
        Else
            MsgBox("Please disable the password lock function of the balance.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub ErrorMessage_CsvData()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("ファイルを開けません。", MsgBoxStyle.Critical)
        Else
            MsgBox("File can not open.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub ErrorMessage_CsvVr()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("天びんのソフトウェアバージョンが異なるため、変更できません。", MsgBoxStyle.Critical)
        Else
            MsgBox("It cannot be changed because the software version of the balance is different.", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub ErrorMessage_NonFlt()
        Dim CurrentCultureName As String

        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name

        If CurrentCultureName = "ja-JP" Then
            MsgBox("天びんのソフトウェアバージョンが異なるため、変更できません。", MsgBoxStyle.Critical)
        Else
            MsgBox("It cannot be changed because the software version of the balance is different.", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' Maps a returned Error_code to its message box; No_Error, Nonflt and any code not listed show
    ''' nothing, so a caller can pass every result here without checking it first.
    ''' </summary>
    Private Sub Error_Disp(ByVal err_code As Integer)
        Select Case err_code
            Case Error_code.No_Error
            Case Error_code.Com
                ErrorMessage_Com()
            Case Error_code.Connect
                ErrorMessage_Connect()
            Case Error_code.Rx
                ErrorMessage_Rx()
            Case Error_code.Timeout
                ErrorMessage_Timeout()
            Case Error_code.Flt
                ErrorMessage_Flt()
            Case Error_code.SetParameter
                ErrorMessage_SetPrameter()
            Case Error_code.PasswordLock
                ErrorMessage_PasswordLock()
            Case Error_code.CsvData
                ErrorMessage_CsvData()
            Case Error_code.CsvVr
                ErrorMessage_CsvVr()
            Case Error_code.Nonflt
            Case Else
        End Select
    End Sub

#End Region

#Region "Delay Routine"

    ''' <summary>
    ''' Waits D seconds while pumping the message loop, so the form stays responsive during the
    ''' pause after a command.
    ''' </summary>
    Private Sub Delay(ByVal D As Double)

        Dim Time_buf As Double

        ' The deadline counts seconds from the date serial plus seconds since midnight, so the
        ' count keeps growing across midnight; with D = 0.1 the loop runs for about 100 ms.
        Time_buf = 86400 * Today.ToOADate + DateAndTime.Timer + D

        While Time_buf > 86400 * Today.ToOADate + DateAndTime.Timer
            Application.DoEvents()
        End While

    End Sub

#End Region

#Region "Timeout check"
    ''' <summary>
    ''' Returns 1 once the shared stopwatch sw has run for more than T milliseconds, else 0; with T
    ''' = 1000 and 1200 ms elapsed the result is 1. The caller must have reset and started sw for
    ''' the wait being measured.
    ''' </summary>
    Private Function timeout_comp(ByVal T As Integer) As Integer
        Dim time_now As Integer
        Dim Buf As Integer

        time_now = CInt(sw.ElapsedMilliseconds)
        If time_now > T Then
            Buf = 1
        Else
            Buf = 0
        End If
        Return Buf
    End Function

#End Region

    ''' <summary>
    ''' Reads the balance's TN value; start chooses where it goes, the info row of DataTable1
    ''' (leading spaces trimmed) or Label_TN. Other values of start read the reply but store it
    ''' nowhere.
    ''' </summary>
    Private Function TN_Check(ByVal start As Integer) As Integer

        Dim timeout_flag As Integer

        timeout_flag = 0

        ' The stopwatch is reset after the command is sent, so the timeout counts from the send.
        StartCommand("?TN")
        sw.Reset()
        sw.Start()

        While 1
            ' The timeout is only checked while no complete line is buffered; lines with another
            ' prefix are dropped by RecvDataAnalysis and the wait goes on.
            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 3 Then
                    ' The length test before Substring keeps a short line such as "TN" or an empty
                    ' one from throwing.
                    If WorkDat.Substring(0, 3) = "TN," Then
                        WorkDat = WorkDat.Substring(3)
                        Select Case start
                            Case START_FNC
                                DataTable1.Rows(TABLE_ROW_INFO).Item(0) = LTrim(WorkDat)
                            Case START_ID
                                Label_TN.Text = WorkDat
                        End Select
                        GoTo FNC_END
                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:

        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Same wait-for-prefix loop as TN_Check, for the serial number, which is shown only in
    ''' Label_SN.
    ''' </summary>
    Private Function SN_Check()
        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?SN")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 3 Then
                    If WorkDat.Substring(0, 3) = "SN," Then
                        WorkDat = WorkDat.Substring(3)
                        Label_SN.Text = WorkDat
                        GoTo FNC_END
                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:

        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Reads the balance ID into ID_Buf and the ID text box.
    ''' </summary>
    Private Function ID_Check()

        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?ID")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 3 Then
                    If WorkDat.Substring(0, 3) = "ID," Then
                        ID_Buf = WorkDat.Substring(3)
                        TextBox_ID.Text = ID_Buf
                        ' The box is limited to the length of the ID just read, so an ID typed for
                        ' ID_Write cannot be longer than the one the balance reported.
                        TextBox_ID.MaxLength = ID_Buf.Length
                        GoTo FNC_END
                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:

        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Reads the filter setting; only the exact lines "FL,00" and "FL,01" end the wait, and they
    ''' are stored as "0" or "1" in the TABLE_FNC_SET column of the info row.
    ''' </summary>
    Private Function FLT_Check() As Integer
        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?FL")
        sw.Reset()
        sw.Start()

        While 1
            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat = "FL,01" Then
                    DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET) = "1"
                    GoTo FNC_END
                ElseIf WorkDat = "FL,00" Then
                    ' Table_Set_Change later rewrites the filter only when this cell holds "0" or
                    ' "1", so a balance that never answers here keeps its previous cell value.
                    DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET) = "0"
                    GoTo FNC_END
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:


        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()
        Return Error_code.No_Error

    End Function

    Private Function DT_Check()
        Return 0
    End Function

    Private Function YM_Check()
        Return 0
    End Function

    Private Function TM_Check()
        Return 0
    End Function

    ''' <summary>
    ''' Reads the software version; the version text is always kept in Vr_Buff as "Ver " plus the
    ''' reply, and is also copied to the info row of DataTable1 only when status is 1.
    ''' </summary>
    Private Function VR_Check(ByVal status As Integer) As Integer
        ' status = 1(パラメータ読込) = 0(通信確認時)
        '******************************************

        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?VR")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 3 Then
                    If WorkDat.Substring(0, 3) = "VR," Then
                        WorkDat = WorkDat.Substring(3)
                        Vr_Buff = "Ver " + WorkDat
                        If status = 1 Then
                            DataTable1.Rows(TABLE_ROW_INFO).Item(1) = Vr_Buff
                        End If

                        GoTo FNC_END
                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Collects the category list: each data line is stored whole in the TABLE_CAT_CAT column of
    ''' the next data row until the balance sends "END", and the count is left in Cat_Num.
    ''' </summary>
    Private Function CAT_Check() As Integer

        Dim i As Integer
        Dim timeout_flag As Integer

        'カテゴリーの数を数えてそのデータをテーブルに追加する

        timeout_flag = 0
        i = 0

        StartCommand("?CAT")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat = "END" Then
                    Cat_Num = i
                    GoTo FNC_END
                ElseIf WorkDat.Length > 3 Then    'データあり
                    ' One row is added per reply so the table grows with the list and row
                    ' TABLE_ROW_DATA + i exists when it is written.
                    DataTable1.Rows.Add()
                    DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_CAT_CAT) = WorkDat
                    i += 1

                    Progress += 1
                    ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
                    ' The stopwatch restarts after each entry, so the timeout limits the gap
                    ' between lines rather than the whole list.
                    sw.Reset()
                    sw.Start()
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error

    End Function

    ''' <summary>
    ''' Collects the function list the same way as CAT_Check, into the TABLE_FNC_CAT column;
    ''' category and function replies therefore share data rows in different columns, and the count
    ''' goes to Fnc_Num.
    ''' </summary>
    Private Function FNC_Check() As Integer

        Dim i As Short
        Dim timeout_flag As Integer

        i = 0
        timeout_flag = 0

        'ファンクションの数を数えてそのデータをテーブルに追加する
        StartCommand("?FNC")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat = "END" Then
                    Fnc_Num = i
                    GoTo FNC_END
                ElseIf WorkDat.Length > 3 Then
                    DataTable1.Rows.Add()
                    DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_CAT) = WorkDat
                    i += 1
                    Progress += 1
                    ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
                    sw.Reset()
                    sw.Start()
                End If
            Else
                ' This list uses the SERIAL_FUNCTION limit instead of SERIAL_TIMEOUT.
                timeout_flag = timeout_comp(SERIAL_FUNCTION)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
            ' Checked on every pass, so closing the form during this long read closes the port and
            ' ends the loop with a Connect error.
            If Form_Close_Flag = True Then
                RsClose()
                sw.Stop()
                Return Error_code.Connect
            End If
        End While

FNC_END:

        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()
        Return Error_code.No_Error

    End Function

    ''' <summary>
    ''' Reads the password lock state; "#LOCK,00" means unlocked and lets the sequence go on, while
    ''' any other value ends it with PasswordLock.
    ''' </summary>
    Private Function Lock_check() As Integer

        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?#LOCK")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 6 Then
                    If WorkDat.Substring(0, 6) = "#LOCK," Then
                        WorkDat = WorkDat.Substring(6)
                        If WorkDat = "00" Then
                            GoTo FNC_END
                        Else
                            sw.Stop()

                            Return Error_code.PasswordLock
                        End If


                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error

    End Function

    ''' <summary>
    ''' Reads the pause setting that decides how long Set_Command waits after each write.
    ''' </summary>
    Private Function Puse_check() As Integer

        Dim timeout_flag As Integer

        timeout_flag = 0
        StartCommand("?#PUSE")
        sw.Reset()
        sw.Start()

        While 1

            If (RecvDat.Contains(vbCr)) Then
                RecvDataAnalysis()
                If WorkDat.Length > 6 Then
                    If WorkDat.Substring(0, 6) = "#PUSE," Then
                        WorkDat = WorkDat.Substring(6)
                        ' "00" sets Wait to PUSE_OFF (0.1) and "01" sets Wait to PUSE_ON (2). Other
                        ' values are ignored until the timeout.
                        If WorkDat = "00" Then
                            Wait = PUSE_OFF
                            Puse_Flag = False
                            GoTo FNC_END
                        ElseIf WorkDat = "01" Then
                            Wait = PUSE_ON
                            Puse_Flag = True
                            GoTo FNC_END
                        End If
                    End If
                End If
            Else
                timeout_flag = timeout_comp(SERIAL_TIMEOUT)
                If timeout_flag > 0 Then
                    Return Error_code.Timeout
                End If
            End If
        End While
FNC_END:
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
        sw.Stop()

        Return Error_code.No_Error

    End Function

    ''' <summary>
    ''' Sends one setting and waits the balance's pause. DataReceived drops the ACK, so a line left
    ''' after the pause means that the balance refused the setting.
    ''' </summary>
    Private Function Set_Command(ByVal [Command] As String) As Integer
        ' The pause must come before reading, so that a reply to a refused setting has time to
        ' arrive; with RecvChangeFlag set, RecvDataAnalysis returns nothing and the write counts
        ' as accepted.
        StartCommand([Command])
        Delay(Wait)

        RecvDataAnalysis()
        If WorkDat <> "" Then
            Return Error_code.Rx
        End If
        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Writes the text box value as the new ID and then reads it back, so ID_Buf and the box show
    ''' what the balance now reports.
    ''' </summary>
    Private Function ID_Write() As Integer
        Dim errId As Integer

        errId = Set_Command("ID," & TextBox_ID.Text)
        If (errId <> 0) Then
            Return errId
        End If

        Return ID_Check()
    End Function

    ''' <summary>
    ''' A table whose version differs from the balance's is not written. Each refused setting is
    ''' listed in DataTable3 by its command name, the filter as "Filter Setting".
    ''' </summary>
    Private Function Fnc_write() As Integer
        Dim errId As Integer

        ' VR_Check(0) refreshes Vr_Buff without touching the table, so the table's version cell
        ' can be compared with the balance's.
        errId = VR_Check(0)
        If (errId <> 0) Then
            Return errId
        End If
        If Vr_Buff <> DataTable1.Rows(TABLE_ROW_INFO).Item(1).ToString Then
            Return Error_code.CsvVr
        End If

        DataTable3.Clear()
        ' Every function is sent even after one is refused, so DataTable3 ends with all refused
        ' settings; each value is the combo's SelectedIndex.
        For i = 0 To Fnc_Num - 1
            Fnc_Set(i, FncCombo(i).SelectedIndex)
        Next i
        If FltChange_Flag Then
            ' The filter is written only after the user changed it, as two digits of USER_SETTING
            ' or STANDARD_SETTING.
            errId = Set_Command("FL," & If(RadioButton2_User.Checked, USER_SETTING, STANDARD_SETTING).ToString("00"))
            If (errId <> 0) Then
                DataTable3.Rows.Add("Filter Setting")
            End If
        End If
        If DataTable3.Rows.Count > 0 Then
            Return Error_code.SetParameter
        End If

        ' The table and FltChange_Flag are updated only when nothing was refused, so after a
        ' failure the table still matches the last confirmed values and a retry sends the filter
        ' again.
        Table_Set_Change()
        FltChange_Flag = False
        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Sends each function's TABLE_FNC_INIT value from the table and lists refusals in DataTable3;
    ''' the combos, the TABLE_FNC_SET column and the filter are left as they are.
    ''' </summary>
    Private Function Fnc_init_write() As Integer
        DataTable3.Clear()
        For i = 0 To Fnc_Num - 1
            Fnc_Set(i, DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_INIT))
        Next i
        If DataTable3.Rows.Count > 0 Then
            Return Error_code.SetParameter
        End If
        Return Error_code.No_Error
    End Function

    ''' <summary>
    ''' Sends function i as its command, a comma and a two digit value; value 3 becomes "03", so
    ''' command "A" gives "A,03". A refused command is added to DataTable3.
    ''' </summary>
    Private Sub Fnc_Set(ByVal i As Integer, ByVal value As Integer)
        Dim com As String = DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_COM).ToString

        If Set_Command(com & "," & value.ToString("00")) <> 0 Then
            DataTable3.Rows.Add(com)
        End If
    End Sub

    ''' <summary>
    ''' Moves the first complete line out of RecvDat into WorkDat, without the carriage return. With
    ''' RecvDat "TN,X", CR, "SN,1", CR, WorkDat becomes "TN,X" and RecvDat keeps "SN,1" with its CR.
    ''' </summary>
    Private Sub RecvDataAnalysis()

        ' WorkDat is cleared first, so callers see an empty line when RecvChangeFlag is set or no
        ' full line is buffered.
        WorkDat = ""

        If RecvChangeFlag = True Then
            Exit Sub
        End If

        If RecvDat.Contains(vbCr) Then
            WorkDat = WorkDat + Strings.Left(RecvDat, RecvDat.IndexOf(vbCr))
            RecvDat = Strings.Right(RecvDat, RecvDat.Length - RecvDat.IndexOf(vbCr) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Splits each category reply on commas into consecutive columns starting at TABLE_CAT_CAT,
    ''' trimming spaces; the first field overwrites the whole reply, so "A, B" leaves "A" and "B" in
    ''' two columns.
    ''' </summary>
    Private Sub CAT_Separate()

        Dim temp() As String    'カンマ分割後のデータを受ける配列
        Dim pattern As String   '切り出したデータをコピーする変数
        Dim i As Integer
        Dim j As Integer

        For i = 0 To Cat_Num - 1
            pattern = DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_CAT_CAT).ToString
            temp = Split(pattern, ",")
            For j = 0 To temp.Length - 1
                temp(j) = temp(j).Trim(" "c)
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_CAT_CAT + j) = temp(j)
            Next j
        Next i
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
    End Sub

    ''' <summary>
    ''' Splits each function reply like CAT_Separate, also trimming NUL characters, then adjusts
    ''' some functions by their display name and drops the "#LOCK" entry from the list.
    ''' </summary>
    Private Sub FNC_Separate()

        Dim temp() As String    'カンマ分割後のデータを受ける配列
        Dim pattern As String   '切り出したデータをコピーする変数
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim timeout_flag As Integer

        timeout_flag = 0

        For i = 0 To Fnc_Num - 1
            pattern = DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_CAT).ToString
            temp = Split(pattern, ",")
            For j = 0 To temp.Length - 1
                temp(j) = temp(j).Trim(vbNullChar)
                temp(j) = temp(j).Trim(" "c)
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_CAT + j) = temp(j)
            Next j

            'Stbをdigit表記に置換する
            If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_DISP).ToString = "St-b" And DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_LIMIT).ToString = "9" Then
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(15) = "5digit"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(16) = "6digit"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(17) = "7digit"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(18) = "8digit"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(19) = "9digit"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(20) = "10digit"
            End If

            If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_DISP).ToString = "dF" Then
                If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_LIMIT).ToString = "0" Then
                    ' A "dF" limit of "0" is raised to 10, and its current value is read from the
                    ' balance with "?#DF".
                    DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_LIMIT) = 10
                End If
                If DataTable1.Rows(TABLE_ROW_DATA + i).Item(19) = "3.3ec" Then
                    DataTable1.Rows(TABLE_ROW_DATA + i).Item(19) = "3.3sec"
                End If

                StartCommand("?#DF")
                sw.Reset()
                sw.Start()

                While 1

                    If (RecvDat.Contains(vbCr)) Then
                        RecvDataAnalysis()
                        If WorkDat.Length > 4 Then
                            If WorkDat.Substring(0, 4) = "#DF," Then
                                WorkDat = WorkDat.Substring(4)
                                DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_SET) = WorkDat
                                GoTo FNC_INT_END
                            End If
                        End If
                    Else
                        timeout_flag = timeout_comp(SERIAL_FUNCTION)
                        If timeout_flag > 0 Then
                            ' A timeout here only ends the wait; the set value stays as split from
                            ' the reply and the loop moves on to the next function.
                            GoTo FNC_INT_END
                        End If
                    End If
                End While
FNC_INT_END:
                Progress += 1
                ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
                sw.Stop()
            End If

            ' A "Cint" limit of "4" is raised to 24 and its value read with "?#CINT", with the
            ' same timeout handling as "dF".
            If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_DISP).ToString = "Cint" And DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_LIMIT).ToString = "4" Then
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_LIMIT) = 24
                StartCommand("?#CINT")
                sw.Reset()
                sw.Start()

                While 1

                    If (RecvDat.Contains(vbCr)) Then
                        RecvDataAnalysis()
                        If WorkDat.Length > 6 Then
                            If WorkDat.Substring(0, 6) = "#CINT," Then
                                WorkDat = WorkDat.Substring(6)
                                DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_SET) = WorkDat
                                GoTo FNC_INT_END2
                            End If
                        End If
                    Else
                        timeout_flag = timeout_comp(SERIAL_FUNCTION)
                        If timeout_flag > 0 Then
                            GoTo FNC_INT_END2
                        End If
                    End If
                End While
FNC_INT_END2:
                Progress += 1
                ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
                sw.Stop()
            End If
            If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_DISP).ToString = "Prt" And DataTable1.Rows(TABLE_ROW_DATA + i).Item(17).ToString = "Int)" Then
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(16) = "Key(Stability)"
                DataTable1.Rows(TABLE_ROW_DATA + i).Item(17) = "Interval"
            End If

            If DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_COM).ToString = "#LOCK" Then
                For j = 0 To temp.Length - 1
                    DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_CAT + j) = ""
                Next j
                ' Only the raw reply column is shifted, because rows after i have not been split
                ' yet and will be split when the loop reaches them.
                For k = i + 1 To Fnc_Num - 1
                    DataTable1.Rows(TABLE_ROW_DATA + k - 1).Item(TABLE_FNC_CAT) = DataTable1.Rows(TABLE_ROW_DATA + k).Item(TABLE_FNC_CAT)
                Next k
                ' The last entry, now moved up, is emptied so that it is not read twice.
                DataTable1.Rows(TABLE_ROW_DATA + Fnc_Num - 1).Item(TABLE_FNC_CAT) = ""
                ' Stepping i back makes the next pass handle the row that has just moved into
                ' position i.
                i = i - 1
                Fnc_Num = Fnc_Num - 1
            End If
        Next i
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
    End Sub

    ''' <summary>
    ''' Recounts categories from the table, stopping at the first data row whose TABLE_CAT_CAT cell
    ''' is empty; the table must hold such a row, and entries after a gap are not counted.
    ''' </summary>
    Private Sub CAT_Count()

        Dim num As Integer
        '************************
        num = 0
        While 1
            If DataTable1.Rows(TABLE_ROW_DATA + num).Item(TABLE_CAT_CAT).ToString = "" Then
                Cat_Num = num
                Exit While
            Else
                num += 1
            End If
        End While

    End Sub

    ''' <summary>
    ''' Recounts functions the same way, stopping at the first empty TABLE_FNC_CAT cell.
    ''' </summary>
    Private Sub FNC_Count()
        Dim num As Integer

        num = 0
        While 1
            If DataTable1.Rows(TABLE_ROW_DATA + num).Item(TABLE_FNC_CAT).ToString = "" Then
                Fnc_Num = num
                Exit While
            Else
                num += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Adds one tab per category in order, so tab index k matches data row TABLE_ROW_DATA + k,
    ''' which FNC_Show and its category lookup depend on.
    ''' </summary>
    Private Sub CAT_Show()

        Dim num As Integer

        For num = 0 To Cat_Num - 1
            TabControl1.TabPages.Add(DataTable1.Rows(TABLE_ROW_DATA + num).Item(TABLE_CAT_DISP))
            TabControl1.TabPages(num).AutoScroll = True
            TabControl1.TabPages(num).BackColor = Color.White
        Next num
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
    End Sub


    ''' <summary>
    ''' Removes all tabs and drops the combo references, so the next build starts from an empty
    ''' form.
    ''' </summary>
    Private Sub Tab_Clear()
        TabControl1.TabPages.Clear()
        Array.Clear(FncCombo, 0, FncCombo.Length)
    End Sub

    ''' <summary>
    ''' Puts each function on the tab of its category, as CAT_Show made them: a label and a list of
    ''' its values 0 to the upper limit, each shown by its caption where it has one. With
    ''' START_READ_FNC the filter setting is read from the balance too; a timeout there means a
    ''' balance without the filter.
    ''' </summary>
    Private Sub FNC_Show(ByVal start As Integer)
        Dim row As DataRow
        Dim caption As String
        Dim k As Integer
        ' top holds the next free y position on each tab, growing by 28 pixels per function placed
        ' there.
        Dim top(Cat_Num) As Integer

        For i = 0 To Fnc_Num - 1
            row = DataTable1.Rows(TABLE_ROW_DATA + i)
            ' k is the index of the category whose code equals the function's category field, and
            ' so also the index of its tab.
            For k = 0 To Cat_Num - 1
                If DataTable1.Rows(TABLE_ROW_DATA + k).Item(TABLE_CAT_CAT).ToString = row.Item(TABLE_FNC_CAT).ToString Then
                    Exit For
                End If
            Next k

            Dim lbl As New Label
            lbl.Text = row.Item(TABLE_FNC_DISP) & "  " & row.Item(TABLE_FNC_CAP)
            lbl.Location = New Point(10, top(k) + 13)
            lbl.Size = New Size(310, 20)

            FncCombo(i) = New ComboBox
            FncCombo(i).DropDownStyle = ComboBoxStyle.DropDownList
            FncCombo(i).Location = New Point(330, top(k) + 10)
            FncCombo(i).Width = 220
            ' The list holds values 0 to the limit inclusive, so a limit of 9 gives 10 entries and
            ' list position equals the setting value.
            For v = 0 To CInt(row.Item(TABLE_FNC_LIMIT))
                caption = row.Item(TABLE_FNC_VALCAP + v).ToString
                FncCombo(i).Items.Add(If(caption = "", v.ToString, caption))
            Next v

            TabControl1.TabPages(k).Controls.Add(lbl)
            TabControl1.TabPages(k).Controls.Add(FncCombo(i))
            top(k) += 28
        Next i
        ' Selecting the stored values needs each TABLE_FNC_SET value to lie within 0 to the limit
        ' of its list.
        Fnc_Undo()

        If start = START_READ_FNC Then
            FLT_Check()
            Flt_Show()
        End If
        Progress += 1
        ProgressChanged(Progress * 100 / PROGRESS_MAX_START)
    End Sub

    ''' <summary>
    ''' Sets each combo back to the value held in the table, discarding unsaved edits.
    ''' </summary>
    Private Sub Fnc_Undo()
        For i = 0 To Fnc_Num - 1
            FncCombo(i).SelectedIndex = CInt(DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_SET))
        Next i
    End Sub

    ''' <summary>
    ''' Copies the combo choices into the table after a successful write; the filter cell is changed
    ''' only when it already holds "0" or "1", that is, when FLT_Check got an answer.
    ''' </summary>
    Private Sub Table_Set_Change()
        Dim flt As String = DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET).ToString

        For i = 0 To Fnc_Num - 1
            DataTable1.Rows(TABLE_ROW_DATA + i).Item(TABLE_FNC_SET) = FncCombo(i).SelectedIndex
        Next i
        If flt = "0" Or flt = "1" Then
            DataTable1.Rows(TABLE_ROW_INFO).Item(TABLE_FNC_SET) = If(RadioButton2_User.Checked, USER_SETTING, STANDARD_SETTING)
        End If
    End Sub

    ''' <summary>
    ''' Removes tabs with no controls, which are categories that received no function.
    ''' </summary>
    Private Sub CAT_Remove()

        Dim num As Integer

        num = 0
        While 1
            If TabControl1.TabCount = num Then
                Exit While
            ElseIf TabControl1.TabPages(num).Controls.Count = 0 Then
                TabControl1.TabPages.RemoveAt(num)
                ' Stepping back cancels the increment below, so the tab that slides into this
                ' index is checked too.
                num -= 1
            End If

            num += 1
        End While
    End Sub

End Class
