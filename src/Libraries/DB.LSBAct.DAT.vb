Imports ToolsFun

Namespace Global.DB.LSBAct.DAT
    ''' <summary>施政計畫與預算科項代碼</summary>
    ''' <remarks>機關、工作計畫、層級與顯示方式的參數，資料表無對應欄位，未使用</remarks>
    Public Class BaseCodeDT
        ''' <summary>某年度(代碼版本)於 parDateTxt 有效的計畫，Code 為「codCodeVer:分支計畫代碼」</summary>
        Public Shared Function GetDepPlanDT(ByVal parDepCode As String, ByVal parCodeVer As Integer, ByVal parWorkPlanCode As String, ByVal parSubPlanCode As String _
                                            , ByVal parDateTxt As String, ByVal parLevel As Integer, ByVal parSplitTxt As String, ByVal parShowAll As Boolean _
                                            , ByVal parNameKind As Integer, ByVal parWhereTxt As String, ByVal parOrderTxt As String _
                                            , ByVal parShowStop As Boolean, ByVal parShowEmpty As Boolean) As DataTable
            Dim objParmList As New DbClass.ParameterCollection
            Dim strWhere As String = ""
            ' @split goes into the list before any filter. AddWhere numbers parameters by the list
            ' count, so the first filter here becomes @p1 rather than @p0.
            objParmList.Add(New SqlClient.SqlParameter("@split", parSplitTxt))
            ' A code version of 0 adds no version filter.
            MsDbFun.AddWhere(strWhere, objParmList, "codCodeVer", parCodeVer)
            MsDbFun.AddWhere(strWhere, objParmList, "subPlanCode", parSubPlanCode)
            ' Code joins the version and the sub-plan code with parSplitTxt, so 113 and TP1 with
            ' ":" give 113:TP1. Name is the work-plan name and the sub-plan name separated by a
            ' space.
            Return MsDbFun.GetDbDT("SELECT CAST(codCodeVer AS varchar(10)) + @split + subPlanCode AS Code, workPlanName + ' ' + subPlanName AS Name" _
                                   & " FROM bcdPlan B WHERE 1=1" & strWhere & DateWhere(objParmList, parDateTxt) & parWhereTxt _
                                   & " ORDER BY " & IIf(parOrderTxt <> "", parOrderTxt, "codCodeVer, subPlanCode"), objParmList)
        End Function

        ''' <summary>計畫下的預算科項，parSelectTxt 為選取欄位(A 為科項表)</summary>
        Public Shared Function GetDepPlanOutlayDT(ByVal parSelectTxt As String, ByVal parCodeVer As Integer, ByVal parWorkPlanCode As String, ByVal parSubPlanCode As String _
                                                  , ByVal parOutlayCode As String, ByVal parDateTxt As String, ByVal parDepCode As String, ByVal parSplitTxt As String _
                                                  , ByVal parShowAll As Boolean, ByVal parWhereTxt As String, ByVal parOrderTxt As String, ByVal parLevel As Object) As DataTable
            Dim objParmList As New DbClass.ParameterCollection
            Dim strWhere As String = ""
            ' Filters carry the A. prefix because both joined tables have codCodeVer and
            ' subPlanCode.
            MsDbFun.AddWhere(strWhere, objParmList, "A.codCodeVer", parCodeVer)
            MsDbFun.AddWhere(strWhere, objParmList, "A.subPlanCode", parSubPlanCode)
            MsDbFun.AddWhere(strWhere, objParmList, "A.oulOutlayCode", parOutlayCode)
            ' parSelectTxt is placed verbatim and must use the A and B aliases. With an empty
            ' parOrderTxt no ORDER BY is added at all, so row order is left to the database.
            Return MsDbFun.GetDbDT("SELECT " & parSelectTxt & " FROM bcdOutlay A JOIN bcdPlan B ON B.codCodeVer=A.codCodeVer AND B.subPlanCode=A.subPlanCode" _
                                   & " WHERE 1=1" & strWhere & DateWhere(objParmList, parDateTxt) & parWhereTxt _
                                   & IIf(parOrderTxt <> "", " ORDER BY " & parOrderTxt, ""), objParmList)
        End Function

        ''' <summary>計畫(B)於該日有效</summary>
        Private Shared Function DateWhere(ByVal parParmList As DbClass.ParameterCollection, ByVal parDateTxt As String) As String
            ' An empty date adds neither a condition nor a @date parameter.
            If parDateTxt = "" Then Return ""
            ' CDate parses with the current culture and throws on text it cannot read as a date.
            parParmList.Add(New SqlClient.SqlParameter("@date", CDate(parDateTxt)))
            ' A NULL begDate or endDate leaves that side open, so a plan with both NULL counts as
            ' valid on any date.
            Return " And (B.begDate Is Null Or B.begDate<=@date) And (B.endDate Is Null Or B.endDate>=@date)"
        End Function
    End Class
End Namespace
