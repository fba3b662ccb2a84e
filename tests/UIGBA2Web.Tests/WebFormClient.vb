Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>A browser of the running site: keeps the ASP.NET session cookie and posts a page's form back as a browser does.</summary>
Public Class WebFormClient
    Private ReadOnly objClient As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Private strUrl As String
    Public Html As String

    Public Function Open(ByVal parPage As String) As WebFormClient
        strUrl = "http://127.0.0.1:8080/" & parPage
        Html = Read(objClient.GetAsync(strUrl).Result)
        Return Me
    End Function

    ''' <summary>Clicks a submit button: the form's fields (checked boxes, selected options, inputs not disabled), changed by parFields</summary>
    Public Function Click(ByVal parButton As String, Optional ByVal parFields As Dictionary(Of String, String) = Nothing _
                          , Optional ByVal parFileName As String = Nothing, Optional ByVal parFileText As String = Nothing) As WebFormClient
        Dim objFields As New Dictionary(Of String, String) From {{parButton, "x"}}
        For Each objM As Match In Regex.Matches(Html, "<input([^>]*)>")
            Dim strType As String = If(Attr(objM.Value, "type"), "text")
            If Attr(objM.Value, "name") Is Nothing OrElse objM.Value.Contains("disabled") OrElse {"submit", "button", "file"}.Contains(strType) _
                OrElse (strType = "checkbox" AndAlso Not objM.Value.Contains("checked")) Then Continue For
            objFields(Attr(objM.Value, "name")) = If(Attr(objM.Value, "value"), If(strType = "checkbox", "on", ""))
        Next
        For Each objM As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            objFields(objM.Groups(1).Value) = If(Attr(objM.Value, "selected=""selected"" value"), Options(objM.Groups(1).Value).FirstOrDefault)
        Next
        If parFields IsNot Nothing Then
            For Each objKv In parFields : objFields(objKv.Key) = objKv.Value : Next
        End If
        Dim objContent As New MultipartFormDataContent
        For Each objKv In objFields
            If objKv.Value IsNot Nothing Then objContent.Add(New StringContent(objKv.Value), """" & objKv.Key & """")
        Next
        If parFileName IsNot Nothing Then objContent.Add(New StringContent(parFileText), """FileUpload1""", """" & parFileName & """")
        Html = Read(objClient.PostAsync(strUrl, objContent).Result)
        Return Me
    End Function

    ''' <summary>The values of a dropdown's options</summary>
    Public Function Options(ByVal parName As String) As List(Of String)
        Dim strSelect As String = Regex.Match(Html, "<select name=""" & parName & """.*?</select>", RegexOptions.Singleline).Value
        Return (From objM As Match In Regex.Matches(strSelect, "<option[^>]*>") Select Attr(objM.Value, "value")).ToList
    End Function

    ''' <summary>A grid's rows: each LBdg label's text by its name (less LBdg), and the CBdgSelect box's tag with its tooltip</summary>
    Public Function Rows(ByVal parGrid As String) As List(Of Dictionary(Of String, String))
        Dim strTable As String = Regex.Match(Html, "<table[^>]*id=""" & parGrid & """.*?</table>", RegexOptions.Singleline).Value
        Dim objRows As New List(Of Dictionary(Of String, String))
        For Each objTr As Match In Regex.Matches(strTable, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline)
            Dim objRow = Regex.Matches(objTr.Value, "_LBdg(\w+?)_\d+"">([^<]*)<").Cast(Of Match).ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
            objRow("CBdgSelect") = Regex.Match(objTr.Value, "(<span[^>]*>)?<input[^>]*CBdgSelect[^>]*>").Value
            If objRow.Count > 1 Then objRows.Add(objRow)
        Next
        Return objRows
    End Function

    ''' <summary>The acpPayNo of each row of a grid</summary>
    Public Function PayNos(ByVal parGrid As String) As String()
        Return Rows(parGrid).Select(Function(r) r("AcpPayNo")).OrderBy(Function(s) s).ToArray
    End Function

    ''' <summary>Fields that check the boxes of the rows of a grid with these acpPayNo</summary>
    Public Function Checked(ByVal parGrid As String, ByVal ParamArray parPayNos() As String) As Dictionary(Of String, String)
        Return Rows(parGrid).Where(Function(r) parPayNos.Contains(r("AcpPayNo"))).ToDictionary(Function(r) Attr(r("CBdgSelect"), "name"), Function(r) "on")
    End Function

    Public Shared Function Attr(ByVal parTag As String, ByVal parName As String) As String
        Dim objM As Match = Regex.Match(parTag, "\b" & parName & "=""([^""]*)""")
        Return If(objM.Success, WebUtility.HtmlDecode(objM.Groups(1).Value), Nothing)
    End Function

    Private Shared Function Read(ByVal parResponse As HttpResponseMessage) As String
        Dim strHtml As String = parResponse.Content.ReadAsStringAsync().Result
        Assert.True(parResponse.IsSuccessStatusCode, strHtml)
        Return strHtml
    End Function
End Class

''' <summary>The tests' own rows in the site's database</summary>
Public Module TestData
    Public ReadOnly Year As Integer = Today.Year - 1911

    ''' <summary>Runs SQL with @y as the current year and @w as a word number, after the code rows that the tests' payment rows name</summary>
    Public Sub Exec(ByVal parSql As String, Optional ByVal parWordNum As String = "")
        Using objCn As New NpgsqlConnection("Host=127.0.0.1;Database=gba2;Username=gba2;Password=gba2")
            objCn.Open()
            Using objCmd As New NpgsqlCommand("INSERT INTO basDep VALUES ('TD1', 'Test dep') ON CONFLICT DO NOTHING;" _
                & " INSERT INTO basAccKind VALUES ('TK', 'Test kind') ON CONFLICT DO NOTHING;" _
                & " INSERT INTO bcdPlan VALUES (@y, 'TP1', 'Work', 'Sub', NULL, NULL) ON CONFLICT DO NOTHING;" _
                & " INSERT INTO bcdOutlay VALUES (@y, 'TP1', 'TO1', 'Outlay') ON CONFLICT DO NOTHING; " & parSql, objCn)
                objCmd.Parameters.AddWithValue("y", Year)
                objCmd.Parameters.AddWithValue("w", parWordNum)
                objCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Replaces the payment rows of a word number: each of parRows is "(acpPayNo, acmNo, acpGroupNo, acvWTranBNo, acvWTranID)"</summary>
    Public Sub AddPayRows(ByVal parWordNum As String, ByVal ParamArray parRows() As String)
        Exec("DELETE FROM actPayVisa WHERE acmWordNum=@w; DELETE FROM actPayVisa1 WHERE acmWordNum=@w;" _
             & " INSERT INTO actPayVisa (acpPayNo, acmNo, acpGroupNo, acvWTranBNo, acvWTranID, acmYear, acmWordNum, accKind, workDep, bgtDep," _
             & " acvOutlayYear, acvPlanCode, acvOutlayCode, acvMoney) SELECT *, @y, @w, 'TK', 'TD1', 'TD1', @y, 'TP1', 'TO1', 1234.5" _
             & " FROM (VALUES " & String.Join(", ", parRows) & ") AS R", parWordNum)
    End Sub
End Module
