''' <summary>
''' New sessions set Default_Year to the current year minus 1911, so 2024 gives 113.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        '預設會計年度為今年(民國年)
        Session("Default_Year") = Today.Year - 1911
    End Sub

End Class
