''' <summary>
''' Checks that the main form opens visible with an icon and that SET and ADD give 7.
''' </summary>
Public Class StartTests

    <Fact>
    Sub MainFormStartsAndARunLeavesTheValueInAVariable()
        Dim form As Frm_ScripGPIB = StartForm()
        Assert.True(form.Visible)
        Assert.NotNull(form.Icon)
        RunScript(form, "SET X 4", "ADD X 3")
        Assert.Equal("7", form.Op_Get("X"))
        form.Close()
    End Sub

End Class
