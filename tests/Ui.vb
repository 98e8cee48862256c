Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms from the tests: starts the main form as the program does, runs
''' scripts with Run and answers the modal dialogs that they open.
''' </summary>
Module Ui

    Friend Class TestApplication
        Inherits Global.ScriptVISA.My.MyApplication

        Function CreateMainForm() As Frm_ScripGPIB
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    ''' <summary>The main form as the program starts it, with the settings of last.txt.</summary>
    Function Launch() As Frm_ScripGPIB
        Dim form As Frm_ScripGPIB = New TestApplication().CreateMainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Guard As Answering

    ''' <summary>
    ''' A new main form with its starting settings: no form or last.txt from an earlier test. A guard closes
    ''' each dialog that the test doesn't answer, so a broken job fails instead of waiting.
    ''' </summary>
    Function StartForm() As Frm_ScripGPIB
        For Each left As Form In Application.OpenForms.Cast(Of Form).ToArray
            left.Dispose()
        Next
        IO.File.Delete("last.txt")
        If Guard IsNot Nothing Then Guard.Dispose()
        Guard = New Answering(isGuard:=True)
        Return Launch()
    End Function

    Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim limit As Date = Now.AddSeconds(30)
        While Not done()
            If Now > limit Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        End While
    End Sub

    ''' <summary>Lets the form's timers run for a while.</summary>
    Sub Pump()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>Puts the script into the script box, clicks Run and waits for the run to end.</summary>
    Sub RunScript(ByVal form As Frm_ScripGPIB, ByVal ParamArray lines() As String)
        form.tb_Script.Lines = lines
        form.btn_Run.PerformClick()
        WaitFor(Function() form.btn_Run.Enabled)
    End Sub

    ''' <summary>A private field of the object, looked up in its class and the classes below.</summary>
    Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        While type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            type = type.BaseType
        End While
        Return type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>A reply that answers a file dialog with path.</summary>
    Function AnswerFile(ByVal path As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim fileDialog As Object = Field(dialog, "owner")
                   CType(Field(fileDialog, "fileNameComboBox"), ComboBox).Text = path
                   CType(Field(fileDialog, "openSaveButton"), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>A path in the temporary folder that no file has yet.</summary>
    Function NewTempFile(ByVal name As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & "-" & name)
    End Function

    ''' <summary>
    ''' While it lives, hands each modal dialog that opens to reply, then closes it if reply left it
    ''' open. The texts of the dialogs are kept in Seen: a message box's message, the text box of a
    ''' message dialog, else the title. A guard stays idle while another Answering lives.
    ''' </summary>
    Friend Class Answering
        Implements IDisposable

        Public ReadOnly Seen As New List(Of String)
        Private ReadOnly Reply As Action(Of Form)
        Private WithEvents Poll As New Timer With {.Interval = 20}
        Private ReadOnly IsGuard As Boolean
        Private Shared Answerers As Integer

        Sub New(Optional ByVal reply As Action(Of Form) = Nothing, Optional ByVal isGuard As Boolean = False)
            Me.Reply = reply
            Me.IsGuard = isGuard
            If Not isGuard Then Answerers += 1
            Poll.Start()
        End Sub

        Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
            If IsGuard AndAlso Answerers > 0 Then Return
            ' Only the topmost dialog is answered: a dialog that another one opens stands above it.
            Dim dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(open) open.Modal AndAlso open.Visible)
            If dialog IsNot Nothing Then
                Poll.Stop()
                If dialog.Controls.ContainsKey("tb_Message") Then
                    Seen.Add(dialog.Controls("tb_Message").Text)
                ElseIf dialog.GetType().Name = "MessageBoxForm" Then
                    Seen.Add(Field(dialog, "msgbox_text"))
                Else
                    Seen.Add(dialog.Text)
                End If
                If Reply IsNot Nothing Then Reply(dialog)
                If dialog.Visible Then dialog.Close()
                Poll.Start()
            End If
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            If Not IsGuard Then Answerers -= 1
            Poll.Dispose()
        End Sub
    End Class

End Module
