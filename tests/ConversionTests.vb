''' <summary>
''' Checks conversion, list counting and the bit commands by the variables they leave and the error
''' they report.
''' </summary>
Public Class ConversionTests

    <Fact>
    Sub IconvAndSubvalNormaliseAndCount()
        Dim form As Frm_ScripGPIB = StartForm()
        ' The list 1,2,,4 counts as 4 fields, the empty one included.
        RunScript(form, "SET C +1.5E+01", "ICONV C", "SET L ""1,2,,4""", "SUBVAL# N @L", "SUBVAL# E")
        Assert.Equal("15", form.Op_Get("C"))
        Assert.Equal("4", form.Op_Get("N"))
        Assert.Equal("0", form.Op_Get("E"))
        form.Close()
    End Sub

    <Fact>
    Sub BitCommandsWorkOnTheVariable()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET R &B1010", "BIT? R 1", "GETCOMP B1", "BIT? R 2", "GETCOMP B2", "SETB R 0",
                  "SET E 5", "NOTB8 E", "SET W 5", "NOTB16 W",
                  "SET A 12", "ANDB A &B1010", "SET O 12", "ORB O &H3", "SET X 12", "XORB X @R")
        ' R is 10, with bit 1 set and bit 2 clear, then 11 after SETB sets bit 0; NOT of 5 gives
        ' 250 in 8 bits and 65530 in 16; 12 AND 10 = 8, 12 OR 3 = 15, and 12 XOR 11 = 7.
        Assert.Equal({"True", "False", "11", "250", "65530", "8", "15", "7"}, {"B1", "B2", "R", "E", "W", "A", "O", "X"}.Select(Function(name) form.Op_Get(name)))
        form.Close()
    End Sub

    <Fact>
    Sub ABitNumberOutOfRangeIsReported()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "SET R 1", "BIT? R 16")
            Assert.Equal({"Error on Row: 2" & vbCrLf & vbCrLf & "Invalid bit number for BIT?"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
