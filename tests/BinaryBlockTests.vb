Public Class BinaryBlockTests

    ' A block whose header gives its byte count in eight digits: the data bytes are A, B, C and D.
    Const Block As String = "#800000004ABCD"

    <Fact>
    Sub OverflowTellsWhetherTheBlockIsShorterThanItsHeader()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "SET B ""#15abcde""", "OVERFLOW B", "GETCOMP F1", "SET S ""#15ab""", "OVERFLOW S", "GETCOMP F2")
        Assert.Equal("False", form.Op_Get("F1"))
        Assert.Equal("True", form.Op_Get("F2"))
        form.Close()
    End Sub

    <Fact>
    Sub SaveBufferWritesBytesWordsOrTheBlock()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim files() As String = {NewTempFile("a.csv"), NewTempFile("b.tsv"), NewTempFile("c.bin")}
        RunScript(form, "SET K " & Block, "SET F1 " & files(0), "SET F2 " & files(1), "SET F3 " & files(2),
                  "SAVEBUFFER @K @F1 CSV", "SAVEBUFFER @K @F2 TSV 16", "SAVEBUFFER @K @F3 BIN")
        Assert.Equal("65 , 66 , 67 , 68", IO.File.ReadAllText(files(0)))
        Assert.Equal("16961" & vbTab & "17475", IO.File.ReadAllText(files(1)))
        Assert.Equal(Block, IO.File.ReadAllText(files(2)))
        form.Close()
    End Sub

    <Fact>
    Sub TheBinaryDisplayShowsBytesAndWords()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "SET BLK " & Block, "DISPB8 @BLK", "DISPB16 @BLK", "DISPB8 ""none""")
            Assert.Equal({"Header: #800000004" & vbCrLf & vbCrLf & "Number of bytes: 4" & vbCrLf & vbCrLf & "Bytes:" & vbCrLf & "65 , 66 , 67 , 68",
                          "Header: #800000004" & vbCrLf & vbCrLf & "Number of words: 2" & vbCrLf & vbCrLf & "16961 , 17475",
                          "Not a binary block"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

End Class
