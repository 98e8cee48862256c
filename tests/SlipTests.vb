''' <summary>
''' Covers script commands at their limits: stray NEXT lines, concatenation into new variables,
''' block byte and word counts, statistics buffer bounds, and text given where a number is needed.
''' Errors are read from the dialog texts that Answering records, each naming the row that failed.
''' </summary>
Public Class SlipTests

    <Fact>
    Sub NextWithoutLoopIsReportedInEveryRun()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "NEXT")
            RunScript(form, "LOOP I 2", "NEXT")
            RunScript(form, "SET X 1", "NEXT")
            ' Only the first and third runs fail; the matched LOOP of the second run doesn't carry
            ' over, so the third run's NEXT is still reported, on row 2.
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "NEXT without LOOP", "Error on Row: 2" & vbCrLf & vbCrLf & "NEXT without LOOP"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub ConcatOnANewVariableTakesTheOperandAlone()
        Dim form As Frm_ScripGPIB = StartForm()
        ' & on the undefined B stores x alone, while on A it appends: 5 and y give 5y.
        RunScript(form, "SET A 5", "& B x", "& A y")
        Assert.Equal("x", form.Op_Get("B"))
        Assert.Equal("5y", form.Op_Get("A"))
        form.Close()
    End Sub

    <Fact>
    Sub BytesAndWordsOfABlockGoIntoNewVariables()
        Dim form As Frm_ScripGPIB = StartForm()
        ' In #15abcde the digit 1 says one length digit follows, 5, so N is 5 and W is 5 \ 2 = 2.
        RunScript(form, "SET B ""#15abcde""", "#BYTES N B", "#WORDS W B", "SET Z 1")
        Assert.Equal("#15abcde", form.Op_Get("B"))
        Assert.Equal("5", form.Op_Get("N"))
        Assert.Equal("2", form.Op_Get("W"))
        Assert.Equal("1", form.Op_Get("Z"))
        ' A count may pass 32767.
        RunScript(form, "SET L ""#540000ab""", "#BYTES N L", "#WORDS W L")
        Assert.Equal({"40000", "20000"}, {"N", "W"}.Select(Function(name) form.Op_Get(name)))
        ' A value that is no block halts the run.
        Using dialogs As New Answering
            RunScript(form, "SET Z 1", "#WORDS W Z", "SET Y 2")
            Pump()
            Assert.Equal({"Error on Row: 2" & vbCrLf & vbCrLf & "Not a binary buffer"}, dialogs.Seen)
        End Using
        Assert.Equal("", form.Op_Get("Y"))
        form.Close()
    End Sub

    <Fact>
    Sub StatInitClearsABufferOfAnySize()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "STATBUFFER 100", "STATINIT", "STAT+ 3", "STAT# N")
        Assert.Equal("1", form.Op_Get("N"))
        form.Close()
    End Sub

    <Fact>
    Sub GetStatPastTheLastValueIsOutOfBounds()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            ' GETSTAT indexes from 1 to the count: index 3 gives the third value, 3, and index 4
            ' fails on row 6.
            RunScript(form, "STATINIT", "STAT+ 1", "STAT+ 2", "STAT+ 3", "GETSTAT V 3", "GETSTAT V 4")
            Assert.Equal({"Error on Row: 6" & vbCrLf & vbCrLf & "Index out of bounds"}, dialogs.Seen)
        End Using
        Assert.Equal("3", form.Op_Get("V"))
        form.Close()
    End Sub

    <Fact>
    Sub ATextWhereANumberBelongsIsReported()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "WAIT abc")
            RunScript(form, "BUFFSIZE x")
            RunScript(form, "STATINIT", "STAT+ x")
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "Argument or variable is not a Number", "Error on Row: 1" & vbCrLf & vbCrLf & "Argument or variable is not a Number",
                          "Error on Row: 2" & vbCrLf & vbCrLf & "Argument or variable is not a Number"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
