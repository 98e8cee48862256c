' Wraps the visa32 VISA calls for opening, writing, reading, clearing, setting the timeout and
' closing one instrument session. The open, write, read, clear and timeout wrappers store the
' call's status in g_VisaError, and a negative status also fills g_VisaErrorStr with its text from
' viStatusDesc, so callers can check Mv_CheckVisaStatus after each call. Mv_OpenVisa must run
' first: it opens the default resource manager into a module field and then the session, and
' Mv_CloseVisa closes both. Only one manager is kept, so a second open replaces it.
Imports System.Text

Module myvisa
    Public g_VisaError As Integer
    Public g_VisaErrorStr As String
    ' The resource manager of the open session, closed with it by Mv_CloseVisa.
    Private resourcemanager As Integer = 0

    Public Function Mv_OpenVisa(ByVal visaadr As String, ByRef session As Integer, ByRef exclusiveLock As Boolean) As Boolean
        g_VisaError = visa32.viOpenDefaultRM(resourcemanager)
        If g_VisaError < 0 Then
            GetErrorDesc(resourcemanager)
            Return (False)
        Else
            If exclusiveLock Then
                ' Access mode 1 asks VISA for an exclusive lock on the resource and 0 for none;
                ' the 0 after it is the open timeout, and session receives the new handle.
                g_VisaError = visa32.viOpen(resourcemanager, visaadr, 1, 0, session)
            Else
                g_VisaError = visa32.viOpen(resourcemanager, visaadr, 0, 0, session)
            End If

            If g_VisaError < 0 Then
                GetErrorDesc(resourcemanager)
                visa32.viClose(resourcemanager)
                session = 0
                Return (False)
            End If
            Return (True)
        End If
    End Function
    Public Sub Mv_CloseVisa(ByVal session As Integer)
        ' Zero means no session, which is what Mv_OpenVisa leaves after a failed viOpen.
        If session > 0 Then
            visa32.viClose(session)
            visa32.viClose(resourcemanager)
        End If
    End Sub
    Public Sub Mv_SendVISA(ByVal command As String, ByVal session As Integer)
        Dim tosend As Byte() = System.Text.Encoding.Default.GetBytes(command)
        Dim retCount As Integer = command.Length
        Dim sendcount As Integer = command.Length

        g_VisaError = visa32.viWrite(session, tosend, sendcount, retCount)
        If g_VisaError < 0 Then
            GetErrorDesc(session)
        End If


    End Sub

    Public Function Mv_ReadVISA(ByVal session As Integer, ByVal buffsize As Integer) As String
        Dim retCount As Integer
        ' VB array bounds give buffsize+1 bytes, while viRead is told buffsize.
        Dim tempVisaBin(buffsize) As Byte
        Dim tempstrReadBuffer As String = ""
        Dim xIndex As Integer

        g_VisaError = visa32.viRead(session, tempVisaBin, buffsize, retCount)
        If g_VisaError < 0 Then
            GetErrorDesc(session)
        End If
        'Convert byte buffer to string 
        For xIndex = 0 To retCount - 1
            ' Chr maps each byte through the ANSI code page, and Asc in Dispbinary reverses that
            ' mapping.
            tempstrReadBuffer = tempstrReadBuffer & Chr(tempVisaBin(xIndex))
        Next xIndex
        Return tempstrReadBuffer
    End Function

    Public Sub Mv_DevClr(ByVal session As Integer)
        g_VisaError = visa32.viClear(session)
        If g_VisaError < 0 Then
            GetErrorDesc(session)
        End If
    End Sub
    Public Function Mv_CheckVisaStatus() As Integer
        Return g_VisaError
    End Function

    Public Sub Mv_SetTimeOut(ByVal session As Integer, ByVal timeout As Integer)

        g_VisaError = visa32.viSetAttribute(session, visa32.VI_ATTR_TMO_VALUE, timeout)
        If g_VisaError < 0 Then
            GetErrorDesc(session)
        End If
    End Sub

    Private Sub GetErrorDesc(ByVal session As Integer)
        Dim Buffer As New System.Text.StringBuilder(256)
        visa32.viStatusDesc(session, g_VisaError, Buffer)
        g_VisaErrorStr = Buffer.ToString
    End Sub

End Module
