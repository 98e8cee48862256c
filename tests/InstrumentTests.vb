''' <summary>
''' Exercises instrument commands and the Connect and Device Clear buttons, where what is written to
''' a device can be read back. Each test starts a fresh form, runs scripts through RunScript and
''' checks variables via Op_Get, the output box, or dialog texts caught by Answering. OpenSessions
''' lets connect failures and disconnects be checked for leftover VISA sessions.
''' </summary>
Public Class InstrumentTests

    <Fact>
    Sub WhatIsWrittenIsReadBack()
        Dim form As Frm_ScripGPIB = StartForm()
        ' With EOL LF the written line ends in a line feed and IN strips it, so X holds exactly
        ' hello.
        RunScript(form, "EOL LF", "GPIB 0 12", "OUT ""hello""", "IN X")
        Assert.Equal("hello", form.Op_Get("X"))
        ' With CRLF only the line feed is taken off, so the carriage return stays.
        RunScript(form, "EOL CRLF", "GPIB 0 12", "OUT ""hello""", "IN X")
        Assert.Equal("hello" & vbCr, form.Op_Get("X"))
        form.Close()
    End Sub

    <Fact>
    Sub ALineThatIsNoCommandReachesTheInstrument()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_GPIBWite.Checked = True
        RunScript(form, "EOL LF", "VISA TCPIP0::localhost::5025::SOCKET", "*RST", "IN X")
        Assert.Equal("*RST", form.Op_Get("X"))
        Assert.Contains(" ---> *RST", form.tb_Output.Text)
        form.Close()
    End Sub

    <Fact>
    Sub AReadWithNothingToReadTimesOut()
        Dim form As Frm_ScripGPIB = StartForm()
        ' A 50 ms timeout keeps the failing read short; the dialog names row 2, the IN line.
        form.tb_TimeOut.Text = "50"
        Using dialogs As New Answering
            RunScript(form, "USB 0x0957::0x1796::MY1", "IN X")
            Assert.Equal({"Error on Row: 2" & vbCrLf & vbCrLf & "VI_ERROR_TMO: Timeout expired before operation completed."}, dialogs.Seen)
        End Using
        ' With cb_LessCheck the failed read doesn't halt the run, so GETCOMP after TMO? leaves
        ' True and VISAERROR stores the numeric VI_ERROR_TMO code.
        form.cb_LessCheck.Checked = True
        RunScript(form, "TCPIP 127.0.0.1", "IN X", "TMO?", "GETCOMP T", "VISAERROR V")
        Assert.Equal("True", form.Op_Get("T"))
        Assert.Equal(visa32.VI_ERROR_TMO.ToString, form.Op_Get("V"))
        form.Close()
    End Sub

    <Fact>
    Sub AWrongAddressFailsToConnect()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_VisaAdr.Text = "GPIB0::12"
        Dim open As Integer = OpenSessions()
        Using dialogs As New Answering
            form.btn_Connect.PerformClick()
            ' The connect error appears in a dialog opened by the click; WaitFor holds until
            ' Answering has recorded it.
            WaitFor(Function() dialogs.Seen.Count = 1)
            Assert.Equal("Couldn't connect to GPIB0::12" & vbCrLf & vbCrLf & "Error: VI_ERROR_RSRC_NFOUND: Insufficient location information or resource not present in the system.", dialogs.Seen(0))
        End Using
        Assert.Equal("Connect", form.btn_Connect.Text)
        Assert.False(form.btn_DeviceClear.Enabled)
        Assert.Equal(open, OpenSessions())
        form.Close()
    End Sub

    <Fact>
    Sub ConnectThenDisconnect()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_GPIBWite.Checked = True
        form.cb_VisaAdr.Text = "GPIB0::7::INSTR"
        Dim open As Integer = OpenSessions()
        form.btn_Connect.PerformClick()
        Assert.Equal("Disconnect", form.btn_Connect.Text)
        Assert.True(form.btn_DeviceClear.Enabled)
        ' A successful connect adds the address to the combo's list and, with the write trace on,
        ' logs it after the ***> marker.
        Assert.Contains("GPIB0::7::INSTR", form.cb_VisaAdr.Items.Cast(Of String))
        Assert.Contains(" ***> GPIB0::7::INSTR", form.tb_Output.Text)
        ' The connection stays open across runs.
        RunScript(form, "OUT ""a""")
        RunScript(form, "IN X")
        ' No EOL command runs here, so the starting CRLF ending applies and only the line feed is
        ' stripped.
        Assert.Equal("a" & vbCr, form.Op_Get("X"))

        form.btn_Connect.PerformClick()
        Assert.Equal("Connect", form.btn_Connect.Text)
        Assert.False(form.btn_DeviceClear.Enabled)
        ' Disconnect leaves no VISA session open, the resource manager's included.
        Assert.Equal(open, OpenSessions())
        Using dialogs As New Answering
            RunScript(form, "OUT ""a""")
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "No instrument connected"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub DeviceClearEmptiesTheInstrument()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_VisaAdr.Text = "GPIB0::7::INSTR"
        form.tb_TimeOut.Text = "50"
        form.cb_LessCheck.Checked = True
        form.btn_Connect.PerformClick()
        RunScript(form, "OUT ""a""")
        form.btn_DeviceClear.PerformClick()
        RunScript(form, "IN X", "TMO?", "GETCOMP T")
        ' Device Clear dropped the pending a, so IN times out after 50 ms with nothing read, and
        ' cb_LessCheck lets the run reach GETCOMP.
        Assert.Equal("", form.Op_Get("X"))
        Assert.Equal("True", form.Op_Get("T"))
        form.Close()
    End Sub

    ''' <summary>The sessions that the VISA stand-in holds open, resource managers among them.</summary>
    Private Function OpenSessions() As Integer
        ' Tests compare this count before and after an action.
        Return CType(GetType(visa32).GetField("Sessions", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ICollection).Count
    End Function

End Class
