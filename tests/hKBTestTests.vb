Imports IL.Library

'The key library is shared by every form, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives a real form through the application's message filters, so the form's Load
''' handler, its MyKbhk hook and its handlers run as in the program. Press counts live in the shared
''' Keyboard.hKbSet, so tests read a count before sending keys rather than expect a fixed number.
''' </summary>
Public Class hKBTestTests

    'The program's form, created and shown as the program starts it, and closed after the test.
    Private Sub WithForm(ByVal Test As Action(Of hKBTest))
        ' Show raises Load, which maps the panel labels into hKbSet and adds the form's message
        ' filter.
        Dim MyForm As New hKBTest
        MyForm.Show()
        Try
            Test(MyForm)
        Finally
            ' Close raises FormClosed, which removes that filter, so a later test's messages never
            ' reach an earlier form; Finally does this even when an assertion throws.
            MyForm.Close()
        End Try
    End Sub

    Private Function Find(ByVal MyForm As Form, ByVal Name As String) As Control
        ' Searching all children reaches the key labels inside hKbPanel; a name with no match
        ' throws on index 0.
        Return MyForm.Controls.Find(Name, True)(0)
    End Function

    'The text of the ToolTip that handles the control's MouseEnter (Mono's event key).
    Private Function GetToolTipText(ByVal MyControl As Control) As String
        Dim MyEvents As ComponentModel.EventHandlerList = GetType(ComponentModel.Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MyControl)
        Dim MyKey As Object = GetType(Control).GetField("MouseEnterEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' The form's single ToolTip is the Target of the MouseEnter handler; a control with no
        ' such handler gets Nothing from the list, and reading Target then throws.
        Return CType(MyEvents(MyKey).Target, ToolTip).GetToolTip(MyControl)
    End Function

    'A key message as Mono on X11 lays it out: the virtual key in wParam, the X keycode (the Linux
    'key code + 8) in lParam bits 16-23, bit 24 set as Mono sets it for many keys; through the loop's filters.
    Private Sub SendKey(ByVal Msg As Integer, ByVal VKey As Keys, ByVal LinuxCode As Integer)
        ' For A, LinuxCode 30 gives (38 << 16) Or &H1000001 = &H1260001. On Unix SetFlagCode drops
        ' bit 24 and subtracts 8, giving flag 0 and code &H1E, A's entry in the key table; on any
        ' other platform the flag would be 1 and the code &H26, so the tests' expectations hold
        ' only on Unix.
        Application.FilterMessage(Message.Create(IntPtr.Zero, Msg, New IntPtr(VKey), New IntPtr(((LinuxCode + 8) << 16) Or &H1000001)))
    End Sub

    Private Const WM_KEYDOWN As Integer = &H100, WM_KEYUP As Integer = &H101, WM_CHAR As Integer = &H102

    'A click raised on the form's own label.
    Private Sub Click(ByVal MyForm As Form, ByVal Name As String)
        ' OnClick is protected, so it is reached by reflection; it raises Click and runs the
        ' form's Handles handler as a real click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(MyForm, Name), {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Load_MapsAll104Keys()
        WithForm(Sub(MyForm)
                     With Keyboard.hKbSet
                         ' 104 is the number of tag and flag:code pairs in the key table.
                         Assert.Equal(104, .VKCnt)
                         For i As Integer = 1 To .VKCnt
                             ' VK starts at 1 and Scl at 0, so key i is Scl(i - 1).
                             Assert.Equal("lbk_" & .Scl(i - 1).Tag, .VK(i).Name)
                         Next
                         ' Entry 0 of VK_Attrib is never set, so only the 104 mapped keys are
                         ' counted.
                         Assert.Equal(47, .VK_Attrib.Count(Function(a) a = "NORMAL"))
                         Assert.Equal("NORMAL", .VK_Attrib(.Scm0(&H29)))
                         Assert.Equal("FUNCTION", .VK_Attrib(.Scm1(&H1C)))
                         ' ConvertKeyText leaves "Decimal" as it is, and GetVKFCode(0, &H53) gives
                         ' "0:53".
                         Assert.Equal("Decimal (0:53)", GetToolTipText(Find(MyForm, "lbk_Decimal")))
                     End With
                 End Sub)
    End Sub

    <Fact>
    Public Sub KeyDownCharUp_LightCountAndLog()
        WithForm(Sub(MyForm)
                     Dim MyKey As Control = Find(MyForm, "lbk_A"), MyIndex As Integer = Keyboard.hKbSet.Scm0(&H1E)
                     Dim MyCnt As Integer = Keyboard.hKbSet.VK_PressCnt(MyIndex)
                     SendKey(WM_KEYDOWN, Keys.A, 30)
                     Assert.Equal(Keyboard.hNorDN_BgColor, MyKey.BackColor)
                     Assert.Equal(MyCnt + 1, Keyboard.hKbSet.VK_PressCnt(MyIndex))
                     ' Keys.A is 65, which GetVKFCode pads to "065".
                     Assert.EndsWith(" DN 065 0:1E A", CStr(CType(Find(MyForm, "lstMsgbox"), ListBox).Items(0)))
                     Assert.Equal("1", Find(MyForm, "lblCurrentKp").Text)
                     Assert.StartsWith("A  (", Find(MyForm, "lblCurrentKeys").Text)
                     ' The KeyPress handler logs the character code, so "a" (97) appears as "097".
                     SendKey(WM_CHAR, AscW("a"), 30)
                     Assert.EndsWith(" CH 097 a", CStr(CType(Find(MyForm, "lstMsgbox"), ListBox).Items(0)))
                     SendKey(WM_KEYUP, Keys.A, 30)
                     Assert.Equal(Keyboard.hNorUP_BgColor, MyKey.BackColor)
                     Assert.Equal(Keyboard.hNorUP_FrColor, MyKey.ForeColor)
                     Assert.EndsWith(" UP 065 0:1E A", CStr(CType(Find(MyForm, "lstMsgbox"), ListBox).Items(0)))
                     Assert.Equal("0", Find(MyForm, "lblCurrentKp").Text)
                     ' After release the current count is 0, but the all-time maximum still shows
                     ' the one key.
                     Assert.StartsWith("1  A  (", Find(MyForm, "lblMaxKp").Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ThreeKeysHeld_MaximumKeptAfterRelease()
        WithForm(Sub(MyForm)
                     SendKey(WM_KEYDOWN, Keys.A, 30) : SendKey(WM_KEYDOWN, Keys.S, 31) : SendKey(WM_KEYDOWN, Keys.D, 32)
                     Assert.Equal("3", Find(MyForm, "lblCurrentKp").Text)
                     Assert.StartsWith("A S D  (", Find(MyForm, "lblCurrentKeys").Text)
                     SendKey(WM_KEYUP, Keys.S, 31)
                     ' Releasing S lowers the current count to 2, yet the current-run maximum
                     ' keeps "A S D" until every key is up.
                     Assert.StartsWith("3  A S D  (", Find(MyForm, "lblCurrentMax").Text)
                     SendKey(WM_KEYUP, Keys.A, 30) : SendKey(WM_KEYUP, Keys.D, 32)
                     Assert.Equal("0", Find(MyForm, "lblCurrentKp").Text)
                     Assert.Equal("", Find(MyForm, "lblCurrentKeys").Text)
                     ' Once the count reaches 0 the current-run combination is Nothing, so
                     ' GetVKFText returns "" and only the count and its two spaces remain.
                     Assert.Equal("0  ", Find(MyForm, "lblCurrentMax").Text)
                     Assert.StartsWith("3  A S D  (", Find(MyForm, "lblMaxKp").Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LeftAndRightKeys_EachLightTheirOwn()
        WithForm(Sub(MyForm)
                     ' Linux code 97 maps through hLinuxKeys to 1:1D (RCtrl) and 96 to 1:1C
                     ' (NumpadEnter), while 29 and 28 are the plain scan codes of LCtrl and Enter.
                     ' Each pair presses Item1 and checks that its twin, which shares the code but
                     ' not the extended flag, keeps its function-key colour.
                     For Each MyPair In {({"LCtrl", 29}, {"RCtrl", 97}), ({"Enter", 28}, {"NumpadEnter", 96}), ({"RCtrl", 97}, {"LCtrl", 29}), ({"NumpadEnter", 96}, {"Enter", 28})}
                         SendKey(WM_KEYDOWN, Keys.None, MyPair.Item1(1))
                         Assert.Equal(Keyboard.hNorDN_BgColor, Find(MyForm, "lbk_" & MyPair.Item1(0)).BackColor)
                         Assert.Equal(Keyboard.hFunUP_BgColor, Find(MyForm, "lbk_" & MyPair.Item2(0)).BackColor)
                         ' Releasing the key before the next pair keeps only one key held at a
                         ' time.
                         SendKey(WM_KEYUP, Keys.None, MyPair.Item1(1))
                     Next
                 End Sub)
    End Sub

    <Fact>
    Public Sub AutoRepeatAndStrayKeyUp_CountNothing()
        WithForm(Sub(MyForm)
                     Dim MyIndex As Integer = Keyboard.hKbSet.Scm0(&H1E), MyCnt As Integer = Keyboard.hKbSet.VK_PressCnt(MyIndex)
                     ' The second key-down finds "0:1E" already in the held list, so neither the
                     ' press count nor the held count rises.
                     SendKey(WM_KEYDOWN, Keys.A, 30) : SendKey(WM_KEYDOWN, Keys.A, 30)
                     Assert.Equal(MyCnt + 1, Keyboard.hKbSet.VK_PressCnt(MyIndex))
                     Assert.Equal("1", Find(MyForm, "lblCurrentKp").Text)
                     ' S was never pressed, so this key-up finds nothing to remove.
                     SendKey(WM_KEYUP, Keys.S, 31)
                     Assert.Equal("1", Find(MyForm, "lblCurrentKp").Text)
                     SendKey(WM_KEYUP, Keys.A, 30)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ModeClick_DiagnosticsKeepsKeysMarked()
        WithForm(Sub(MyForm)
                     Click(MyForm, "lblMode")
                     Assert.Equal(Keyboard.hNorDN_BgColor, Find(MyForm, "lblMode").BackColor)
                     SendKey(WM_KEYDOWN, Keys.A, 30) : SendKey(WM_KEYUP, Keys.A, 30)
                     ' In Diagnostics the key-up leaves A in its down colours.
                     Assert.Equal(Keyboard.hNorDN_BgColor, Find(MyForm, "lbk_A").BackColor)
                     Click(MyForm, "lblMode")
                     Assert.Equal(Color.Green, Find(MyForm, "lblMode").BackColor)
                     ' Switching back to Normal recolours every key through SetNormalVKey.
                     Assert.Equal(Keyboard.hNorUP_BgColor, Find(MyForm, "lbk_A").BackColor)
                 End Sub)
    End Sub

    <Fact>
    Public Sub KeyCntClicks_ShowAndClearCounts()
        WithForm(Sub(MyForm)
                     ' The test expects counts hidden at load, so one click shows them.
                     Click(MyForm, "lblKeyCnt")
                     SendKey(WM_KEYDOWN, Keys.A, 30) : SendKey(WM_KEYUP, Keys.A, 30)
                     ' A key's text with counts shown is its design-time text, a line break and
                     ' its press count.
                     Assert.Equal("A" & vbCrLf & Keyboard.hKbSet.VK_PressCnt(Keyboard.hKbSet.Scm0(&H1E)), Find(MyForm, "lbk_A").Text)
                     Click(MyForm, "lblClearKeyCnt")
                     Assert.Equal("A" & vbCrLf & "0", Find(MyForm, "lbk_A").Text)
                     Click(MyForm, "lblKeyCnt")
                     Assert.Equal("A", Find(MyForm, "lbk_A").Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClearLogAndCloseClicks()
        WithForm(Sub(MyForm)
                     SendKey(WM_KEYDOWN, Keys.A, 30) : SendKey(WM_KEYUP, Keys.A, 30)
                     Click(MyForm, "lblClearLog")
                     Assert.Empty(CType(Find(MyForm, "lstMsgbox"), ListBox).Items)
                     Click(MyForm, "lblClose")
                     Assert.True(MyForm.IsDisposed)
                 End Sub)
    End Sub

End Class
