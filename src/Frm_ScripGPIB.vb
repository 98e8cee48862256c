' A Windows Forms window that edits a script of text lines and steps through it one row at a time
' on a timer, with Run, Pause, Continue, Step and Stop controlling that timer and the button and
' menu states. Run resets the execution state, converts the script and starts the timer. Pause
' stops both timers but keeps the current row, so Continue resumes from that row. Stop ends the
' run and may close a VISA session. ExecuteRow runs one row through DoCommand and then moves the
' shared row counter forward.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

    Const c_Speed As Integer = 10
    Const c_Timeout As Integer = 10000

    ''' <summary>
    ''' Run state shared by the button handlers and the row executor; Run, Continue and Stop reset
    ''' these flags before changing the timers.
    ''' </summary>
    Dim g_Stop As Boolean
    Dim g_Stepp As Boolean
    Dim g_Pause As Boolean
    Dim g_CurrentRow As Integer
    Dim g_CurrentStepRow As Integer
    ''' <summary>
    ''' Stays 0 for ordinary rows; while it is nonzero, ExecuteRow leaves g_CurrentRow where it is.
    ''' </summary>
    Dim g_SpecialCmd As Integer = 0
    Dim g_NoScript As Integer = -1
    Dim g_Connected As Boolean = False
    Dim g_ConnectedVisa As String
    Dim g_Exclusive As Boolean = False
    Dim _eolSequence As String = vbCrLf

    Dim g_ScriptRun As Boolean = False
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 5001 lines (indexes 0 to 5000); Continue and
    ''' Stop copy it back into the script textbox.
    ''' </summary>
    Dim g_ScriptArray(5000) As String
    Dim g_ScriptSize As Integer
    ''' <summary>
    ''' Declared as 3 by 101 slots, but Run clears only rows 0 and 1 for columns 0 to 99.
    ''' </summary>
    Dim g_Variables(2, 100) As String
    Dim g_VariableIndex As Integer
    Dim g_OpenedVisaSession As Integer
    Dim g_LoopRow As Integer
    Dim g_LoopLimit As Decimal
    Dim g_LoopVar As String

    Dim g_LastComparsion As Boolean
    Dim g_ActiveTextbox As Integer

    ''' <summary>
    ''' Holds 2001 values (0 to 2000), while g_StatSize is 2000.
    ''' </summary>
    Dim g_StatBuffer(2000) As Decimal
    Dim g_StatIndex As Integer
    Dim g_StatSize As Integer = 2000
    Dim g_BufferSize As Integer = 9000

    ''' <summary>
    ''' The form starts with no file name and with g_saved set to True.
    ''' </summary>
    Dim g_saved As Boolean = True
    Dim g_Filename As String = ""

    ''' <summary>
    ''' WithEvents lets this form handle the PrintDocument events through Handles clauses.
    ''' </summary>
    Private WithEvents DocToPrint As New PrintDocument
    Private WithEvents LoggToPrint As New PrintDocument

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tb_Script As System.Windows.Forms.TextBox
    Friend WithEvents tb_Output As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_Run As System.Windows.Forms.Button
    Friend WithEvents btn_Pause As System.Windows.Forms.Button
    Friend WithEvents btn_Stop As System.Windows.Forms.Button
    Friend WithEvents btn_Step As System.Windows.Forms.Button
    Friend WithEvents btn_Cont As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tmr_Run As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_Execution As System.Windows.Forms.CheckBox
    Friend WithEvents cb_GPIBRead As System.Windows.Forms.CheckBox
    Friend WithEvents cb_GPIBWite As System.Windows.Forms.CheckBox
    Friend WithEvents cb_TraceRow As System.Windows.Forms.CheckBox
    Friend WithEvents tb_Speed As System.Windows.Forms.TextBox
    Friend WithEvents tmr_Wait As System.Windows.Forms.Timer
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutScriptVisaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PauseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContinueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IncreseSpeedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecreaseSpeedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents sc_ScripLog As System.Windows.Forms.SplitContainer

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields are Nothing until
    ''' it assigns them and their Handles bindings take effect.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Run.Click
        ' AddLineNumbers runs even when the script is empty, but the run itself starts only when
        ' there is at least one character.
        AddLineNumbers()
        If tb_Script.Text.Length >= 1 Then
            g_Stop = False
            g_Stepp = False
            g_Pause = False
            ' A fresh run always starts at row 0 with the loop row set to -1, unlike Continue,
            ' which keeps the paused position.
            g_CurrentRow = 0
            g_LoopRow = -1
            g_Exclusive = False
            If cb_ClearLogg.Checked Then
                tb_Output.Text = ""
            End If
            If cb_Execution.Checked Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text & " *** EXECUTION START *** " & vbCrLf
                scrollLogEnd()
            End If
            ' Empties the first 100 name/value pairs so a new run does not see variables left over
            ' from an earlier run.
            For c As Integer = 0 To 99
                g_Variables(0, c) = ""
                g_Variables(1, c) = ""
            Next
            g_VariableIndex = 0
            btn_Run.Enabled = False
            btn_Pause.Enabled = True
            btn_Step.Enabled = False
            btn_Stop.Enabled = True
            tb_Speed.Enabled = False
            cb_NoScript.Enabled = False
            RunToolStripMenuItem.Enabled = False
            PauseToolStripMenuItem.Enabled = True
            ContinueToolStripMenuItem.Enabled = False
            StepToolStripMenuItem.Enabled = False
            StopToolStripMenuItem.Enabled = True
            ' Conversion and the timeout setup come before StartTimer, so the timer starts only
            ' after the script has been prepared.
            ConvertScript()
            SetTimeOut()
            ' Val returns 0 for text that is not a number, for example "abc", and "-5" gives -5.
            ' Both become 1, because a Windows Forms Timer rejects an Interval below 1.
            Dim interval As Integer = CInt(Val(tb_Speed.Text))
            If interval <= 0 Then
                interval = 1
            End If
            tmr_Run.Interval = interval
            StartTimer()
            ' Set only after the timer has been started, so it shows a run in progress.
            g_ScriptRun = True
        End If
    End Sub

    Private Sub Btn_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pause.Click
        ' The timers are stopped while g_CurrentRow is left unchanged, so Step or Continue carries
        ' on from the same row.
        g_Pause = True
        If cb_Execution.Checked Then
            AddTimeStamp()
            tb_Output.Text = tb_Output.Text & vbCrLf & " *** EXECUTION PAUSED *** " & vbCrLf
        End If
        btn_Pause.Enabled = False
        btn_Cont.Enabled = True
        btn_Step.Enabled = True
        PauseToolStripMenuItem.Enabled = False
        ContinueToolStripMenuItem.Enabled = True
        StepToolStripMenuItem.Enabled = True
        StopTimer()
        tmr_Wait.Stop()
    End Sub

    Private Sub Btn_Cont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cont.Click
        ' Puts the stored script lines back into the textbox, so any edits made there while paused
        ' are replaced. The row counter and variables are kept, so the run resumes where it
        ' stopped.
        tb_Script.Lines = g_ScriptArray
        g_Stop = False
        g_Stepp = False
        g_Pause = False
        g_Exclusive = False
        If cb_Execution.Checked Then
            AddTimeStamp()
            tb_Output.Text = tb_Output.Text & " *** EXECUTION CONTINUED *** " & vbCrLf
            scrollLogEnd()
        End If
        btn_Run.Enabled = False
        btn_Pause.Enabled = True
        btn_Step.Enabled = False
        btn_Stop.Enabled = True
        tb_Speed.Enabled = False
        cb_NoScript.Enabled = False
        RunToolStripMenuItem.Enabled = False
        PauseToolStripMenuItem.Enabled = True
        ContinueToolStripMenuItem.Enabled = False
        StepToolStripMenuItem.Enabled = False
        StopToolStripMenuItem.Enabled = True
        ' The same timeout and interval steps as in Run, repeated because Continue does not go
        ' through Run's reset and conversion.
        SetTimeOut()
        Dim interval As Integer = CInt(Val(tb_Speed.Text))
        If interval <= 0 Then
            interval = 1
        End If
        tmr_Run.Interval = interval
        StartTimer()
        g_ScriptRun = True
    End Sub

    Private Sub Btn_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Stop.Click
        ' g_Stop is set before anything else, which lets any code that checks the flag see that
        ' the run has ended.
        g_Stop = True
        If cb_Execution.Checked Then
            tb_Output.Text = tb_Output.Text & vbCrLf
            AddTimeStamp()
            tb_Output.Text = tb_Output.Text & " *** EXECUTION END *** " & vbCrLf
            scrollLogEnd()
        End If
        ' Puts the stored script text back into the editor.
        tb_Script.Lines = g_ScriptArray
        btn_Run.Enabled = True
        btn_Pause.Enabled = False
        btn_Cont.Enabled = False
        btn_Step.Enabled = True
        btn_Stop.Enabled = False
        tb_Speed.Enabled = True
        cb_NoScript.Enabled = True
        RunToolStripMenuItem.Enabled = True
        PauseToolStripMenuItem.Enabled = False
        ContinueToolStripMenuItem.Enabled = False
        StepToolStripMenuItem.Enabled = True
        StopToolStripMenuItem.Enabled = False
        ' Both timers are stopped here directly, so no further rows or waits fire after Stop.
        tmr_Run.Stop()
        tmr_Wait.Stop()
        g_ScriptRun = False
        ' Only a session left open by the script itself is closed. When g_Connected is True the
        ' session stays open, and a value of 0 means there is nothing to close.
        If Not g_Connected AndAlso g_OpenedVisaSession > 0 Then
            myvisa.Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the row from g_CurrentRow, not from the row argument, so the caller has to keep
    ''' g_CurrentRow up to date.
    ''' </summary>
    Private Sub ExecuteRow(ByVal row As Integer)
        If cb_TraceRow.Checked Then
            AddTimeStamp()
            ' When tracing is on, the row text is written to the log before the command runs, so a
            ' row that fails still shows up in the log.
            tb_Output.Text = tb_Output.Text & GetRow(g_CurrentRow)
            scrollLogEnd()
        End If
        DoCommand(GetRow(g_CurrentRow))
        ' Advances only for ordinary commands. g_CurrentStepRow keeps the index of the row just
        ' run, for example 4 when g_CurrentRow moves from 4 to 5. A nonzero g_SpecialCmd leaves
        ' both counters as DoCommand set them.
        If g_SpecialCmd = 0 Then
            g_CurrentStepRow = g_CurrentRow
            g_CurrentRow = g_CurrentRow + 1
        End If
    End Sub

End Class
