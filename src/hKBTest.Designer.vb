Imports IL.Library

Partial Class hKBTest
    Inherits System.Windows.Forms.Form

    Friend WithEvents hKbPanel As System.Windows.Forms.Panel
    Friend WithEvents lbk_Right As System.Windows.Forms.Label
    Friend WithEvents lbk_PgDn As System.Windows.Forms.Label
    Friend WithEvents lbk_PgUp As System.Windows.Forms.Label
    Friend WithEvents lbk_Pause As System.Windows.Forms.Label
    Friend WithEvents lbk_Decimal As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad0 As System.Windows.Forms.Label
    Friend WithEvents lbk_Down As System.Windows.Forms.Label
    Friend WithEvents lbk_Left As System.Windows.Forms.Label
    Friend WithEvents lbk_RCtrl As System.Windows.Forms.Label
    Friend WithEvents lbk_Menu As System.Windows.Forms.Label
    Friend WithEvents lbk_RWin As System.Windows.Forms.Label
    Friend WithEvents lbk_RAlt As System.Windows.Forms.Label
    Friend WithEvents lbk_Space As System.Windows.Forms.Label
    Friend WithEvents lbk_LAlt As System.Windows.Forms.Label
    Friend WithEvents lbk_LWin As System.Windows.Forms.Label
    Friend WithEvents lbk_LCtrl As System.Windows.Forms.Label
    Friend WithEvents lbk_NumpadEnter As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad3 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad2 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad1 As System.Windows.Forms.Label
    Friend WithEvents lbk_Up As System.Windows.Forms.Label
    Friend WithEvents lbk_RShift As System.Windows.Forms.Label
    Friend WithEvents lbk_Question As System.Windows.Forms.Label
    Friend WithEvents lbk_Period As System.Windows.Forms.Label
    Friend WithEvents lbk_Comma As System.Windows.Forms.Label
    Friend WithEvents lbk_M As System.Windows.Forms.Label
    Friend WithEvents lbk_N As System.Windows.Forms.Label
    Friend WithEvents lbk_B As System.Windows.Forms.Label
    Friend WithEvents lbk_V As System.Windows.Forms.Label
    Friend WithEvents lbk_C As System.Windows.Forms.Label
    Friend WithEvents lbk_X As System.Windows.Forms.Label
    Friend WithEvents lbk_Z As System.Windows.Forms.Label
    Friend WithEvents lbk_LShift As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad6 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad5 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad4 As System.Windows.Forms.Label
    Friend WithEvents lbk_Enter As System.Windows.Forms.Label
    Friend WithEvents lbk_Quotes As System.Windows.Forms.Label
    Friend WithEvents lbk_Semicolon As System.Windows.Forms.Label
    Friend WithEvents lbk_L As System.Windows.Forms.Label
    Friend WithEvents lbk_K As System.Windows.Forms.Label
    Friend WithEvents lbk_J As System.Windows.Forms.Label
    Friend WithEvents lbk_H As System.Windows.Forms.Label
    Friend WithEvents lbk_G As System.Windows.Forms.Label
    Friend WithEvents lbk_F As System.Windows.Forms.Label
    Friend WithEvents lbk_D As System.Windows.Forms.Label
    Friend WithEvents lbk_S As System.Windows.Forms.Label
    Friend WithEvents lbk_A As System.Windows.Forms.Label
    Friend WithEvents lbk_CapsLk As System.Windows.Forms.Label
    Friend WithEvents lbk_Add As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad9 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad8 As System.Windows.Forms.Label
    Friend WithEvents lbk_Numpad7 As System.Windows.Forms.Label
    Friend WithEvents lbk_End As System.Windows.Forms.Label
    Friend WithEvents lbk_Delete As System.Windows.Forms.Label
    Friend WithEvents lbk_Pipe As System.Windows.Forms.Label
    Friend WithEvents lbk_CloseBrackets As System.Windows.Forms.Label
    Friend WithEvents lbk_OpenBrackets As System.Windows.Forms.Label
    Friend WithEvents lbk_P As System.Windows.Forms.Label
    Friend WithEvents lbk_O As System.Windows.Forms.Label
    Friend WithEvents lbk_I As System.Windows.Forms.Label
    Friend WithEvents lbk_U As System.Windows.Forms.Label
    Friend WithEvents lbk_Y As System.Windows.Forms.Label
    Friend WithEvents lbk_T As System.Windows.Forms.Label
    Friend WithEvents lbk_R As System.Windows.Forms.Label
    Friend WithEvents lbk_E As System.Windows.Forms.Label
    Friend WithEvents lbk_W As System.Windows.Forms.Label
    Friend WithEvents lbk_Q As System.Windows.Forms.Label
    Friend WithEvents lbk_Tab As System.Windows.Forms.Label
    Friend WithEvents lbk_Subtract As System.Windows.Forms.Label
    Friend WithEvents lbk_Multiply As System.Windows.Forms.Label
    Friend WithEvents lbk_Divide As System.Windows.Forms.Label
    Friend WithEvents lbk_NumLk As System.Windows.Forms.Label
    Friend WithEvents lbk_Home As System.Windows.Forms.Label
    Friend WithEvents lbk_Insert As System.Windows.Forms.Label
    Friend WithEvents lbk_Backspace As System.Windows.Forms.Label
    'Required by the Windows Form Designer: lays the form out as a 104-key keyboard, the commands,
    'the counters and the log.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.hKbPanel = New System.Windows.Forms.Panel
        Me.pnlFunction = New System.Windows.Forms.Panel
        Me.lstMsgbox = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'hKbPanel
        '
        Me.hKbPanel.Location = New System.Drawing.Point(8, 8)
        Me.hKbPanel.Size = New System.Drawing.Size(906, 256)
        Me.lbk_Esc = NewKey("Esc", 0, 0)
        Me.lbk_F1 = NewKey("F1", 2, 0)
        Me.lbk_F2 = NewKey("F2", 3, 0)
        Me.lbk_F3 = NewKey("F3", 4, 0)
        Me.lbk_F4 = NewKey("F4", 5, 0)
        Me.lbk_F5 = NewKey("F5", 6.5, 0)
        Me.lbk_F6 = NewKey("F6", 7.5, 0)
        Me.lbk_F7 = NewKey("F7", 8.5, 0)
        Me.lbk_F8 = NewKey("F8", 9.5, 0)
        Me.lbk_F9 = NewKey("F9", 11, 0)
        Me.lbk_F10 = NewKey("F10", 12, 0)
        Me.lbk_F11 = NewKey("F11", 13, 0)
        Me.lbk_F12 = NewKey("F12", 14, 0)
        Me.lbk_PrScr = NewKey("PrScr", 15.25, 0)
        Me.lbk_ScrLk = NewKey("ScrLk", 16.25, 0)
        Me.lbk_Pause = NewKey("Pause", 17.25, 0)
        Me.lbk_Tilde = NewKey("Tilde", 0, 1.25)
        Me.lbk_1 = NewKey("1", 1, 1.25)
        Me.lbk_2 = NewKey("2", 2, 1.25)
        Me.lbk_3 = NewKey("3", 3, 1.25)
        Me.lbk_4 = NewKey("4", 4, 1.25)
        Me.lbk_5 = NewKey("5", 5, 1.25)
        Me.lbk_6 = NewKey("6", 6, 1.25)
        Me.lbk_7 = NewKey("7", 7, 1.25)
        Me.lbk_8 = NewKey("8", 8, 1.25)
        Me.lbk_9 = NewKey("9", 9, 1.25)
        Me.lbk_0 = NewKey("0", 10, 1.25)
        Me.lbk_Minus = NewKey("Minus", 11, 1.25)
        Me.lbk_Plus = NewKey("Plus", 12, 1.25)
        Me.lbk_Backspace = NewKey("Backspace", 13, 1.25, 2)
        Me.lbk_Insert = NewKey("Insert", 15.25, 1.25)
        Me.lbk_Home = NewKey("Home", 16.25, 1.25)
        Me.lbk_PgUp = NewKey("PgUp", 17.25, 1.25)
        Me.lbk_NumLk = NewKey("NumLk", 18.5, 1.25, 1, 1, "Num")
        Me.lbk_Divide = NewKey("Divide", 19.5, 1.25, 1, 1, "/")
        Me.lbk_Multiply = NewKey("Multiply", 20.5, 1.25, 1, 1, "*")
        Me.lbk_Subtract = NewKey("Subtract", 21.5, 1.25, 1, 1, "-")
        Me.lbk_Tab = NewKey("Tab", 0, 2.25, 1.5)
        Me.lbk_Q = NewKey("Q", 1.5, 2.25)
        Me.lbk_W = NewKey("W", 2.5, 2.25)
        Me.lbk_E = NewKey("E", 3.5, 2.25)
        Me.lbk_R = NewKey("R", 4.5, 2.25)
        Me.lbk_T = NewKey("T", 5.5, 2.25)
        Me.lbk_Y = NewKey("Y", 6.5, 2.25)
        Me.lbk_U = NewKey("U", 7.5, 2.25)
        Me.lbk_I = NewKey("I", 8.5, 2.25)
        Me.lbk_O = NewKey("O", 9.5, 2.25)
        Me.lbk_P = NewKey("P", 10.5, 2.25)
        Me.lbk_OpenBrackets = NewKey("OpenBrackets", 11.5, 2.25)
        Me.lbk_CloseBrackets = NewKey("CloseBrackets", 12.5, 2.25)
        Me.lbk_Pipe = NewKey("Pipe", 13.5, 2.25, 1.5)
        Me.lbk_Delete = NewKey("Delete", 15.25, 2.25, 1, 1, "Del")
        Me.lbk_End = NewKey("End", 16.25, 2.25)
        Me.lbk_PgDn = NewKey("PgDn", 17.25, 2.25)
        Me.lbk_Numpad7 = NewKey("Numpad7", 18.5, 2.25, 1, 1, "7")
        Me.lbk_Numpad8 = NewKey("Numpad8", 19.5, 2.25, 1, 1, "8")
        Me.lbk_Numpad9 = NewKey("Numpad9", 20.5, 2.25, 1, 1, "9")
        Me.lbk_Add = NewKey("Add", 21.5, 2.25, 1, 2, "+")
        Me.lbk_CapsLk = NewKey("CapsLk", 0, 3.25, 1.75)
        Me.lbk_A = NewKey("A", 1.75, 3.25)
        Me.lbk_S = NewKey("S", 2.75, 3.25)
        Me.lbk_D = NewKey("D", 3.75, 3.25)
        Me.lbk_F = NewKey("F", 4.75, 3.25)
        Me.lbk_G = NewKey("G", 5.75, 3.25)
        Me.lbk_H = NewKey("H", 6.75, 3.25)
        Me.lbk_J = NewKey("J", 7.75, 3.25)
        Me.lbk_K = NewKey("K", 8.75, 3.25)
        Me.lbk_L = NewKey("L", 9.75, 3.25)
        Me.lbk_Semicolon = NewKey("Semicolon", 10.75, 3.25)
        Me.lbk_Quotes = NewKey("Quotes", 11.75, 3.25)
        Me.lbk_Enter = NewKey("Enter", 12.75, 3.25, 2.25)
        Me.lbk_Numpad4 = NewKey("Numpad4", 18.5, 3.25, 1, 1, "4")
        Me.lbk_Numpad5 = NewKey("Numpad5", 19.5, 3.25, 1, 1, "5")
        Me.lbk_Numpad6 = NewKey("Numpad6", 20.5, 3.25, 1, 1, "6")
        Me.lbk_LShift = NewKey("LShift", 0, 4.25, 2.25, 1, "Shift")
        Me.lbk_Z = NewKey("Z", 2.25, 4.25)
        Me.lbk_X = NewKey("X", 3.25, 4.25)
        Me.lbk_C = NewKey("C", 4.25, 4.25)
        Me.lbk_V = NewKey("V", 5.25, 4.25)
        Me.lbk_B = NewKey("B", 6.25, 4.25)
        Me.lbk_N = NewKey("N", 7.25, 4.25)
        Me.lbk_M = NewKey("M", 8.25, 4.25)
        Me.lbk_Comma = NewKey("Comma", 9.25, 4.25)
        Me.lbk_Period = NewKey("Period", 10.25, 4.25)
        Me.lbk_Question = NewKey("Question", 11.25, 4.25)
        Me.lbk_RShift = NewKey("RShift", 12.25, 4.25, 2.75, 1, "Shift")
        Me.lbk_Up = NewKey("Up", 16.25, 4.25)
        Me.lbk_Numpad1 = NewKey("Numpad1", 18.5, 4.25, 1, 1, "1")
        Me.lbk_Numpad2 = NewKey("Numpad2", 19.5, 4.25, 1, 1, "2")
        Me.lbk_Numpad3 = NewKey("Numpad3", 20.5, 4.25, 1, 1, "3")
        Me.lbk_NumpadEnter = NewKey("NumpadEnter", 21.5, 4.25, 1, 2, "Enter")
        Me.lbk_LCtrl = NewKey("LCtrl", 0, 5.25, 1.25, 1, "Ctrl")
        Me.lbk_LWin = NewKey("LWin", 1.25, 5.25, 1.25, 1, "Win")
        Me.lbk_LAlt = NewKey("LAlt", 2.5, 5.25, 1.25, 1, "Alt")
        Me.lbk_Space = NewKey("Space", 3.75, 5.25, 6.25)
        Me.lbk_RAlt = NewKey("RAlt", 10, 5.25, 1.25, 1, "Alt")
        Me.lbk_RWin = NewKey("RWin", 11.25, 5.25, 1.25, 1, "Win")
        Me.lbk_Menu = NewKey("Menu", 12.5, 5.25, 1.25)
        Me.lbk_RCtrl = NewKey("RCtrl", 13.75, 5.25, 1.25, 1, "Ctrl")
        Me.lbk_Left = NewKey("Left", 15.25, 5.25)
        Me.lbk_Down = NewKey("Down", 16.25, 5.25)
        Me.lbk_Right = NewKey("Right", 17.25, 5.25)
        Me.lbk_Numpad0 = NewKey("Numpad0", 18.5, 5.25, 2, 1, "0")
        Me.lbk_Decimal = NewKey("Decimal", 20.5, 5.25, 1, 1, ".")
        '
        'pnlFunction
        '
        Me.pnlFunction.Location = New System.Drawing.Point(8, 270)
        Me.pnlFunction.Size = New System.Drawing.Size(906, 92)
        Me.lblMode = NewLabel(pnlFunction, "lblMode", "模式切换", 3, 3, 110, 26)
        Me.lblKeyCnt = NewLabel(pnlFunction, "lblKeyCnt", "", 116, 3, 110, 26)
        Me.lblClearKeyCnt = NewLabel(pnlFunction, "lblClearKeyCnt", "清除键盘计数", 229, 3, 110, 26)
        Me.lblClearLog = NewLabel(pnlFunction, "lblClearLog", "清除记录", 342, 3, 110, 26)
        Me.lblClose = NewLabel(pnlFunction, "lblClose", "关闭", 793, 3, 110, 26)
        Me.lblCurrentKp = NewLabel(pnlFunction, "lblCurrentKp", "0", 3, 34, 56, 56)
        Me.lblCurrentKp.Font = New System.Drawing.Font(Me.Font.FontFamily, 24)
        Me.lblCurrentKeys = NewLabel(pnlFunction, "lblCurrentKeys", "", 64, 34, 839, 18, ContentAlignment.MiddleLeft)
        Me.Label2 = NewLabel(pnlFunction, "Label2", "本轮最多:", 64, 53, 80, 18, ContentAlignment.MiddleLeft)
        Me.lblCurrentMax = NewLabel(pnlFunction, "lblCurrentMax", "0", 144, 53, 759, 18, ContentAlignment.MiddleLeft)
        Me.Label3 = NewLabel(pnlFunction, "Label3", "历史最多:", 64, 72, 80, 18, ContentAlignment.MiddleLeft)
        Me.lblMaxKp = NewLabel(pnlFunction, "lblMaxKp", "0", 144, 72, 759, 18, ContentAlignment.MiddleLeft)
        For Each MyLabel As Label In New Label() {lblMode, lblKeyCnt, lblClearKeyCnt, lblClearLog, lblClose}
            MyLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Next
        '
        'lstMsgbox
        '
        Me.lstMsgbox.Name = "lstMsgbox"
        Me.lstMsgbox.Location = New System.Drawing.Point(8, 368)
        Me.lstMsgbox.Size = New System.Drawing.Size(906, 200)
        Me.lblCopyright = NewLabel(Me, "lblCopyright", "hKBTest", 8, 572, 906, 16, ContentAlignment.MiddleRight)
        '
        'hKBTest
        '
        Me.ClientSize = New System.Drawing.Size(922, 592)
        Me.Controls.Add(Me.hKbPanel)
        Me.Controls.Add(Me.pnlFunction)
        Me.Controls.Add(Me.lstMsgbox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "hKBTest"
        Me.Text = "hKBTest"
        Me.ResumeLayout(False)
    End Sub

    Private Function NewLabel(ByVal Parent As Control, ByVal Name As String, ByVal Text As String, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, Optional ByVal Align As ContentAlignment = ContentAlignment.MiddleCenter) As Label
        NewLabel = New System.Windows.Forms.Label
        NewLabel.Name = Name
        NewLabel.Text = Text
        NewLabel.TextAlign = Align
        NewLabel.Bounds = New System.Drawing.Rectangle(X, Y, W, H)
        Parent.Controls.Add(NewLabel)
    End Function

    'A key of the keyboard, in key units of 40 pixels: its Tag is the control's name after "lbk_",
    'and letter, digit and symbol keys take the normal colour, the others the function colour.
    Private Function NewKey(ByVal Tag As String, ByVal X As Single, ByVal Y As Single, Optional ByVal W As Single = 1, Optional ByVal H As Single = 1, Optional ByVal Caption As String = Nothing) As Label
        NewKey = NewLabel(hKbPanel, "lbk_" & Tag, If(Caption, Keyboard.ConvertKeyText(Tag)), X * 40 + 3, Y * 40 + 3, W * 40 - 3, H * 40 - 3)
        NewKey.Tag = Tag
        NewKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        NewKey.ForeColor = If(Tag.Length = 1 OrElse Keyboard.ConvertKeyText(Tag) <> Tag, Keyboard.hNorUP_FrColor, Keyboard.hFunUP_FrColor)
    End Function
End Class
