Namespace Global.MyWebTools
    ''' <summary>依 ID 存取容器內控制項的值</summary>
    Public Class ObjCtrlTool
        Public Shared Function FindCtrl(ByVal parContainer As Control, ByVal parID As String) As Control
            ' FindControl looks only within parContainer's naming scope and returns Nothing when
            ' no control has the ID.
            Return parContainer.FindControl(parID)
        End Function

        ''' <summary>取值：CheckBox 為是否勾選，其餘為文字</summary>
        Public Shared Function GetCtrlVal(ByVal parContainer As Control, ByVal parID As String) As String
            Dim objCtrl As Control = FindCtrl(parContainer, parID)
            ' CheckBox is tested first, so it yields "True" or "False" rather than its caption.
            If TypeOf objCtrl Is CheckBox Then Return CType(objCtrl, CheckBox).Checked.ToString
            If TypeOf objCtrl Is ITextControl Then Return CType(objCtrl, ITextControl).Text
            ' Nothing is returned for a missing control or for a control of neither kind.
            Return Nothing
        End Function

        Public Shared Sub SetCtrlVal(ByVal parContainer As Control, ByVal parID As String, ByVal parValue As Object)
            Dim objCtrl As Control = FindCtrl(parContainer, parID)
            If TypeOf objCtrl Is CheckBox Then
                ' CBool accepts Boolean text such as "True" and numbers, and it throws on other
                ' text.
                CType(objCtrl, CheckBox).Checked = CBool(parValue)
            ElseIf TypeOf objCtrl Is ITextControl Then
                ' & "" turns Nothing into empty text. Missing IDs and controls of other kinds are
                ' left alone without error.
                CType(objCtrl, ITextControl).Text = parValue & ""
            End If
        End Sub
    End Class
End Namespace
