Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The serial settings menu items are WithEvents fields, so any Handles clause binds to
    ''' whatever instance the field currently holds. Assigning a new item to one of these fields
    ''' moves its handlers to the new item.
    ''' </summary>
    Friend WithEvents ParityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_600 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_1200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_2400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_4800 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_9600 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_19200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PARITY_EVEN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PARITY_ODD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PARITY_NONE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LENGTH_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LENGTH_8 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread rather than the UI thread, so a
    ''' handler for it must marshal back through Invoke or BeginInvoke before touching any control
    ''' on this form.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    ''' <summary>
    ''' A Windows.Forms.Timer raises Tick on the UI thread, and only while messages are being
    ''' pumped. A blocking loop on that thread therefore stops this timeout from firing.
    ''' </summary>
    Friend WithEvents Timer_Timeout As System.Windows.Forms.Timer
    Friend WithEvents Button_AutoSetting As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label_Process As System.Windows.Forms.Label
    ''' <summary>
    ''' DoWork runs on a background thread. ProgressChanged and RunWorkerCompleted are raised on the
    ''' thread that called RunWorkerAsync, which is the safe place to update ProgressBar1 and the
    ''' labels.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer_Blink As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_Undo2 As System.Windows.Forms.Button
    Friend WithEvents Button_Change2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_Change As System.Windows.Forms.Button
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents Button_Undo As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_ID As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label_TN As System.Windows.Forms.Label
    Friend WithEvents Label_SN As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_DMY As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_MDY As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox_Time As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton_YMD As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox_Date As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' DataTable1 has forty columns, DataColumn1 to DataColumn40. The TABLE_CAT and TABLE_FNC
    ''' constants below address its columns by position, not by name.
    ''' </summary>
    Friend WithEvents DataTable1 As System.Data.DataTable
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents DataColumn4 As System.Data.DataColumn
    Friend WithEvents DataColumn5 As System.Data.DataColumn
    Friend WithEvents DataColumn6 As System.Data.DataColumn
    Friend WithEvents DataColumn7 As System.Data.DataColumn
    Friend WithEvents DataColumn8 As System.Data.DataColumn
    Friend WithEvents DataColumn9 As System.Data.DataColumn
    Friend WithEvents DataColumn10 As System.Data.DataColumn
    Friend WithEvents DataColumn11 As System.Data.DataColumn
    Friend WithEvents DataColumn12 As System.Data.DataColumn
    Friend WithEvents DataColumn13 As System.Data.DataColumn
    Friend WithEvents DataColumn14 As System.Data.DataColumn
    Friend WithEvents DataColumn15 As System.Data.DataColumn
    Friend WithEvents DataColumn16 As System.Data.DataColumn
    Friend WithEvents DataColumn17 As System.Data.DataColumn
    Friend WithEvents DataColumn18 As System.Data.DataColumn
    Friend WithEvents DataColumn19 As System.Data.DataColumn
    Friend WithEvents DataColumn20 As System.Data.DataColumn
    Friend WithEvents DataColumn21 As System.Data.DataColumn
    Friend WithEvents DataColumn22 As System.Data.DataColumn
    Friend WithEvents DataColumn23 As System.Data.DataColumn
    Friend WithEvents DataColumn24 As System.Data.DataColumn
    Friend WithEvents DataColumn25 As System.Data.DataColumn
    Friend WithEvents DataColumn26 As System.Data.DataColumn
    Friend WithEvents DataColumn27 As System.Data.DataColumn
    Friend WithEvents DataColumn28 As System.Data.DataColumn
    Friend WithEvents DataColumn29 As System.Data.DataColumn
    Friend WithEvents DataColumn30 As System.Data.DataColumn
    Friend WithEvents DataColumn31 As System.Data.DataColumn
    Friend WithEvents DataColumn32 As System.Data.DataColumn
    Friend WithEvents DataColumn33 As System.Data.DataColumn
    Friend WithEvents DataColumn34 As System.Data.DataColumn
    Friend WithEvents DataColumn35 As System.Data.DataColumn
    Friend WithEvents DataColumn36 As System.Data.DataColumn
    Friend WithEvents DataColumn37 As System.Data.DataColumn
    Friend WithEvents DataColumn38 As System.Data.DataColumn
    Friend WithEvents DataColumn39 As System.Data.DataColumn
    Friend WithEvents DataColumn40 As System.Data.DataColumn
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EndToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BPS_38400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataTable2 As System.Data.DataTable
    Friend WithEvents DataColumn41 As System.Data.DataColumn
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button_Start1 As System.Windows.Forms.Button
    Friend WithEvents RadioButton2_User As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1_Standard As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents DataTable3 As System.Data.DataTable
    Friend WithEvents DataColumn42 As System.Data.DataColumn
    Friend WithEvents DataColumn43 As System.Data.DataColumn
    Friend WithEvents Button_Init As System.Windows.Forms.Button

#Region " Field "
    ''' <summary>
    ''' The string buffers start as "" rather than Nothing, so appending or reading Length works
    ''' before any data has arrived.
    ''' </summary>
    Private RecvDat As String = ""
    Private WorkDat As String = ""
    Private SetErrDat As String = ""
    ''' <summary>
    ''' Boolean fields start as False, so every flag in this group begins cleared until code sets
    ''' it.
    ''' </summary>
    Private Recv_Flag As Boolean
    Private RecvChangeFlag As Boolean
    Private Com_Start_Flag As Boolean
    Private FltChange_Flag As Boolean
    Private FileOpen_Flag As Boolean
    Private StartBtn_Flag As Boolean
    Private Save_Flag As Boolean
    Private Form_Close_Flag As Boolean
    Private Set_Error_Flag As Boolean
    ''' <summary>
    ''' UInt16 holds at most 65535. That covers every rate in the menu, up to BPS_38400, but a rate
    ''' such as 115200 would overflow this field.
    ''' </summary>
    Private Bps_buff As UInt16
    Private Length_buff As UInt16
    Private Parity_buff As Integer
    Private Cat_Num As Integer
    Private Fnc_Num As Integer
    Private ID_Buf As String
    Private Vr_Buff As String
    ''' <summary>
    ''' Progress is meant to stay within the Maximum of ProgressBar1. Setting ProgressBar.Value
    ''' outside Minimum to Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Progress As Integer
    ''' <summary>
    ''' Dim at class level declares a Private field. The list is created with the form and starts
    ''' empty.
    ''' </summary>
    Dim DeviceID As New List(Of String)
    ''' <summary>
    ''' In VB an array bound of 100 gives 101 slots, indices 0 to 100. Every slot is Nothing until a
    ''' ComboBox is assigned, so check each element before use.
    ''' </summary>
    Private FncCombo(100) As ComboBox
    ''' <summary>
    ''' The Stopwatch is created stopped with zero elapsed time. Reset or Restart is needed between
    ''' measurements, otherwise elapsed time keeps adding up.
    ''' </summary>
    Private sw As New Stopwatch()
    Private cycl_cnt As Integer
