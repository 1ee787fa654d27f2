Namespace IL.Library

    ''' <summary>
    ''' The program's keyboard hook: a filter on the application's own message loop, so every key
    ''' message reaches it before any control takes it. It lets each message go on.
    ''' </summary>
    Public Class MyKbhk
        Implements IMessageFilter

        Private Const WM_KEYDOWN As Integer = &H100, WM_KEYUP As Integer = &H101, WM_CHAR As Integer = &H102
        Private Const WM_SYSKEYDOWN As Integer = &H104, WM_SYSKEYUP As Integer = &H105

        'Linux key codes above 88, each followed by the flag:code of its key
        Private Shared ReadOnly hLinuxKeys() As String = ("96 1:1C 97 1:1D 98 1:35 99 1:37 100 1:38 102 1:47 103 1:48 104 1:49 105 1:4B 106 1:4D " &
            "107 1:4F 108 1:50 109 1:51 110 1:52 111 1:53 119 0:45 125 1:5B 126 1:5C 127 1:5D").Split(" "c)

        Public Event KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Public Event KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        Public Event KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        ''' <summary>
        ''' The extended flag and the scan code of the last key message.
        ''' </summary>
        Public Flag As Integer
        Public Code As Integer

        Public Sub New()
            Application.AddMessageFilter(Me)
        End Sub

        Public Sub Unhook()
            Application.RemoveMessageFilter(Me)
        End Sub

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case WM_KEYDOWN, WM_SYSKEYDOWN
                    SetFlagCode(m.LParam.ToInt64) : RaiseEvent KeyDown(Me, New KeyEventArgs(m.WParam.ToInt32))
                Case WM_KEYUP, WM_SYSKEYUP
                    SetFlagCode(m.LParam.ToInt64) : RaiseEvent KeyUp(Me, New KeyEventArgs(m.WParam.ToInt32))
                Case WM_CHAR
                    SetFlagCode(m.LParam.ToInt64) : RaiseEvent KeyPress(Me, New KeyPressEventArgs(ChrW(m.WParam.ToInt32)))
            End Select
            Return False
        End Function

        Private Sub SetFlagCode(ByVal lParam As Long)
            Dim i As Integer

            Flag = (lParam >> 24) And 1
            Code = (lParam >> 16) And &HFF
            ' Mono on X11 puts the X keycode where Windows puts the scan code, and its bit 24 is not
            ' to be trusted. The keycode less 8 is the Linux key code, which up to 88 is the scan code.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Flag = 0 : Code -= 8
                i = Array.IndexOf(hLinuxKeys, CStr(Code))
                If i >= 0 Then
                    Flag = Val(hLinuxKeys(i + 1).Substring(0, 1))
                    Code = Val("&H" & hLinuxKeys(i + 1).Substring(2))
                End If
            End If
        End Sub

    End Class

End Namespace
