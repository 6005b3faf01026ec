' Stand-in for the SIP VoIP SDK, a COM library that can't be had here. It places no call and
' plays no sound: it keeps what it is told, and StartCall2 writes the address and the current
' line to standard output so that a run shows the call. Only the members the program calls.

Public Enum VARIANT_BOOL
    VARIANT_FALSE = 0
    VARIANT_TRUE = -1
End Enum

Public Interface IConfig
    Property ActivePlaybackDevice As String
    Property ActiveRecordDevice As String
    Sub ExSipAccount_SetDefaultIdx(ByVal Index As Integer)
End Interface

Public Class PhoneConfig
    Implements IConfig
    Public Property ActivePlaybackDevice As String Implements IConfig.ActivePlaybackDevice
    Public Property ActiveRecordDevice As String Implements IConfig.ActiveRecordDevice
    Public Property DefaultAccountIdx As Integer

    Public Sub ExSipAccount_SetDefaultIdx(ByVal Index As Integer) Implements IConfig.ExSipAccount_SetDefaultIdx
        DefaultAccountIdx = Index
    End Sub
End Class

Public Class SipPhone
    Public ReadOnly Property Config As New PhoneConfig
    Public Property RecordMuted As VARIANT_BOOL
    Public Property CurrentLine As Integer

    Public Sub SetCurrentLine(ByVal Line As Integer)
        CurrentLine = Line
    End Sub

    Public Sub StopRecording()
    End Sub

    Public Sub ApplyConfig()
    End Sub

    Public Sub StartCall2(ByVal Address As String)
        Console.WriteLine("StartCall2 " & Address & " Line:" & CurrentLine)
    End Sub

    Public Sub HangUp(ByVal Line As Integer)
        Console.WriteLine("HangUp Line:" & Line)
    End Sub
End Class
