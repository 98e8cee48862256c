Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

#Region "Script functions"

    ''' <summary>
    ''' Reads g_CurrentRow, not row. An index past the end, or a script never converted, raises an
    ''' exception that is treated as the end of the run; the caller then gets "".
    ''' </summary>
    Private Function GetRow(ByVal row As Integer) As String
        'this is called by execute row and checks the row number exists.
        Try
            Return g_ScriptArray(g_CurrentRow)
        Catch ex As Exception
            g_Stop = True
            If cb_Execution.Checked Then
                tb_Output.Text = tb_Output.Text & vbNewLine
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text & " *** EXECUTION END *** " & vbNewLine
                'empty the buffer so you can see the full script
                scrollLogEnd()
            End If
            ' Puts the converted script back into the editor once the run is over.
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
            tmr_Run.Stop()
            tmr_Wait.Stop()
            g_ScriptRun = False
            ' A session is closed only when g_Connected is False. Resetting it to 0 keeps the > 0
            ' check from closing it twice.
            If g_Connected = False Then
                If g_OpenedVisaSession > 0 Then
                    'close the instrument when we are no longer using it (also if there is an error??? ) 
                    myvisa.Mv_CloseVisa(g_OpenedVisaSession)
                    g_OpenedVisaSession = 0
                End If
            End If
            Return ""
        End Try
    End Function

    Private Sub Tmr_Run_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr_Run.Tick
        ExecuteRow(g_CurrentRow)
        ' g_ScriptSize is one past the last index, so a 5-line script (rows 0 to 4) ends when the
        ' row reaches 5.
        If g_CurrentRow = g_ScriptSize Then
            g_Stop = True
            If cb_Execution.Checked Then
                tb_Output.Text = tb_Output.Text & vbNewLine & vbNewLine
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text & " *** EXECUTION END *** " & vbNewLine
                'empty the buffer so you can see the full script
                scrollLogEnd()
            End If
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
            ' Stopping the timer here keeps the next tick from running a row past the end.
            tmr_Run.Stop()
            g_ScriptRun = False
            If g_Connected = False Then
                If g_OpenedVisaSession > 0 Then
                    'close the instrument when we are no longer using it (also if there is an error??? ) 
                    myvisa.Mv_CloseVisa(g_OpenedVisaSession)
                    g_OpenedVisaSession = 0
                End If

            End If
            Return
        End If
    End Sub
#End Region

#Region " Support functions"
    Private Sub Frm_ScripGPIB_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        tb_Script.Focus() 'set the focus to the script
        g_ActiveTextbox = 1
    End Sub

    Private Sub ConvertScript()
        ' An empty editor leaves the previous array and size in place, so a run uses the last
        ' converted script.
        If tb_Script.Text.Length > 0 Then
            g_ScriptArray = tb_Script.Lines
            ' Kept equal to the array length so the end-of-run check in Tmr_Run_Tick matches the
            ' array.
            g_ScriptSize = tb_Script.Lines.Length
        End If
    End Sub

    ''' <summary>
    ''' Numbers the lines of the script, 1 to n, in the box left of it.
    ''' </summary>
    Private Sub AddLineNumbers()
        tb_LineNumbers.Lines = Enumerable.Range(1, tb_Script.Lines.Length).Select(Function(n) n.ToString).ToArray
    End Sub

    Private Function FirstVisibleLine(ByVal box As TextBox) As Integer
        Return box.GetLineFromCharIndex(box.GetCharIndexFromPosition(New Point(1, 1)))
    End Function

    ''' <summary>
    ''' Keeps the numbers in step with the script while the user types and scrolls.
    ''' </summary>
    Private Sub Tmr_LineNumber_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_LineNumber.Tick
        If tb_LineNumbers.Lines.Length <> tb_Script.Lines.Length Then
            AddLineNumbers()
        End If
        Dim firstLine As Integer = FirstVisibleLine(tb_Script)
        If FirstVisibleLine(tb_LineNumbers) <> firstLine AndAlso firstLine < tb_LineNumbers.Lines.Length Then
            ' Scrolling to the end first makes ScrollToCaret put the first visible line at the top.
            tb_LineNumbers.Select(tb_LineNumbers.TextLength, 0)
            tb_LineNumbers.ScrollToCaret()
            tb_LineNumbers.Select(tb_LineNumbers.GetFirstCharIndexFromLine(firstLine), 0)
            tb_LineNumbers.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Each item of the Insert menu puts its command word at the caret of the script.
    ''' </summary>
    Private Sub InsertItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommentToolStripMenuItem.Click, OutToolStripMenuItem.Click, InToolStripMenuItem.Click, DDispToolStripMenuItem.Click, LoopToolStripMenuItem.Click, NextToolStripMenuItem.Click, LogToolStripMenuItem.Click, BtreakpointBToolStripMenuItem.Click, WaitToolStripMenuItem.Click, VisaToolStripMenuItem.Click
        Dim words() As String = {"// ", "OUT ", "IN ", "DISP ", "LOOP ", "NEXT", "LOG ", "*B", "WAIT ", "VISA "}
        tb_Script.SelectedText = words(InsertToolStripMenuItem.DropDownItems.IndexOf(sender))
    End Sub

#End Region

End Class
