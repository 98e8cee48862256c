''' <summary>
''' Checks the commands for binary blocks: the overflow flag, saving the data as bytes, words or the
''' whole block, and the binary display dialogs. A block is a # followed by one digit that gives how
''' many length digits follow, then the length and the data.
''' </summary>
Public Class BinaryBlockTests

    ' A block whose header gives its byte count in one digit: the eight data bytes are A to F, the
    ' byte 200, as a read hands it on, and G.
    ReadOnly Block As String = "#18ABCDEF" & Chr(200) & "G"

    <Fact>
    Sub OverflowTellsWhetherTheBlockIsShorterThanItsHeader()
        Dim form As Frm_ScripGPIB = StartForm()
        ' #15abcde holds the five bytes its header names, so F1 is False; #15ab holds two of five
        ' and #540000ab two of 40000, so F2 and F3 are True.
        RunScript(form, "SET B ""#15abcde""", "OVERFLOW B", "GETCOMP F1", "SET S ""#15ab""", "OVERFLOW S", "GETCOMP F2",
                  "SET L ""#540000ab""", "OVERFLOW L", "GETCOMP F3")
        Assert.Equal({"False", "True", "True"}, {"F1", "F2", "F3"}.Select(Function(name) form.Op_Get(name)))
        Using dialogs As New Answering
            RunScript(form, "SET M ""#5ab""", "OVERFLOW M")
            ' Fewer than five length digits follow #5, so row 2, the OVERFLOW row, reports it.
            Assert.Equal({"Error on Row: 2" & vbCrLf & vbCrLf & "Not a binary buffer"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub SaveBufferWritesBytesWordsOrTheBlock()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim files() As String = {NewTempFile("a.csv"), NewTempFile("b.tsv"), NewTempFile("c.bin")}
        RunScript(form, "SET K " & Block, "SET F1 " & files(0), "SET F2 " & files(1), "SET F3 " & files(2),
                  "SAVEBUFFER @K @F1 CSV", "SAVEBUFFER @K @F2 TSV 16", "SAVEBUFFER @K @F3 BIN")
        Assert.Equal("65 , 66 , 67 , 68 , 69 , 70 , 200 , 71", IO.File.ReadAllText(files(0)))
        ' With 16 each pair of bytes is one word, low byte first: 66 * 256 + 65 = 16961, and the
        ' last pair gives 71 * 256 + 200 = 18376; TSV joins them with tabs and no spaces.
        Assert.Equal("16961" & vbTab & "17475" & vbTab & "17989" & vbTab & "18376", IO.File.ReadAllText(files(1)))
        ' BIN writes the header bytes #, 1 and 8, as 35, 49 and 56, ahead of the data.
        Assert.Equal({35, 49, 56, 65, 66, 67, 68, 69, 70, 200, 71}, IO.File.ReadAllBytes(files(2)).Select(Function(b) CInt(b)))
        form.Close()
    End Sub

    <Fact>
    Sub TheBinaryDisplayShowsAndSavesBytesAndWords()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim files() As String = {NewTempFile("d.bin"), NewTempFile("e.csv")}
        Dim shown As Integer = 0
        ' The first display saves the block as it came, the second its words.
        Using dialogs As New Answering(Sub(dialog)
                                           Dim display As Dispbinary = dialog
                                           If shown < 2 Then
                                               ' The inner Answering gives the save dialog opened
                                               ' by the button its file.
                                               Using saving As New Answering(AnswerFile(files(shown)))
                                                   Dim save As Button = If(shown = 0, display.dbSaveBin, display.dbSaveCSV)
                                                   save.PerformClick()
                                               End Using
                                           End If
                                           shown += 1
                                       End Sub)
            RunScript(form, "SET BLK " & Block, "DISPB8 @BLK", "DISPB16 @BLK", "DISPB8 ""none""")
            Assert.Equal({"Header: #18" & vbCrLf & vbCrLf & "Number of bytes: 8" & vbCrLf & vbCrLf & "Bytes:" & vbCrLf & "65 , 66 , 67 , 68 , 69 , 70 , 200 , 71",
                          "Header: #18" & vbCrLf & vbCrLf & "Number of words: 4" & vbCrLf & vbCrLf & "16961 , 17475 , 17989 , 18376",
                          "Not a binary block"}, dialogs.Seen)
        End Using
        Assert.Equal({35, 49, 56, 65, 66, 67, 68, 69, 70, 200, 71}, IO.File.ReadAllBytes(files(0)).Select(Function(b) CInt(b)))
        ' The display's CSV save ends with a newline, unlike the file SAVEBUFFER writes.
        Assert.Equal("16961 , 17475 , 17989 , 18376" & Environment.NewLine, IO.File.ReadAllText(files(1)))
        form.Close()
    End Sub

End Class
