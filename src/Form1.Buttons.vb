' Handles the form's load and close events and the buttons that run each session with the device
' over the serial port. Most handlers follow one pattern: prepare the screen and progress bar,
' open the port with RsOpen, save settings, call Send_OFF, set Com_Start_Flag, then run checks or
' writes that return an integer error id, where zero means success. A fatal check calls
' Error_Disp, RsClose and StartRoutine_Error, then returns early. Otherwise the handler ends with
' ProgressChanged(100), Send_ON, RsClose and StartRoutine_End. The write and undo buttons first
' ask for OK/Cancel confirmation. State shared across handlers includes SerialPort1,
' Com_Start_Flag, StartBtn_Flag, Progress and ID_Buf.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the form up in a fixed order: it checks the ports and resets the buttons, then loads
    ''' saved settings before the panels are set. Function_PN gets 0, while the start, auto, COM,
    ''' menu and radio-button panels get 1. The stopwatch and Timer_Blink are started last, after
    ''' the data table is reset.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ComPortCheck()

        '------ ボタン初期化-----------
        OptionReset()

        '------マイセッティング------
        LoadMySettings()

        '------画面の初期表示---------
        Function_PN(0)
        Start_PN(1)
        Auto_PN(1)
        COM_PN(1)

        RS232C_StripMenu_PN(1)
        File_StripMenu_PN(1)
        Flt_radiobtn_PN(1)

        '---------プログレスバーの初期化----------
        ProgressInit()
        ' The progress bar starts disabled here; the two write handlers call Progress_ED(True)
        ' before they begin work.
        Progress_ED(False)

        ' データテーブル
        DataTable_Reset()

        '---フォームのクローズフラグ----------
        Form_Close_Flag = False

        'ストップウォッチをリセット(タイムアウト用)
        sw.Reset()

        '---タイマースタート(Blink)
        Timer_Blink.Start()


    End Sub


    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing

        ' Form_End runs on every FormClosing, and e.Cancel is left untouched here.
        Form_End()


    End Sub

    ''' <summary>
    ''' Reads the version, serial number and ID while keeping the current table (START_TABLE_HOLD).
    ''' An empty COM combo box or a port that is not open skips the checks but still reaches the
    ''' normal ending.
    ''' </summary>
    Private Sub Button_Start1_Click(sender As Object, e As EventArgs) Handles Button_Start1.Click
        Dim errId As Integer

        StartRoutine_Start(START_TABLE_HOLD)
        If ComboBox_Com.Text = "" Then
            ErrorMessage_Com()
        Else

            ' When the open fails, RsClose is still called before StartRoutine_Error, so the error
            ' path always tries to release the port.
            errId = RsOpen()
            If (errId <> 0) Then
                Error_Disp(errId)
                RsClose()
                StartRoutine_Error()
                Exit Sub
            End If

            If SerialPort1.IsOpen = True Then

                ' Monitor接続時の処理
                '-----------------------
                SaveMySettings()      ' My.Settings を保存
                DispReset()           '表示をリセット
                Send_OFF()           ' 60/80 signal     

                'ComPortの残像クリア
                SerialPort1.DiscardInBuffer()

                ' The input buffer is discarded just before this flag is set, so data received
                ' before this session is not read during the checks below.
                Com_Start_Flag = True
                Me.Cursor = Cursors.WaitCursor

                ' 60/80判定  
                ' バージョン
                errId = TN_Check(START_ID)
                ' Each check below must return 0 for the next one to run. The first nonzero id
                ' ends the handler through the error path, and Send_ON is not called there.
                If (errId <> 0) Then
                    Error_Disp(errId)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If

                ' Serial check
                errId = SN_Check()
                If (errId <> 0) Then
                    Error_Disp(errId)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If

                ' ID TID
                errId = ID_Check()
                If (errId <> 0) Then
                    Error_Disp(errId)
                    RsClose()
                    StartRoutine_Error()
                    Exit Sub
                End If

            End If
        End If

        ' Reached after all three checks pass, and also when the combo box was empty or the port
        ' did not report open.
        ProgressChanged(100)
        Send_ON()

        RsClose()
        StartRoutine_End()

    End Sub


    '------粗調整------
    Private Sub Button_Start_Click(sender As Object, e As EventArgs) Handles Button_Start.Click
        Dim errId As Integer

        ' Runs the coarse adjustment with START_TABLE_RESET, unlike the HOLD used by the other
        ' read. StartBtn_Flag is set only when every check from Puse_check to FNC_Check returns 0.
        StartRoutine_Start(START_TABLE_RESET)
        If ComboBox_Com.Text = "" Then
            ErrorMessage_Com()
        Else

            '---------------
            errId = RsOpen()
            If (errId <> 0) Then
                Error_Disp(errId)
                RsClose()
                StartRoutine_Error()
                Exit Sub
            End If

            If SerialPort1.IsOpen = True Then
                SaveMySettings()      ' My.Settings を保存

                ' Progress advances by one from its current value; for example, 0 becomes 1 before
                ' the first device exchange.
                ProgressChanged(Progress + 1)
                Tab_Clear()           ' LockOFF座標を初期化

                Send_OFF()           ' 60/80 signal     
                ' The PUSE_OFF delay after Send_OFF comes before the buffer is cleared, and it is
                ' repeated before TN_Check.
                Delay(PUSE_OFF)


                'ComPortの残像クリア
                SerialPort1.DiscardInBuffer()

                Com_Start_Flag = True

                '-----PUSE PART-----
                errId = Puse_check()
                ' A Puse_check or Lock_check error is only shown; the routine still goes through
                ' the normal end below, but StartBtn_Flag stays cleared.
                If (errId <> 0) Then
                    Error_Disp(errId)
                Else

                    errId = Lock_check()
                    If (errId <> 0) Then
                        Error_Disp(errId)
                    Else

                        Delay(PUSE_OFF)

                        ' 60/80判定 -------------  
                        errId = TN_Check(START_FNC)
                        ' TN_Check gets START_FNC here but START_ID in the Button_Start1 handler.
                        If (errId <> 0) Then
                            Error_Disp(errId)
                            RsClose()
                            StartRoutine_Error()
                            Exit Sub
                        End If

                        ' バージョン
                        errId = VR_Check(1)
                        If (errId <> 0) Then
                            Error_Disp(errId)
                            RsClose()
                            StartRoutine_Error()
                            Exit Sub
                        End If


                        'Get CAT  & FNC
                        errId = CAT_Check()
                        If (errId <> 0) Then
                            Error_Disp(errId)
                            RsClose()
                            StartRoutine_Error()
                            Exit Sub
                        End If

                        errId = FNC_Check()
                        If (errId <> 0) Then
                            Error_Disp(errId)
                            RsClose()
                            StartRoutine_Error()
                            Exit Sub
                        End If

                        ' フル設定ファイルの構築
                        CAT_Count()          ' 総数を数える
                        FNC_Count()

                        ' Both Count calls run before the Separate calls, which run before the
                        ' Show calls. CAT_Remove runs only after FNC_Show has displayed its tab.
                        CAT_Separate()      ' 項目を分ける
                        FNC_Separate()      ' 項目を分ける

                        CAT_Show()            ' タブ表示
                        FNC_Show(START_READ_FNC) ' タブ表示

                        CAT_Remove()          ' 既存テーブルクリア

                        '粗調整完了。粗調整完了フラグを立てる
                        StartBtn_Flag = True
                    End If
                End If

            End If
        End If

        ' Reached after success and also after a Puse_check or Lock_check error, so Send_ON and
        ' RsClose run in those cases too.
        ProgressChanged(100)
        '----------------
        Send_ON()            ' sigComOn
        RsClose()
        StartRoutine_End()

    End Sub

    ''' <summary>
    ''' Does not open or close the port or check the combo box here. Com_Start_Flag is set before
    ''' Auto_Connect, and StartRoutine_End runs whether the result is an error or a completion.
    ''' </summary>
    Private Sub Button_AutoSetting_Click(sender As Object, e As EventArgs) Handles Button_AutoSetting.Click
        Dim errId As Integer

        StartRoutine_Start(START_TABLE_HOLD)

        Com_Start_Flag = True

        errId = Auto_Connect()
        If (errId <> 0) Then
            Error_Disp(errId)
        Else
            CompletedMessage()
        End If

        StartRoutine_End()

    End Sub


    ''' <summary>
    ''' Writes the ID after confirmation. Only the exact culture name "ja-JP" gets the Japanese
    ''' prompt; every other culture gets the English one.
    ''' </summary>
    Private Sub Button_Change2_Click(sender As Object, e As EventArgs) Handles Button_Change2.Click
        Dim Ret As Integer
        Dim loc As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim dlgRet As DialogResult


        If loc = "ja-JP" Then
            dlgRet = MessageBox.Show("[OK]をクリックして設定を変更します。",
                        "確認",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        Else
            dlgRet = MessageBox.Show("Click 'OK' to change function.",
                        "Confirmation",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        End If

        ' Closing the OKCancel dialog also returns Cancel, which leaves the device untouched.
        If dlgRet = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            'OK clicked
        End If

        ' Write Process
        '
        Function_PN(0)
        ' Progress is zeroed so that the next ProgressChanged call sets it to 1.
        Progress = 0
        Progress_ED(True)

        ProgressChanged(Progress + 1)

        Ret = RsOpen()
        If (Ret <> 0) Then
            ' A port that does not open ends the write here, with the controls given back.
            ErrorMessage_Com()
            StartRoutine_End()
            Exit Sub
        End If
        SaveMySettings()
        Send_OFF()
        ' Uses a fixed Delay(1) after Send_OFF instead of the PUSE_OFF delay used in the coarse
        ' adjustment.
        Delay(1)

        Com_Start_Flag = True

        ' ID_Write runs only when Lock_check returns 0. ProgressChanged(100) follows the write
        ' whether or not the write succeeded.
        Ret = Lock_check()
        If (Ret <> 0) Then
            Error_Disp(Ret)
        Else

            Ret = ID_Write()

            ProgressChanged(100)
            '-----------------------
            If (Ret <> 0) Then
                Error_Disp(Ret)

            Else
                CompletedMessage()
            End If
        End If

        Send_ON()
        RsClose()
        StartRoutine_End()

    End Sub

    ''' <summary>
    ''' Same flow as the ID write, except that Puse_check runs before Fnc_write.
    ''' </summary>
    Private Sub Button_Change_Click(sender As Object, e As EventArgs) Handles Button_Change.Click
        Dim Ret As Integer
        Dim loc As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim dlgRet As DialogResult

        If loc = "ja-JP" Then
            dlgRet = MessageBox.Show("[OK]をクリックして設定を変更します。",
                        "確認",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        Else
            dlgRet = MessageBox.Show("Click 'OK' to change function.",
                        "Confirmation",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        End If

        If dlgRet = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            'OK clicked
        End If

        ' Write Process
        '
        Function_PN(0)
        Progress = 0
        Progress_ED(True)

        ProgressChanged(Progress + 1)

        Ret = RsOpen()
        If (Ret <> 0) Then
            ErrorMessage_Com()
            StartRoutine_End()
            Exit Sub
        End If
        SaveMySettings()
        Send_OFF()
        Delay(1)

        Com_Start_Flag = True

        Ret = Lock_check()
        If (Ret <> 0) Then
            Error_Disp(Ret)
        Else

            ' The Puse_check result is not stored, so Fnc_write runs whatever that check returns.
            Puse_check()
            Ret = Fnc_write()

            ProgressChanged(100)

            If (Ret <> 0) Then
                Error_Disp(Ret)
            Else
                CompletedMessage()
            End If
        End If

        Send_ON()
        RsClose()
        StartRoutine_End()

    End Sub

    ''' <summary>
    ''' After confirmation, restores TextBox_ID from ID_Buf without any serial traffic; only the
    ''' text box changes.
    ''' </summary>
    Private Sub Button_Undo2_Click(sender As Object, e As EventArgs) Handles Button_Undo2.Click
        Dim loc As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim dlgRet As DialogResult

        If loc = "ja-JP" Then
            dlgRet = MessageBox.Show("[OK]をクリックして設定テーブルを元に戻します。",
                        "確認",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        Else
            dlgRet = MessageBox.Show("Click 'OK' to restore the function table.",
                        "Confirmation",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        End If

        If dlgRet = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            'OK clicked
        End If

        TextBox_ID.Text = ID_Buf

    End Sub


    ''' <summary>
    ''' After confirmation, calls Fnc_Undo without opening the port or changing progress.
    ''' </summary>
    Private Sub Button_Undo_Click(sender As Object, e As EventArgs) Handles Button_Undo.Click
        Dim loc As String = System.Globalization.CultureInfo.CurrentCulture.Name
        Dim dlgRet As DialogResult

        If loc = "ja-JP" Then
            dlgRet = MessageBox.Show("[OK]をクリックして設定テーブルを元に戻します。",
                        "確認",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        Else
            dlgRet = MessageBox.Show("Click 'OK' to restore the function table.",
                        "Confirmation",
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Exclamation)
        End If

        If dlgRet = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            'OK clicked
        End If

        Fnc_Undo()

    End Sub


End Class
