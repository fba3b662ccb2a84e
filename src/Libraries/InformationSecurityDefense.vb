Namespace Global.InformationSecurityDefense
    Public Class Defense_XSS
        ''' <summary>傳回文字欄位經 HTML 編碼的複本，原 DataTable 不變</summary>
        ''' <param name="parMode">0：所有文字欄位</param>
        Public Shared Function XSSHtmlEncode_DT(ByVal parDT As DataTable, ByVal parMode As Integer) As DataTable
            If parDT Is Nothing Then Return Nothing
            ' Copy duplicates the schema and rows, so encoding the copy leaves the caller's table
            ' and its row states untouched.
            Dim objDT As DataTable = parDT.Copy()
            For Each objDr As DataRow In objDT.Rows
                For Each objCol As DataColumn In objDT.Columns
                    ' Only String columns are changed, and DBNull cells stay null rather than
                    ' becoming text. parMode is never read.
                    If objCol.DataType Is GetType(String) AndAlso Not objDr.IsNull(objCol) Then
                        objDr(objCol) = HttpUtility.HtmlEncode(objDr(objCol))
                    End If
                Next
            Next
            Return objDT
        End Function
    End Class
End Namespace
