''' <summary>
''' Checks flow control through scripts: comparisons and GETCOMP, conditional and relative skips,
''' STOP, loops, WAIT and SPEED, and the Run, Pause, Step, Continue and Stop controls while a script
''' runs.
''' </summary>
Public Class FlowTests

    <Fact>
    Sub ComparisonsSetTheFlagThatGetCompStores()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET X 1", "= @X 1", "GETCOMP E", "< 10 9", "GETCOMP L", "> 1 2", "GETCOMP G", "<> a b", "GETCOMP N")
        ' The flags fit text order, not numbers: "10" sorts before "9", so < 10 9 is True, and "1"
        ' sorts before "2", so > 1 2 is False.
        Assert.Equal({"True", "True", "False", "True"}, {"E", "L", "G", "N"}.Select(Function(name) form.Op_Get(name)))
        form.Close()
    End Sub

    <Fact>
    Sub IfIfNotAndJumpSkipRows()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET X 0", "= 1 1", "IF 1", "ADD X 1", "IFNOT 1", "ADD X 10", "JUMP 1", "ADD X 100", "GOTO 2", "ADD X 1000", "SET Y 0", "ADD X 10000")
        ' With the flag True, IF 1 skips ADD X 1 and IFNOT 1 lets ADD X 10 run; JUMP 1 skips one
        ' row and GOTO 2 skips two, so only 10 and 10000 are added and Y is never set.
        Assert.Equal("10010", form.Op_Get("X"))
        Assert.Equal("", form.Op_Get("Y"))
        form.Close()
    End Sub

    <Fact>
    Sub StopEndsTheRun()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET X 1", "STOP", "SET X 2")
        Assert.Equal("1", form.Op_Get("X"))
        Assert.Contains("*** EXECUTION END ***", form.tb_Output.Text)
        form.Close()
    End Sub

    <Fact>
    Sub LoopRepeatsTheRowsUpToNext()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET S 0", "LOOP I 4", "ADD S @I", "NEXT", "SET T 1")
        ' S gathers each value of I, 10 in all, and the row after NEXT runs once.
        Assert.Equal("10", form.Op_Get("S"))
        Assert.Equal("1", form.Op_Get("T"))
        form.Close()
    End Sub

    <Fact>
    Sub WaitDelaysAndSpeedSetsTheInterval()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim clock As Stopwatch = Stopwatch.StartNew()
        RunScript(form, "WAIT 300", "SPEED 5")
        Assert.True(clock.ElapsedMilliseconds >= 300)
        Assert.Equal("5", form.tb_Speed.Text)
        Assert.Equal(5, form.tmr_Run.Interval)
        ' No wait and the shortest interval, as Run takes a speed of 0.
        RunScript(form, "WAIT 0", "SPEED 0", "SET X 1")
        Assert.Equal("1", form.Op_Get("X"))
        ' A Windows Forms timer rejects an interval below 1, so SPEED 0 gives 1.
        Assert.Equal(1, form.tmr_Run.Interval)
        form.Close()
    End Sub

    <Fact>
    Sub ABreakpointWaitsForStepAndContinue()
        Dim form As Frm_ScripGPIB = StartForm()
        form.tb_Script.Lines = {"SET X 1", "*B", "SET X 2", "SET X 3"}
        form.btn_Run.PerformClick()
        WaitFor(Function() form.btn_Cont.Enabled)
        Assert.Equal("1", form.Op_Get("X"))
        ' The held row is marked with -> in the script box and logged with its line number.
        Assert.Contains("-> *B", form.tb_Script.Text)
        Assert.Contains("*** BREAKPOINT Line 2", form.tb_Output.Text)
        ' Step runs the next row and the run holds there.
        form.btn_Step.PerformClick()
        Pump()
        Assert.Equal("2", form.Op_Get("X"))
        ' Lines(2) is the third row, the one Step ran.
        Assert.Equal("-> SET X 2", form.tb_Script.Lines(2))
        Assert.False(form.btn_Run.Enabled)
        form.ContinueToolStripMenuItem.PerformClick()
        WaitFor(Function() form.btn_Run.Enabled)
        Assert.Equal("3", form.Op_Get("X"))
        ' At the end the markers are gone from the script.
        Assert.DoesNotContain("->", form.tb_Script.Text)
        form.Close()
    End Sub

    <Fact>
    Sub StepRunsOneRowAClick()
        Dim form As Frm_ScripGPIB = StartForm()
        form.tb_Script.Lines = {"SET X 1", "SET X 2"}
        form.StepToolStripMenuItem.PerformClick()
        Assert.Equal("1", form.Op_Get("X"))
        Assert.Equal({"-> SET X 1", "SET X 2"}, form.tb_Script.Lines)
        form.btn_Step.PerformClick()
        Assert.Equal("2", form.Op_Get("X"))
        Assert.True(form.btn_Run.Enabled)
        form.Close()
    End Sub

    <Fact>
    Sub PauseAndStepHoldTheRunAndStopEndsIt()
        Dim form As Frm_ScripGPIB = StartForm()
        ' A long loop keeps the run going while it is paused, stepped and stopped.
        form.tb_Script.Lines = {"LOOP I 100000", "NEXT"}
        form.btn_Run.PerformClick()
        WaitFor(Function() form.Op_Get("I") <> "")
        form.PauseToolStripMenuItem.PerformClick()
        Dim held As String = form.Op_Get("I")
        Pump()
        Assert.Equal(held, form.Op_Get("I"))
        Assert.True(form.btn_Cont.Enabled)
        form.btn_Step.PerformClick()
        ' Read after the step, the value must hold while events are pumped, so Step leaves the run
        ' paused.
        held = form.Op_Get("I")
        Pump()
        Assert.Equal(held, form.Op_Get("I"))
        form.btn_Stop.PerformClick()
        Assert.True(form.btn_Run.Enabled)
        Assert.False(form.btn_Pause.Enabled)
        form.Close()
    End Sub

    <Fact>
    Sub AnUnknownWordIsAnErrorUnderOnlyScriptCommands()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_NoScript.Checked = True
        Using dialogs As New Answering
            ' With only script commands allowed, *RST is reported as unknown on row 1.
            RunScript(form, "*RST")
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "Unknown command"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
