Imports IL.Library

Partial Public Class hKBTest
    Inherits System.Windows.Forms.Form

#Region "Private Events"
    Private Sub hKBTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetKbMap()
        SetNormalVKey()
        RefreshForm_SetFuncMode()
        RefreshForm_SetKeyPressCnt()
        RefreshForm_ShowVKeyPressCnt()

        hKbhk = New MyKbhk
        AddHandler hKbhk.KeyDown, AddressOf MyKeyDown
        AddHandler hKbhk.KeyPress, AddressOf MyKeyPress
        AddHandler hKbhk.KeyUp, AddressOf MyKeyUp
    End Sub

    Private Sub hKBTest_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        hKbhk.Unhook()
    End Sub

    Private Sub lblMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMode.Click
        FuncMode = IIf(FuncMode = Mode.Normal, Mode.Diagnostics, Mode.Normal)
        SetNormalVKey()
        RefreshForm_SetFuncMode()
    End Sub

    Private Sub lblKeyCnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKeyCnt.Click
        KeyPressCntStat = IIf(KeyPressCntStat = Switch.Enable, Switch.Disable, Switch.Enable)
        RefreshForm_SetKeyPressCnt()
        RefreshForm_ShowVKeyPressCnt()
    End Sub

    Private Sub lblClearKeyCnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClearKeyCnt.Click
        ClearVKeyPressCnt()
        RefreshForm_ShowVKeyPressCnt()
    End Sub

    Private Sub lblClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClearLog.Click
        lstMsgbox.Items.Clear()
    End Sub

    Private Sub lblClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClose.Click
        Me.Close()
    End Sub

    Private Sub MyKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim MyIndex As Integer = GetVKIndex(), MyCnt As Integer = hCurrentVKF_Cnt
        Dim MyVKF As String = GetVKFCode(hKbhk.Flag, hKbhk.Code)
        If MyIndex = 0 Then Exit Sub

        ' CountVKFCode adds a key only once while it is held, so auto-repeat counts no new press.
        CountVKFCode(MyVKF, "DN")
        If hCurrentVKF_Cnt > MyCnt Then Keyboard.hKbSet.VK_PressCnt(MyIndex) += 1
        Keyboard.hKbSet.VK(MyIndex).BackColor = Keyboard.hNorDN_BgColor
        Keyboard.hKbSet.VK(MyIndex).ForeColor = Keyboard.hNorDN_FrColor
        RefreshForm_AppendKeyMsg("DN", e.KeyValue, MyVKF, MyIndex)
        RefreshForm_ShowVKeyPressCnt()
        RefreshForm_ShowVKFCnt()
    End Sub

    Private Sub MyKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        RefreshForm_AppendMsg(Now.ToString("HH:mm:ss") & " CH " & GetVKFCode(AscW(e.KeyChar)) & " " & e.KeyChar, lstMsgbox)
    End Sub

    Private Sub MyKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim MyIndex As Integer = GetVKIndex(), MyVKF As String = GetVKFCode(hKbhk.Flag, hKbhk.Code)
        If MyIndex = 0 Then Exit Sub

        CountVKFCode(MyVKF, "UP")
        ' In Diagnostics a released key keeps its down colours, so every key tested stays marked.
        If FuncMode = Mode.Normal Then SetNormalVKey(MyIndex)
        RefreshForm_AppendKeyMsg("UP", e.KeyValue, MyVKF, MyIndex)
        RefreshForm_ShowVKFCnt()
    End Sub
#End Region

