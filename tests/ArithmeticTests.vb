''' <summary>
''' Runs short scripts through the form and checks the arithmetic and random-number commands by the
''' values left in variables and by the error dialogs they raise.
''' </summary>
Public Class ArithmeticTests

    <Fact>
    Sub OperatorsChangeTheVariable()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "ADD A 10", "+ A 5", "SUB A 3", "- A 1", "MUL A 2", "* A 1", "DIV A 4", "/ A 2",
                  "SET M 7.5", "MOD M 2", "SET R -7", "\ R 3", "SET P 200", "% P 50", "SET I 2.5", "INT I", "SET J 3.5", "INT J",
                  "SET B 3", "ADD B @A")
        ' A goes 10, 15, 12, 11, 22, 22, 5.5, 2.75; P is 25.00 because 50 is 25 percent of 200;
        ' and INT rounds halves to the even number, 2.5 to 2 and 3.5 to 4.
        Assert.Equal("2.75", form.Op_Get("A"))
        Assert.Equal("1.5", form.Op_Get("M"))
        Assert.Equal("-1", form.Op_Get("R"))
        Assert.Equal("25.00", form.Op_Get("P"))
        Assert.Equal("2", form.Op_Get("I"))
        Assert.Equal("4", form.Op_Get("J"))
        Assert.Equal("5.75", form.Op_Get("B"))
        form.Close()
    End Sub

    <Fact>
    Sub RndGivesANumberFromZeroToOne()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "RANDOMIZE 5", "RND X", "RANDOMIZE", "RND Y")
        For Each name As String In {"X", "Y"}
            Dim value As Decimal = Decimal.Parse(form.Op_Get(name))
            Assert.InRange(value, 0D, 0.9999999D)
        Next
        form.Close()
    End Sub

    <Fact>
    Sub WrongOperandsAreReported()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "ADD A @NOPE")
            RunScript(form, "MUL A x")
            RunScript(form, "SUB A")
            ' Each script is one row, so every error names row 1, and the texts are matched as the
            ' form spells them.
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "Undefined variable",
                          "Error on Row: 1" & vbCrLf & vbCrLf & "Numric value required for MUL",
                          "Error on Row: 1" & vbCrLf & vbCrLf & "No value for SUB"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
