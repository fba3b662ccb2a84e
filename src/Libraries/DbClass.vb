Imports System.Data.Common

Namespace Global.DbClass
    ''' <summary>SQL 參數清單，由 MsDbFun 依名稱與值交給連線字串所指的提供者</summary>
    Public Class ParameterCollection
        Inherits List(Of DbParameter)
    End Class
End Namespace
