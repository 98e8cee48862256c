' Stand-in for the VISA library (visa32) and the instrument behind it. It holds only the members
' that MyVisa.vb calls, with VISA's own status and attribute values. Each open session is a
' loopback instrument: what is written to it is queued and handed back by the next reads.
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Handles for resource managers and instrument sessions come from one shared counter, so no two
''' open objects share a number; a closed handle is removed, and later calls with it return
''' VI_ERROR_INV_OBJECT.
''' </summary>
Module visa32

    Public Const VI_SUCCESS As Integer = 0
    Public Const VI_ERROR_TMO As Integer = &HBFFF0015
    Public Const VI_ERROR_RSRC_NFOUND As Integer = &HBFFF0011
    Public Const VI_ERROR_INV_OBJECT As Integer = &HBFFF000E
    Public Const VI_ATTR_TMO_VALUE As Integer = &H3FFF001A

    Private Class Session
        Public Queue As New Queue(Of Byte)
        Public Timeout As Integer = 2000
    End Class

    Private ReadOnly Sessions As New Dictionary(Of Integer, Session)
    Private LastHandle As Integer = 0

    ' A resource string of VISA's form: interface and board, address parts, then INSTR or SOCKET.
    Private ReadOnly ResourceForm As New Regex("^[A-Z]+[0-9]*(::[^:]+)*::(INSTR|SOCKET)$", RegexOptions.IgnoreCase)

    Private Function NewHandle() As Integer
        LastHandle += 1
        Sessions(LastHandle) = New Session
        Return LastHandle
    End Function

    Public Function viOpenDefaultRM(ByRef sesn As Integer) As Integer
        sesn = NewHandle()
        Return VI_SUCCESS
    End Function

    Public Function viOpen(ByVal sesn As Integer, ByVal rsrcName As String, ByVal accessMode As Integer, ByVal openTimeout As Integer, ByRef vi As Integer) As Integer
        If Not Sessions.ContainsKey(sesn) Then Return VI_ERROR_INV_OBJECT
        ' Any name of the resource form opens, with no device behind it, whereas real VISA returns
        ' VI_ERROR_RSRC_NFOUND for a resource that is not present.
        If rsrcName Is Nothing OrElse Not ResourceForm.IsMatch(rsrcName) Then Return VI_ERROR_RSRC_NFOUND
        vi = NewHandle()
        Return VI_SUCCESS
    End Function

    Public Function viClose(ByVal vi As Integer) As Integer
        If Not Sessions.Remove(vi) Then Return VI_ERROR_INV_OBJECT
        Return VI_SUCCESS
    End Function

    Public Function viWrite(ByVal vi As Integer, ByVal buf() As Byte, ByVal cnt As Integer, ByRef retCount As Integer) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        For i As Integer = 0 To cnt - 1
            Sessions(vi).Queue.Enqueue(buf(i))
        Next
        retCount = cnt
        Return VI_SUCCESS
    End Function

    Public Function viRead(ByVal vi As Integer, ByVal buf() As Byte, ByVal cnt As Integer, ByRef retCount As Integer) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        Dim instrument As Session = Sessions(vi)
        retCount = 0
        If instrument.Queue.Count = 0 Then
            Threading.Thread.Sleep(instrument.Timeout)
            Return VI_ERROR_TMO
        End If
        While retCount < cnt AndAlso instrument.Queue.Count > 0
            buf(retCount) = instrument.Queue.Dequeue()
            retCount += 1
        End While
        Return VI_SUCCESS
    End Function

    Public Function viClear(ByVal vi As Integer) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        Sessions(vi).Queue.Clear()
        Return VI_SUCCESS
    End Function

    Public Function viSetAttribute(ByVal vi As Integer, ByVal attrName As Integer, ByVal attrValue As Integer) As Integer
        If Not Sessions.ContainsKey(vi) Then Return VI_ERROR_INV_OBJECT
        If attrName = VI_ATTR_TMO_VALUE Then Sessions(vi).Timeout = attrValue
        Return VI_SUCCESS
    End Function

    Public Function viStatusDesc(ByVal vi As Integer, ByVal status As Integer, ByVal desc As StringBuilder) As Integer
        desc.Clear()
        Select Case status
            Case VI_SUCCESS
                desc.Append("VI_SUCCESS: Operation completed successfully.")
            Case VI_ERROR_TMO
                desc.Append("VI_ERROR_TMO: Timeout expired before operation completed.")
            Case VI_ERROR_RSRC_NFOUND
                desc.Append("VI_ERROR_RSRC_NFOUND: Insufficient location information or resource not present in the system.")
            Case VI_ERROR_INV_OBJECT
                desc.Append("VI_ERROR_INV_OBJECT: The given session or object reference is invalid.")
        End Select
        Return VI_SUCCESS
    End Function

End Module
