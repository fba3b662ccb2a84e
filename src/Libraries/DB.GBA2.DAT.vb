Imports ToolsFun

Namespace Global.DB.GBA2.DAT
    ''' <summary>
    ''' Reads payment rows from actPayVisa and actPayVisa1 as a single table and tags each row with
    ''' a colon-joined actKeys string.
    ''' </summary>
    Public Class GBAFun
        ''' <summary>作業狀態</summary>
        Public Enum enumWorkStatus
            ''' <summary>依條件查詢全部支付資料</summary>
            wsAll
            ''' <summary>某轉正號(批次)的支付資料</summary>
            wsTran
        End Enum

        ''' <summary>actPayVisa、actPayVisa1 共用的選取欄位，{0} 為資料表，{1} 為一期支出欄位</summary>
        Private Const SelectTxt As String = _
            "SELECT V.acmYear, V.acpGroupNo, V.acmWordNum, K.accKindName, D.depName AS orgName, V.trnEntryNo" _
            & ", P.workPlanName AS WorkPlanName, P.subPlanName AS SubPlanName, O.oulOutlayName, V.acvMoney, V.acvMemo" _
            & ", V.acmNo, V.acmNo1, V.acmNo2, V.acvNo, V.acvNo1, V.acvNo2, V.acpPayYear, V.acpPayNo, V.acvSubNo, {1}" _
            & ", V.acvOutlayCode, V.acvPlanCode, V.acvOutlayYear, V.acvWTranID, V.acvWTranBNo" _
            & ", CASE WHEN V.acmNo > 0 THEN 1 ELSE 0 END AS SelectFlag, V.acvWExchNo, V.accKind, V.workDep, V.bgtDep" _
            & " FROM {0} V LEFT JOIN basAccKind K ON K.accKind=V.accKind LEFT JOIN basDep D ON D.depCode=V.bgtDep" _
            & " LEFT JOIN bcdPlan P ON P.codCodeVer=V.acvOutlayYear AND P.subPlanCode=V.acvPlanCode" _
            & " LEFT JOIN bcdOutlay O ON O.codCodeVer=V.acvOutlayYear AND O.subPlanCode=V.acvPlanCode AND O.oulOutlayCode=V.acvOutlayCode"

        ''' <summary>組成 actKeys 的欄位</summary>
        Private Shared ReadOnly KeyCols() As String = {"acmYear", "acmNo", "acvNo", "acmNo1", "acvNo1", "acmNo2", "acvNo2", "acpPayYear", "acpPayNo", "acvSubNo", "acpPayNo1", "acvSubNo1"}

        ''' <summary>
        ''' 支付資料(actPayVisa、actPayVisa1)，欄位與 actKeys 主鍵字串
        ''' </summary>
        ''' <remarks>傳 Nothing、0 或空白的條件不篩選；wsTran 只取轉正號 parAcvWTranBNo 的資料；parWhereTxt 直接附加</remarks>
        Public Shared Function GetActDataForGBADT(ByVal parAcmYear As Integer, ByVal parAcvWTranBNo As String, ByVal parWorkStatus As enumWorkStatus _
                                                  , ByVal parAccKind As String, ByVal parWorkDep As String, ByVal parBgtDep As String _
                                                  , ByVal parAcmWordNum As String, ByVal parAcpGroupNo As String, ByVal parPlanNo As Integer _
                                                  , ByVal parPlanCode As String, ByVal parOutlayCode As String, ByVal parWhereTxt As String _
                                                  , ByVal parOrderTxt As String) As DataTable
            Dim objParmList As New DbClass.ParameterCollection
            Dim strWhere As String = ""
            ' A year of 0 adds no year filter, because AddWhere treats 0 as unset.
            MsDbFun.AddWhere(strWhere, objParmList, "acmYear", parAcmYear)
            ' Unlike the AddWhere filters, this one is added whatever the batch number holds, so
            ' an empty or Nothing value is still compared rather than skipped.
            If parWorkStatus = enumWorkStatus.wsTran Then
                strWhere &= " And acvWTranBNo=@tranBNo"
                objParmList.Add(New SqlClient.SqlParameter("@tranBNo", parAcvWTranBNo))
            End If
            MsDbFun.AddWhere(strWhere, objParmList, "accKind", parAccKind)
            MsDbFun.AddWhere(strWhere, objParmList, "workDep", parWorkDep)
            MsDbFun.AddWhere(strWhere, objParmList, "bgtDep", parBgtDep)
            MsDbFun.AddWhere(strWhere, objParmList, "acmWordNum", parAcmWordNum)
            MsDbFun.AddWhere(strWhere, objParmList, "acpGroupNo", parAcpGroupNo)
            ' parPlanNo filters acvOutlayYear, which is the code version that the plan and outlay
            ' joins use.
            MsDbFun.AddWhere(strWhere, objParmList, "acvOutlayYear", parPlanNo)
            MsDbFun.AddWhere(strWhere, objParmList, "acvPlanCode", parPlanCode)
            MsDbFun.AddWhere(strWhere, objParmList, "acvOutlayCode", parOutlayCode)

            ' The filters sit on the outer query over the union, so plain names such as acmYear
            ' apply to both halves. actPayVisa supplies NULLs for the three columns that only
            ' actPayVisa1 has, which keeps the UNION ALL column lists aligned.
            Dim objDT As DataTable = MsDbFun.GetDbDT("SELECT * FROM (" _
                & String.Format(SelectTxt, "actPayVisa", "NULL AS acpPayNo1, NULL AS acvSubNo1, NULL AS acvWExchNo1") & " UNION ALL " _
                & String.Format(SelectTxt, "actPayVisa1", "V.acpPayNo1, V.acvSubNo1, V.acvWExchNo1") & ") T WHERE 1=1" & strWhere & parWhereTxt _
                & " ORDER BY " & IIf(parOrderTxt <> "", parOrderTxt, "acmYear, acmNo, acvNo, acpPayNo, acvSubNo, acpPayNo1, acvSubNo1"), objParmList)

            ' actKeys is added after Fill, so its values are computed in .NET rather than in SQL.
            objDT.Columns.Add("actKeys", GetType(String))
            For Each objDr As DataRow In objDT.Rows
                ' Each KeyCols value goes through & "" (a NULL becomes empty text) and then Val
                ' (empty text becomes 0), in KeyCols order. An actPayVisa1 row with acmYear 113,
                ' acmNo 7, acpPayNo 4, acpPayNo1 1 and every other key NULL gives
                ' 113:7:0:0:0:0:0:0:4:0:1:0.
                objDr("actKeys") = String.Join(":", Array.ConvertAll(KeyCols, Function(strCol) CStr(Val(objDr(strCol) & ""))))
            Next
            ' Marks the filled-in actKeys values as unchanged, so the returned table reports no
            ' pending modifications.
            objDT.AcceptChanges()
            Return objDT
        End Function
    End Class
End Namespace
