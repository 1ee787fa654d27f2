Imports IL.Library

'The key library is shared by every form, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class hKBTestTests

    'The program's form, created and shown as the start shows it, and closed after the test.
    Private Sub WithForm(ByVal Test As Action(Of hKBTest))
        Dim MyForm As New hKBTest
        MyForm.Show()
        Try
            Test(MyForm)
        Finally
            MyForm.Close()
        End Try
    End Sub

    Private Function Find(ByVal MyForm As Form, ByVal Name As String) As Control
        Return MyForm.Controls.Find(Name, True)(0)
    End Function

    'The text of the ToolTip that handles the control's MouseEnter (Mono's event key).
    Private Function GetToolTipText(ByVal MyControl As Control) As String
        Dim MyEvents As ComponentModel.EventHandlerList = GetType(ComponentModel.Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MyControl)
        Dim MyKey As Object = GetType(Control).GetField("MouseEnterEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(MyEvents(MyKey).Target, ToolTip).GetToolTip(MyControl)
    End Function

    <Fact>
    Public Sub Load_MapsAll104Keys()
        WithForm(Sub(MyForm)
                     With Keyboard.hKbSet
                         Assert.Equal(104, .VKCnt)
                         For i As Integer = 1 To .VKCnt
                             Assert.Equal("lbk_" & .Scl(i - 1).Tag, .VK(i).Name)
                         Next
                         Assert.Equal(47, .VK_Attrib.Count(Function(a) a = "NORMAL"))
                         Assert.Equal("NORMAL", .VK_Attrib(.Scm0(&H29)))
                         Assert.Equal("FUNCTION", .VK_Attrib(.Scm1(&H1C)))
                         Assert.Equal("Decimal (0:53)", GetToolTipText(Find(MyForm, "lbk_Decimal")))
                     End With
                 End Sub)
    End Sub

End Class
