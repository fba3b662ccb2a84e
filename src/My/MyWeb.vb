#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' 用來定義MyWeb命名空間之屬性與方法的模組。
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWeb
    End Module
End Namespace

#End If
