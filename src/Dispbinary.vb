'Displays binary response in a easy readiable form
Imports System.Drawing.Printing
Imports System.IO

Public Class Dispbinary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole reply from the instrument, one character per byte. It starts with '#', then a
    ''' digit giving how many length digits follow, then those digits, then the data bytes.
    ''' DispMessage sets it, and the binary, TSV and CSV saves read it.
    ''' </summary>
    Private dbBuffer As String
    ''' <summary>
    ''' Only the text "16" makes the TSV and CSV saves read the data as two-byte words; any other
    ''' value reads single bytes.
    ''' </summary>
    Private dbBufferSize As String
    ''' <summary>
    ''' Text still to be printed; DbPrint_Click fills it and Document_PrintPage cuts off each page's
    ''' worth.
    ''' </summary>
    Private PrintBuffer As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores the buffer and word size before ShowDialog, because ShowDialog blocks until the form
    ''' closes and the save buttons read these fields in the meantime. With saveEnabled False, the
    ''' binary, TSV and CSV buttons are not enabled here.
    ''' </summary>
    Sub DispMessage(ByVal message As String, ByRef saveEnabled As Boolean, ByRef bufferDataSize As String, ByVal saveBuffer As String)

        If saveEnabled = True Then
            dbSaveBin.Enabled = True
            dbSaveTSV.Enabled = True
            dbSaveCSV.Enabled = True
        End If
        dbBufferSize = bufferDataSize
        dbBuffer = saveBuffer
        tb_Message.Text = message
        ' Puts the caret at the end with nothing selected, so the text does not show highlighted.
        tb_Message.SelectionStart = message.Length
        tb_Message.SelectionLength = 0
        Me.ShowDialog()
    End Sub

    Private Sub DbSaveBin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbSaveBin.Click

        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "Binary files (*.bin)|*.bin|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.Title = "Save As Binary"

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Each character goes back to the byte that the read made it from, with no line break.
            Dim sw As New BinaryWriter(File.Create(saveFileDialog1.FileName))
            ' The whole buffer is written, length header included, not just the data part.
            sw.Write(Array.ConvertAll(dbBuffer.ToCharArray(), Function(c) CByte(Asc(c))))
            sw.Close()
        End If

    End Sub

    Private Sub DbSaveTSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbSaveTSV.Click
        Dim tsvBuffer As String

        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "TSV files (*.csv)|*.csv|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.Title = "Save As TSV"

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The same word-or-byte choice as in DbSaveCSV_Click; False selects tab separators.
            If dbBufferSize = "16" Then
                tsvBuffer = BinaryToWords(dbBuffer, False)
            Else
                tsvBuffer = BinaryToByte(dbBuffer, False)
            End If
            Dim sw As New StreamWriter(saveFileDialog1.FileName, False)
            sw.WriteLine(tsvBuffer)
            sw.Close()
        End If
    End Sub

    Private Sub DbSaveCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbSaveCSV.Click
        Dim csvBuffer As String

        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.Title = "Save As CSV"

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' True selects " , " separators between values.
            If dbBufferSize = "16" Then
                csvBuffer = BinaryToWords(dbBuffer, True)
            Else
                csvBuffer = BinaryToByte(dbBuffer, True)
            End If
            Dim sw As New StreamWriter(saveFileDialog1.FileName, False)

            sw.WriteLine(csvBuffer)
            sw.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the length header of bufferstr, then turns each byte pair into one unsigned number
    ''' with the first byte low and the second high, so bytes 52 and 18 give 52 + 18*256 = 4660.
    ''' Values are joined by " , " when commaOrtab is True, otherwise by a tab.
    ''' </summary>
    Function BinaryToWords(ByVal bufferstr As String, ByRef commaOrtab As Boolean) As String
        'compute two byte int
        Dim bufferLength As Integer
        Dim LenLength As Integer
        Dim iteratorInt As Integer
        Dim returnStr As String = ""

        ' The digit after the '#' is the number of length digits. For example, "#211" gives 2
        ' digits at positions 3-4, and the data starts at position 5.
        LenLength = Asc(Mid(bufferstr, 2, 1)) - AscW("0")
        ' This is outside the Try, so non-numeric digits throw to the caller instead of returning "".
        bufferLength = Convert.ToInt32(Mid(bufferstr, 3, LenLength))
        bufferstr = Mid(bufferstr, LenLength + 3)
        ' Whole words only, so 5 bytes gives 2 words and the last byte is left out.
        For iteratorInt = 1 To (bufferLength \ 2)
            ' When the data is shorter than the header says, Mid and Left give "" and Asc then
            ' throws, so the whole result becomes "" rather than a partial list.
            Try
                If commaOrtab Then
                    returnStr = returnStr + (Asc(Strings.Left(bufferstr, 1)) + Asc(Mid(bufferstr, 2, 1)) * 256).ToString() + " , "
                    bufferstr = Mid(bufferstr, 3)
                Else
                    returnStr = returnStr + (Asc(Strings.Left(bufferstr, 1)) + Asc(Mid(bufferstr, 2, 1)) * 256).ToString() + vbTab
                    bufferstr = Mid(bufferstr, 3)
                End If
            Catch ex As Exception
                Return ""
            End Try
        Next iteratorInt
        ' Cuts the trailing separator: 3 characters for " , ", 1 for a tab. Math.Max stops a zero
        ' length from giving a negative count.
        If commaOrtab Then
            returnStr = Strings.Left(returnStr, Math.Max(returnStr.Length - 3, 0))
        Else
            returnStr = Strings.Left(returnStr, Math.Max(returnStr.Length - 1, 0))
        End If

        Return returnStr

    End Function

    ''' <summary>
    ''' Same header parsing and separators as BinaryToWords, but with one number per byte, so
    ''' "#13ABC" gives LenLength 1, length 3 and, with commas, "65 , 66 , 67".
    ''' </summary>
    Function BinaryToByte(ByVal bufferstr As String, ByRef commaOrtab As Boolean) As String
        Dim bufferLength As Integer
        Dim LenLength As Integer
        Dim iteratorInt As Integer
        Dim returnStr As String = ""

        LenLength = Asc(Mid(bufferstr, 2, 1)) - AscW("0")
        bufferLength = Convert.ToInt32(Mid(bufferstr, 3, LenLength))

        bufferstr = Mid(bufferstr, LenLength + 3)

        ' Each pass reads and drops the first remaining character; running out of data makes Asc
        ' fail, which returns "".
        For iteratorInt = 1 To (bufferLength)
            Try
                If commaOrtab Then
                    returnStr = returnStr + (Asc(Strings.Left(bufferstr, 1))).ToString() + " , "
                    bufferstr = Mid(bufferstr, 2)
                Else
                    returnStr = returnStr + (Asc(Strings.Left(bufferstr, 1))).ToString() + vbTab
                    bufferstr = Mid(bufferstr, 2)
                End If
            Catch ex As Exception
                Return ""
            End Try
        Next iteratorInt
        If commaOrtab Then
            returnStr = Strings.Left(returnStr, Math.Max(returnStr.Length - 3, 0))
        Else
            returnStr = Strings.Left(returnStr, Math.Max(returnStr.Length - 1, 0))
        End If

        Return returnStr

    End Function


    Private Sub DbSaveText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbSaveText.Click

        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.Title = "Save As Text"

        If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim sw As New StreamWriter(saveFileDialog1.FileName, False)
            ' Saves the text box contents rather than dbBuffer.
            sw.WriteLine(tb_Message.Text)
            sw.Close()
        End If

    End Sub

    ''' <summary>
    ''' Its PrintPage event is handled by Document_PrintPage, once per printed page.
    ''' </summary>
    Private WithEvents DocToPrint As New PrintDocument
    Private Sub DbPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dbPrint.Click
        PrintDialog1.AllowSomePages = True
        PrintDialog1.ShowHelp = True

        PrintDialog1.Document = DocToPrint

        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                ' Copied before Print because Document_PrintPage removes each printed page's text
                ' from PrintBuffer, which leaves the text box untouched.
                PrintBuffer = tb_Message.Text
                DocToPrint.Print()
            Catch ex As Exception
                MessageBox.Show("Cannot print. Original error: " & ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Draws the remaining text into the page margins in the form's Font, then drops the characters
    ''' that fit. It measures with the same bounds and format as it draws, so the two agree. Another
    ''' page is requested while text remains, and empty text prints one blank page.
    ''' </summary>
    Private Sub Document_PrintPage(ByVal sender As Object, _
                                       ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
                                       Handles DocToPrint.PrintPage
        Dim charsFit As Integer = 0
        Dim linesFilled As Integer = 0

        e.Graphics.MeasureString(PrintBuffer, Font, _
                              e.MarginBounds.Size, StringFormat.GenericTypographic, _
                              charsFit, linesFilled)

        e.Graphics.DrawString(PrintBuffer, Font, Brushes.Black, _
                              e.MarginBounds, StringFormat.GenericTypographic)

        ' charsFit counts the characters MeasureString placed inside the margin box; for example,
        ' 5000 remaining with 3200 fitting leaves 1800 for the next page.
        PrintBuffer = PrintBuffer.Substring(charsFit)

        e.HasMorePages = PrintBuffer.Length > 0
    End Sub
End Class
