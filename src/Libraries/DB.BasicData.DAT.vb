Imports ToolsFun

Namespace Global.DB.BasicData.DAT
    ''' <summary>基本資料代碼表，傳回 Code, Name 兩欄</summary>
    ''' <remarks>代碼、名稱、where 與 order 以外的參數，資料表無對應欄位，未使用</remarks>
    Public Class BasicDataDT
        ''' <summary>機關</summary>
        Public Shared Function GetDepDT(ByVal parDepCode As String, ByVal parDepName As String, ByVal parUpDepCode As String, ByVal parDepKind As String _
                                        , ByVal parDepLevel As Integer, ByVal parShowAll As Boolean, ByVal parWhereTxt As String, ByVal parOrderTxt As String) As DataTable
            ' Maps basDep's depCode and depName onto the shared Code, Name shape. Only the code,
            ' the name, the extra where text and the order text reach the query.
            Return GetCodeDT("depCode", "depName", "basDep", parDepCode, parDepName, parWhereTxt, parOrderTxt)
        End Function

        ''' <summary>帳務種類</summary>
        Public Shared Function GetAccKindDT(ByVal parAccKind As String, ByVal parAccKindName As String, ByVal parShowAll As Object _
                                            , ByVal parWhereTxt As String, ByVal parOrderTxt As String) As DataTable
            ' This is the same lookup over basAccKind, and parShowAll plays no part in it.
            Return GetCodeDT("accKind", "accKindName", "basAccKind", parAccKind, parAccKindName, parWhereTxt, parOrderTxt)
        End Function

        ''' <summary>
        ''' Each non-empty code or name becomes a parameterised equality filter. parWhereTxt is then
        ''' appended verbatim after them, so it must be empty or begin with its own conjunction such
        ''' as " And ".
        ''' </summary>
        Private Shared Function GetCodeDT(ByVal parCodeCol As String, ByVal parNameCol As String, ByVal parTable As String, ByVal parCode As String _
                                          , ByVal parName As String, ByVal parWhereTxt As String, ByVal parOrderTxt As String) As DataTable
            Dim objParmList As New DbClass.ParameterCollection
            Dim strWhere As String = ""
            MsDbFun.AddWhere(strWhere, objParmList, parCodeCol, parCode)
            MsDbFun.AddWhere(strWhere, objParmList, parNameCol, parName)
            ' WHERE 1=1 lets every added fragment start with " And ". For example, a code of "A1"
            ' alone gives SELECT depCode AS Code, depName AS Name FROM basDep WHERE 1=1 And
            ' depCode=@p0 ORDER BY depCode, and with a name as well it adds And depName=@p1.
            Return MsDbFun.GetDbDT("SELECT " & parCodeCol & " AS Code, " & parNameCol & " AS Name FROM " & parTable & " WHERE 1=1" & strWhere & parWhereTxt _
                                   & " ORDER BY " & IIf(parOrderTxt <> "", parOrderTxt, parCodeCol), objParmList)
        End Function
    End Class
End Namespace