#End Region

#Region " 定数 "
    'タイムアウト値
    Private Const SERIAL_TIMEOUT As Integer = 5000 '5秒
    ''' <summary>
    ''' All timeout constants are in milliseconds: 5000 is 5 seconds and 100 is 0.1 seconds, as the
    ''' trailing notes say.
    ''' </summary>
    Private Const SERIAL_SWITCH As Integer = 100 '0.1秒
    Private Const SERIAL_FUNCTION As Integer = 5000 '5秒
    'エラーコード
    Private Const OK As Integer = 0
    ''' <summary>
    ''' The error codes are distinct integers from 0 to 10, and OK is 0. A numeric result can
    ''' therefore be tested against OK alone to tell success from failure.
    ''' </summary>
    Private Const ERROR_COMOPEN As Integer = 1
    Private Const ERROR_COMMUNICATE As Integer = 2
    Private Const ERROR_RXDATA As Integer = 3
    Private Const ERROR_SRIALTIMEOUT As Integer = 4
    Private Const ERROR_FLT As Integer = 5
    Private Const ERROR_SET_PARAM As Integer = 6
    Private Const ERROR_PASSWORD_LOCK As Integer = 7
    Private Const ERROR_CSV_DATA As Integer = 8
    Private Const ERROR_CSV_VR As Integer = 9
    Private Const ERROR_NONFLT As Integer = 10
    ''' <summary>
    ''' Each enum member takes its value from the matching constant. An Integer code converted with
    ''' CType to Error_code lands on the member of the same number; for example, 4 becomes Timeout.
    ''' </summary>
    Private Enum Error_code
        No_Error = OK
        Com = ERROR_COMOPEN
        Connect = ERROR_COMMUNICATE
        Rx = ERROR_RXDATA
        Timeout = ERROR_SRIALTIMEOUT
        Flt = ERROR_FLT
        SetParameter = ERROR_SET_PARAM
        PasswordLock = ERROR_PASSWORD_LOCK
        CsvData = ERROR_CSV_DATA
        CsvVr = ERROR_CSV_VR
        Nonflt = ERROR_NONFLT
    End Enum
    'ステータスバーの目盛MAX
    Private Const PROGRESS_MAX_START As Integer = 150
    ''' <summary>
    ''' The progress scale depends on the operation. The start sequence uses a Maximum of 150, while
    ''' the auto-setting and change sequences use 100. Step counts must be sized to whichever
    ''' maximum is in force.
    ''' </summary>
    Private Const PROGRESS_MAX_AUTO As Integer = 100
    Private Const PROGRESS_MAX_CHANGE As Integer = 100
    'DataTableのColumn列番号
    Private Const TABLE_CAT_CAT As Integer = 0
    ''' <summary>
    ''' These are zero-based column positions. The first three (0 to 2) hold category data and 3 to
    ''' 11 hold function data. Inserting or reordering columns shifts every index after the change.
    ''' </summary>
    Private Const TABLE_CAT_DISP As Integer = 1
    Private Const TABLE_CAT_CAP As Integer = 2
    Private Const TABLE_FNC_CAT As Integer = 3
    Private Const TABLE_FNC_NO As Integer = 4
    Private Const TABLE_FNC_LIMIT As Integer = 5
    Private Const TABLE_FNC_SET As Integer = 6
    Private Const TABLE_FNC_INIT As Integer = 7
    Private Const TABLE_FNC_COM As Integer = 8
    Private Const TABLE_FNC_DISP As Integer = 9
    Private Const TABLE_FNC_CAP As Integer = 10
    Private Const TABLE_FNC_VALCAP As Integer = 11
    'DataTableのRow列番号
    Private Const TABLE_ROW_NOTE As Integer = 0
    ''' <summary>
    ''' These are zero-based row positions. Rows 0 to 2 are note, info and caption header rows, so
    ''' real data begins at row 3.
    ''' </summary>
    Private Const TABLE_ROW_INFO As Integer = 1
    Private Const TABLE_ROW_CAP As Integer = 2
    Private Const TABLE_ROW_DATA As Integer = 3
    'スタートタームのテーブル識別
    Private Const START_TABLE_RESET As Integer = 0
    ''' <summary>
    ''' Only two values are defined, 0 and 1, so any other value matches neither branch that
    ''' compares against them.
    ''' </summary>
    Private Const START_TABLE_HOLD As Integer = 1
    'IDDATANUMの定数
    Private Const START_ID As Integer = 0
    ''' <summary>
    ''' START_ID and START_FNC are positions 0 and 1 and act as selectors, not counts.
    ''' </summary>
    Private Const START_FNC As Integer = 1
    'フャンクションの定数
    Private Const STANDARD_SETTING As Integer = 0
    ''' <summary>
    ''' There are two settings modes, 0 and 1. Code that branches on them should treat any other
    ''' value as neither mode.
    ''' </summary>
    Private Const USER_SETTING As Integer = 1
    'Changeクリックの識別
    Private Const FILE_OPEN_FNC As Integer = 0
    ''' <summary>
    ''' These three values, 0 to 2, tell apart where a change request came from: opening a file,
    ''' reading at start, or a click.
    ''' </summary>
    Private Const START_READ_FNC As Integer = 1
    Private Const CHANGE_CLICK As Integer = 2
#End Region

#Region " 変数定義 "
    ''' <summary>
    ''' A field initializer may use a constant declared further down, because constants are resolved
    ''' at compile time. Wait therefore starts at 0.1.
    ''' </summary>
    Private Wait As Double = PUSE_OFF
    Private Puse_Flag As Boolean
    ''' <summary>
    ''' PUSE_ON is an Integer and PUSE_OFF a Double. Assigning PUSE_ON to the Double field Wait
    ''' widens 2 to 2.0 with no loss.
    ''' </summary>
    Private Const PUSE_ON As Integer = 2
    Private Const PUSE_OFF As Double = 0.1
#End Region

    ''' <summary>
    ''' InitializeComponent must run first. Until it does, every control and component field above
    ''' is Nothing, and any event binding through a Handles clause is not yet attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Form disposal runs even if disposing the contained
        ' components throws.
        Try
            ' components may be Nothing when no designer component needed a container. When
            ' disposing is False, the call comes from finalization, and managed objects must not
            ' be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' MyBase.Dispose releases the window handle and child controls, so it must run last,
            ' after the components are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
