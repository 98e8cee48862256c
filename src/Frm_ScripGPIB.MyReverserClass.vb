' Gives a comparer that sorts items case-insensitively in descending order by passing its two
' arguments to CaseInsensitiveComparer swapped.
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

    Public Class MyReverserClass
        Implements IComparer

        ' Calls CaseInsensitiveComparer.Compare with the parameters reversed.
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IComparer.Compare
            Return New CaseInsensitiveComparer().Compare(y, x)
        End Function
    End Class

End Class
