''' <summary>
''' Checks the statistics commands on a small set of values and the errors for a full buffer or too
''' few values.
''' </summary>
Public Class StatisticsTests

    <Fact>
    Sub StatisticsOfTheAddedValues()
        Dim form As Frm_ScripGPIB = StartForm()
        ' Values 4, 1, 3 and 2 give an average of 2.5 and a sample deviation of sqrt(5/3), about
        ' 1.2909944.
        RunScript(form, "STATINIT", "STAT+ 4", "STATADD 1", "SET V 3", "STAT+ @V", "STAT+ 2",
                  "AVG A", "STAT# N", "STATMIN MN", "STATMAX MX", "MEDIAN MD", "STDDEV SD",
                  "STATSORT MAX", "GETSTAT G1 1", "STATSORT MIN", "GETSTAT G2 1")
        ' After STATSORT MAX index 1 holds 1; after STATSORT MIN it holds 4.
        Assert.Equal({"2.5", "4", "1", "4", "3", "4", "1"}, {"A", "N", "MN", "MX", "MD", "G2", "G1"}.Select(Function(name) form.Op_Get(name)))
        Assert.StartsWith("1.2909944", form.Op_Get("SD"))
        form.Close()
    End Sub

    <Fact>
    Sub TheBufferTakesAsManyValuesAsStatBufferAllows()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            ' STATBUFFER 2 allows two values, so the third STAT+ on row 5 fails, and a single
            ' value is too few for STDDEV.
            RunScript(form, "STATBUFFER 2", "STATINIT", "STAT+ 1", "STAT+ 2", "STAT+ 3")
            RunScript(form, "STATINIT", "AVG A")
            RunScript(form, "STATINIT", "STAT+ 1", "STDDEV S")
            Assert.Equal({"Error on Row: 5" & vbCrLf & vbCrLf & "No more statistic values allowed",
                          "Error on Row: 2" & vbCrLf & vbCrLf & "No statistic values added",
                          "Error on Row: 3" & vbCrLf & vbCrLf & "To few statistical values to calculte standard deviation"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