#Region "Private Functions"
    '#########################################################################################################################################################################################################################################################
    Private Sub DoEvents(Optional ByVal hMilliseconds As Integer = 1, Optional ByVal IsForce As Boolean = False)
        Static MyCount As Integer = 0

        ' With IsForce the sleep and message pump run on every call; otherwise they run only on
        ' every fifth call.
        If IsForce = True Then
            '強制每次都TS一下
            Call Sleep(hMilliseconds) : System.Windows.Forms.Application.DoEvents()
        Else
            '經過設定的計數後才TS
            MyCount = IIf(MyCount > 3, 0, MyCount + 1)
            ' In a single-line If, both statements after the colon belong to Then, so DoEvents is
            ' skipped along with Sleep when the counter is not 0.
            If MyCount = 0 Then Call Sleep(hMilliseconds) : System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub SetToolTip(ByRef Control As Control, ByVal Caption As String)
        ' One ToolTip, held in components, serves every key and is disposed with the form.
        Static ToolTip As New System.Windows.Forms.ToolTip(components)

        ToolTip.SetToolTip(Control, Caption)
    End Sub

    Private Sub RefreshForm_AppendMsg(ByVal Message As String, ByRef MsgList As ListBox)
        With MsgList
            ' The newest message goes at the top, and the list is capped at 240 entries by
            ' dropping the oldest one at the bottom.
            .Items.Insert(0, Message)
            If .Items.Count > 240 Then .Items.RemoveAt(.Items.Count - 1)
        End With
    End Sub
    Private Sub RefreshForm_AppendKeyMsg(ByVal hStatus As String, ByVal hKeyValue As Integer, ByVal hVKFCode As String, ByVal MyIndex As Integer)
        RefreshForm_AppendMsg(Now.ToString("HH:mm:ss") & " " & hStatus & " " & GetVKFCode(hKeyValue) & " " & hVKFCode & " " & Keyboard.hKbSet.VK_Display(MyIndex), lstMsgbox)
    End Sub

    Private Sub RefreshForm_ShowVKFCnt()
        lblCurrentKp.Text = hCurrentVKF_Cnt
        lblCurrentKeys.Text = GetVKFText(hCurrentVKF, hCurrentVKF_Dt)
        lblCurrentMax.Text = hCurrMaxVKF_Cnt & "  " & GetVKFText(hCurrMaxVKF, hCurrMaxVKF_Dt)
        lblMaxKp.Text = hMaxVKF_Cnt & "  " & GetVKFText(hMaxVKF, hMaxVKF_Dt)
    End Sub

    Private Sub RefreshForm_SetFuncMode()
        '顯示目前的Mode
        Select Case FuncMode
            Case Mode.Normal
                lblMode.BackColor = System.Drawing.Color.Green
                lblMode.ForeColor = System.Drawing.Color.White
            Case Mode.Diagnostics
                lblMode.BackColor = Keyboard.hNorDN_BgColor
                lblMode.ForeColor = Keyboard.hNorDN_FrColor
        End Select
    End Sub

    Private Sub RefreshForm_SetKeyPressCnt()
        If KeyPressCntStat = hKBTest.Switch.Enable Then
            lblKeyCnt.Text = "显示键盘计数"
            lblKeyCnt.BackColor = System.Drawing.Color.Green
            lblKeyCnt.ForeColor = System.Drawing.Color.White
        Else
            lblKeyCnt.Text = "隐藏键盘计数"
            lblKeyCnt.BackColor = System.Drawing.Color.Gray
            lblKeyCnt.ForeColor = System.Drawing.Color.DarkGray
        End If
    End Sub

    Private Sub RefreshForm_ShowVKeyPressCnt()
        Dim i As Integer

        ' The key arrays are indexed from 1 to VKCnt.
        For i = 1 To Keyboard.hKbSet.VKCnt
            If KeyPressCntStat = hKBTest.Switch.Enable Then
                Keyboard.hKbSet.VK(i).Text = Keyboard.hKbSet.VK_Text(i) & vbCrLf & Keyboard.hKbSet.VK_PressCnt(i).ToString.Trim
            Else
                Keyboard.hKbSet.VK(i).Text = Keyboard.hKbSet.VK_Text(i)
            End If
        Next
    End Sub

    Private Sub ClearVKeyPressCnt()
        Dim i As Integer

        For i = 1 To Keyboard.hKbSet.VKCnt
            Keyboard.hKbSet.VK_PressCnt(i) = 0
        Next i
    End Sub

    Private Sub SetNormalVKey()
        Dim i As Integer

        For i = 1 To Keyboard.hKbSet.VKCnt
            SetNormalVKey(i)
        Next
    End Sub

    Private Sub SetNormalVKey(ByVal i As Integer)
        Keyboard.hKbSet.VK(i).ForeColor = IIf(Keyboard.hKbSet.VK_Attrib(i) = "NORMAL", Keyboard.hNorUP_FrColor, Keyboard.hFunUP_FrColor)
        Keyboard.hKbSet.VK(i).BackColor = IIf(Keyboard.hKbSet.VK_Attrib(i) = "NORMAL", Keyboard.hNorUP_BgColor, Keyboard.hFunUP_BgColor)
    End Sub

    Private Sub SetKbMap()
        Dim i As Integer, j As Integer, MyIndex As Integer
        Dim MySclText As String

        ' A panel control is linked to a key when its Tag equals an Scl entry's Tag. Exit For
        ' stops at the first match for that control.
        For i = 0 To hKbPanel.Controls.Count - 1
            For j = 0 To Keyboard.hKbSet.SclCnt - 1
                MyIndex = Keyboard.hKbSet.Scl(j).Index
                If hKbPanel.Controls(i).Tag = Keyboard.hKbSet.Scl(j).Tag Then
                    Keyboard.hKbSet.VK(MyIndex) = hKbPanel.Controls(i)

                    Keyboard.hKbSet.VK_Display(MyIndex) = Keyboard.ConvertKeyText(Keyboard.hKbSet.Scl(j).Tag)
                    Keyboard.hKbSet.VK_Text(MyIndex) = hKbPanel.Controls(i).Text
                    ' A key counts as NORMAL only if its design-time ForeColor equals
                    ' hNorUP_FrColor. SetNormalVKey relies on this to restore colours.
                    Keyboard.hKbSet.VK_Attrib(MyIndex) = IIf(hKbPanel.Controls(i).ForeColor = Keyboard.hNorUP_FrColor, "NORMAL", "FUNCTION")

                    MySclText = Keyboard.hKbSet.VK_Display(MyIndex) & " (" & GetVKFCode(Keyboard.hKbSet.Scl(j).Flag, Keyboard.hKbSet.Scl(j).Code) & ")"
                    SetToolTip(hKbPanel.Controls(i), MySclText)
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Function GetVKIndex() As Integer
        ' The key of the last key message, by its extended flag; 0 where no label shows it.
        Return IIf(hKbhk.Flag = 0, Keyboard.hKbSet.Scm0(hKbhk.Code), Keyboard.hKbSet.Scm1(hKbhk.Code))
    End Function

    Private Function GetVKFText(ByVal hVKF As String, ByVal hDt As DateTime) As String
        ' ConvertVKFCode throws on an empty list, so no keys show no names.
        If String.IsNullOrEmpty(hVKF) Then Return ""
        Return ConvertVKFCode(hVKF) & "  (" & hDt.ToString("HH:mm:ss") & ")"
    End Function

    Private Function GetVKFCode(ByVal hFlag As Integer, ByVal hCode As Integer) As String
        Dim MyFlag As String, MyCode As String

        MyFlag = Hex(hFlag).Trim
        MyCode = Hex(hCode).Trim
        ' Flag and code are hex, and the code is padded to two digits. For example, flag 0 and
        ' code 5 give "0:05", and flag 1 and code &H1C give "1:1C".
        MyCode = MyFlag & ":" & IIf(MyCode.Length = 1, "0" & MyCode, MyCode)

        Return MyCode
    End Function

    Private Function GetVKFCode(ByVal hCode As Integer) As String

        Dim value As String = hCode.ToString.Trim()

        ' Short decimals are left-padded to three digits, so 7 gives "007". Values of three or
        ' more digits stay unchanged.
        If value.Length < 3 Then
            value = "000" & value
            value = value.Substring(value.Length - 3, 3)
        End If
        Return value

    End Function

    Private Sub CountVKFCode(ByVal hVKFCode As String, ByVal hStatus As String)
        Dim hInStr As Integer

        hInStr = InStr(hCurrentVKF, hVKFCode)
        ' A key already held is not added again, so auto-repeat key-downs do not raise the count.
        If hStatus = "DN" AndAlso hInStr = 0 Then
            hCurrentVKF = (hCurrentVKF & " " & hVKFCode).Trim
            hCurrentVKF_Cnt += 1
            hCurrentVKF_Dt = Now
            ' Using >= means a tie replaces the stored combination and time with the latest one.
            If hCurrentVKF_Cnt >= hCurrMaxVKF_Cnt Then
                hCurrMaxVKF_Cnt = hCurrentVKF_Cnt
                hCurrMaxVKF = hCurrentVKF
                hCurrMaxVKF_Dt = Now

                If hCurrMaxVKF_Cnt >= hMaxVKF_Cnt Then
                    hMaxVKF_Cnt = hCurrMaxVKF_Cnt
                    hMaxVKF = hCurrMaxVKF
                    hMaxVKF_Dt = Now
                End If
            End If
        End If

        ' The key must already be in the held list, so a key-up without a matching key-down
        ' changes nothing.
        If hStatus = "UP" AndAlso hInStr <> 0 Then
            ' The leading space lets " code" match the first entry as well. Replace removes every
            ' occurrence.
            hCurrentVKF = " " & hCurrentVKF
            hCurrentVKF = hCurrentVKF.Replace(" " & hVKFCode, Nothing).Trim
            hCurrentVKF_Cnt -= 1
            hCurrentVKF_Dt = Now
            ' When every key is released, the current-run maximum resets, but the all-time hMaxVKF
            ' values are kept.
            If hCurrentVKF_Cnt = 0 Then
                hCurrMaxVKF_Cnt = 0
                hCurrMaxVKF = Nothing
                hCurrMaxVKF_Dt = Now
            End If
        End If
    End Sub

    Private Function ConvertVKFCode(ByVal hVKF As String) As String
        Dim hArray() As String
        Dim hArray_Sub() As String
        Dim i As Integer, hFlag As Integer, hCode As Integer
        Dim ReturnVKF As String = Nothing

        ' The input is the space-separated "flag:code" hex list built by CountVKFCode. A token
        ' without ":" has no index 1 and throws.
        hArray = hVKF.Split(" ")
        For i = 0 To hArray.Length - 1
            hArray_Sub = hArray(i).Split(":")

            hFlag = Val("&H" & hArray_Sub(0).Trim)
            hCode = Val("&H" & hArray_Sub(1).Trim)

            ' A flag of 0 looks the code up in Scm0, and any other flag uses Scm1.
            If hFlag = 0 Then
                ReturnVKF &= " " & Keyboard.hKbSet.VK_Display(Keyboard.hKbSet.Scm0(hCode))
            Else
                ReturnVKF &= " " & Keyboard.hKbSet.VK_Display(Keyboard.hKbSet.Scm1(hCode))
            End If
        Next i
        Return ReturnVKF.Trim
    End Function


#End Region
End Class
