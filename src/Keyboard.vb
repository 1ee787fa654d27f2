Namespace IL.Library

    ''' <summary>
    ''' The program's key library: the 104 keys with their scan codes, the key colours and the
    ''' keys' names. hKbSet is filled when the module is first used.
    ''' </summary>
    Public Module Keyboard

#Region "Colours"
        Public ReadOnly hNorUP_FrColor As Color = Color.Black
        Public ReadOnly hNorUP_BgColor As Color = Color.White
        Public ReadOnly hFunUP_FrColor As Color = Color.DarkBlue
        Public ReadOnly hFunUP_BgColor As Color = Color.Gainsboro
        Public ReadOnly hNorDN_FrColor As Color = Color.White
        Public ReadOnly hNorDN_BgColor As Color = Color.Red
#End Region

#Region "Key Set"
        Public Structure SclKey
            Public Index As Integer
            Public Tag As String
            Public Flag As Integer
            Public Code As Integer
        End Structure

        ''' <summary>
        ''' VK arrays are indexed from 1 to VKCnt, Scl from 0 to SclCnt - 1. Scm0 and Scm1 give the
        ''' index of the key with that scan code and extended flag 0 or 1, 0 where no key has it.
        ''' </summary>
        Public Class KbSet
            Public VKCnt As Integer
            Public VK() As Control
            Public VK_Text() As String
            Public VK_Display() As String
            Public VK_Attrib() As String
            Public VK_PressCnt() As Integer
            Public SclCnt As Integer
            Public Scl() As SclKey
            Public Scm0(255) As Integer
            Public Scm1(255) As Integer
        End Class

        'Tag flag:code of each key (scan code set 1, flag is the extended bit)
        Private Const hKeyTable As String = "Esc 0:01 F1 0:3B F2 0:3C F3 0:3D F4 0:3E F5 0:3F F6 0:40 F7 0:41 F8 0:42 F9 0:43 F10 0:44 F11 0:57 F12 0:58 PrScr 1:37 ScrLk 0:46 Pause 0:45 " &
            "Tilde 0:29 1 0:02 2 0:03 3 0:04 4 0:05 5 0:06 6 0:07 7 0:08 8 0:09 9 0:0A 0 0:0B Minus 0:0C Plus 0:0D Backspace 0:0E Insert 1:52 Home 1:47 PgUp 1:49 NumLk 1:45 Divide 1:35 Multiply 0:37 Subtract 0:4A " &
            "Tab 0:0F Q 0:10 W 0:11 E 0:12 R 0:13 T 0:14 Y 0:15 U 0:16 I 0:17 O 0:18 P 0:19 OpenBrackets 0:1A CloseBrackets 0:1B Pipe 0:2B Delete 1:53 End 1:4F PgDn 1:51 Numpad7 0:47 Numpad8 0:48 Numpad9 0:49 Add 0:4E " &
            "CapsLk 0:3A A 0:1E S 0:1F D 0:20 F 0:21 G 0:22 H 0:23 J 0:24 K 0:25 L 0:26 Semicolon 0:27 Quotes 0:28 Enter 0:1C Numpad4 0:4B Numpad5 0:4C Numpad6 0:4D " &
            "LShift 0:2A Z 0:2C X 0:2D C 0:2E V 0:2F B 0:30 N 0:31 M 0:32 Comma 0:33 Period 0:34 Question 0:35 RShift 0:36 Up 1:48 Numpad1 0:4F Numpad2 0:50 Numpad3 0:51 NumpadEnter 1:1C " &
            "LCtrl 0:1D LWin 1:5B LAlt 0:38 Space 0:39 RAlt 1:38 RWin 1:5C Menu 1:5D RCtrl 1:1D Left 1:4B Down 1:50 Right 1:4D Numpad0 0:52 Decimal 0:53"

        Public hKbSet As KbSet = NewKbSet()

        Private Function NewKbSet() As KbSet
            Dim MySet As New KbSet, MyKeys() As String = hKeyTable.Split(" "c), MyFlagCode() As String
            Dim i As Integer, n As Integer = MyKeys.Length \ 2

            MySet.SclCnt = n : MySet.VKCnt = n
            ReDim MySet.VK(n), MySet.VK_Text(n), MySet.VK_Display(n), MySet.VK_Attrib(n), MySet.VK_PressCnt(n), MySet.Scl(n - 1)
            For i = 0 To n - 1
                MyFlagCode = MyKeys(2 * i + 1).Split(":"c)
                With MySet.Scl(i)
                    .Index = i + 1
                    .Tag = MyKeys(2 * i)
                    .Flag = Val(MyFlagCode(0))
                    .Code = Val("&H" & MyFlagCode(1))
                    If .Flag = 0 Then MySet.Scm0(.Code) = .Index Else MySet.Scm1(.Code) = .Index
                End With
            Next
            Return MySet
        End Function
#End Region

        ''' <summary>
        ''' The key's name for its tooltip and the log: the symbol for the symbol keys, else the tag.
        ''' </summary>
        Public Function ConvertKeyText(ByVal Tag As String) As String
            Select Case Tag
                Case "Tilde" : Return "~"
                Case "Minus" : Return "-"
                Case "Plus" : Return "+"
                Case "OpenBrackets" : Return "["
                Case "CloseBrackets" : Return "]"
                Case "Pipe" : Return "|"
                Case "Semicolon" : Return ";"
                Case "Quotes" : Return """"
                Case "Comma" : Return ","
                Case "Period" : Return "."
                Case "Question" : Return "?"
                Case Else : Return Tag
            End Select
        End Function

    End Module

End Namespace
