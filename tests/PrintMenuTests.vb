Imports Npgsql

'Speaks HTTP to the host that start.sh starts, on vouchers of the signed-in year (Web.config) that it puts in.
Public Class PrintMenuTests
    ''' <summary>
    ''' Every page is requested under this path, and the host must listen on this address and port.
    ''' </summary>
    Private Const BaseUrl As String = "http://127.0.0.1:8090/UI.VelbeZa.Web/"
    Private Const ConnString As String = "Host=127.0.0.1;Port=5432;Database=velbeza;Username=velbeza;Password=velbeza"
    ''' <summary>
    ''' The voucher year used in every query string and in the expected Trl02 rows (115) must equal
    ''' this value.
    ''' </summary>
    Private Const Year As Integer = 115
    Private ReadOnly objClient As New HttpClient()

    ''' <summary>
    ''' Runs once before the first test and deletes before inserting, so reruns start from the same
    ''' rows. Voucher 9002 is never inserted, so it stands for a missing voucher. Voucher 9003 gets
    ''' a header but no detail rows.
    ''' </summary>
    Shared Sub New()
        Exec("DELETE FROM acd WHERE acmYear = @p0 AND acmNo IN (@p1, @p2)", Year, 9001, 9003)
        Exec("DELETE FROM acm WHERE acmYear = @p0 AND acmNo IN (@p1, @p2)", Year, 9001, 9003)
        ' The insert is positional, so it relies on acm's column order: year, number, word number.
        Exec("INSERT INTO acm VALUES (@p0, @p1, @p2), (@p0, @p3, @p4)", Year, 9001, "T9001", 9003, "T9003")
        ' Rows 1 and 3 share payment number 7, so the payment filter in the Trl02 test keeps two
        ' of the three rows.
        AddRow(1, "5101", "文具", 1200, True, 7, "甲商行")
        AddRow(2, "5102", "郵資", 300, False, 8, "郵局")
        AddRow(3, "5103", "車資", 450, False, 7, "甲商行")
    End Sub

    Private Shared Sub AddRow(intSeq As Integer, strSubject As String, strSummary As String, intAmount As Integer, blnPettyCash As Boolean, intPayNo As Integer, strPayee As String)
        ' @p0 appears twice because the payment year is the voucher year. The values follow acd's
        ' column order, since no column list is given.
        Exec("INSERT INTO acd VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p0, @p7, @p8)", Year, 9001, intSeq, strSubject, strSummary, intAmount, blnPettyCash, intPayNo, strPayee)
    End Sub

    Private Shared Sub Exec(strSQL As String, ParamArray arrValues() As Object)
        Using objConn As New NpgsqlConnection(ConnString), objCmd As New NpgsqlCommand(strSQL, objConn)
            For i As Integer = 0 To arrValues.Length - 1
                ' Names p0, p1 and so on match the placeholders by position in arrValues.
                objCmd.Parameters.AddWithValue("p" & i, arrValues(i))
            Next
            objConn.Open()
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Send(strPage As String, Optional objForm As Dictionary(Of String, String) = Nothing) As String
        Dim objResponse As HttpResponseMessage
        If objForm Is Nothing Then
            ' .Result blocks until the reply arrives, because the test methods are synchronous.
            objResponse = objClient.GetAsync(BaseUrl & strPage).Result
        Else
            objResponse = objClient.PostAsync(BaseUrl & strPage, New FormUrlEncodedContent(objForm)).Result
        End If
        ' A status other than 200 fails the test before the body is read.
        Assert.Equal(Net.HttpStatusCode.OK, objResponse.StatusCode)
        ' The body is decoded as UTF-8 whatever charset the reply names, so the Chinese text can
        ' be compared.
        Return Text.Encoding.UTF8.GetString(objResponse.Content.ReadAsByteArrayAsync().Result)
    End Function

    '報表的資料列 (第一格為序號), 各格以 | 相接
    Private Shared Function DataRows(strHtml As String) As String()
        ' Only rows whose first cell is a number are kept, so heading and title rows drop out. A
        ' self-closing <td/> matches without group 1 and yields an empty cell. That is how row 2
        ' ends as 2|5102|郵資|300| with a trailing bar.
        Return (From objRow As Match In Regex.Matches(strHtml, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
                Let strRow = String.Join("|", From objCell As Match In Regex.Matches(objRow.Groups(1).Value, "<td[^>]*>(.*?)</td>|<td[^>]*/>", RegexOptions.Singleline) Select objCell.Groups(1).Value.Trim())
                Where Regex.IsMatch(strRow, "^\d+\|") Select strRow).ToArray()
    End Function

    <Fact>
    Public Sub MenuListsBothReportsOfAVoucherAndTheMessageForNone()
        Dim strHtml As String = Send("FrmPrintMenu.aspx?acmno=9001&acmWordNum=T9001&PageDataQty=2")
        Assert.Contains("value=""Trl01.xls""", strHtml)
        Assert.Contains("value=""Trl02.xls""", strHtml)
        Assert.DoesNotContain("無報表可列印", strHtml)
        ' Voucher 9002 has no acm row, so EXISTS is false and the menu is empty.
        strHtml = Send("FrmPrintMenu.aspx?acmno=9002&acmWordNum=T9002&PageDataQty=2")
        Assert.Contains("無報表可列印", strHtml)
        Assert.DoesNotContain("type=""radio""", strHtml)
    End Sub

    <Fact>
    Public Sub PrintSetsTheFrameToTheChosenReport()
        Dim strPage As String = "FrmPrintMenu.aspx?acmno=9001&acmWordNum=T9001&PageDataQty=2"
        Dim objForm As New Dictionary(Of String, String) From {{"RBRptList", "Trl01.xls"}, {"BtnPrint", "列印"}}
        ' Copies the hidden ASP.NET fields whose names begin with __ from the GET reply, so the
        ' postback is taken as a click on BtnPrint. The pattern expects name, id and value in that
        ' order.
        For Each objField As Match In Regex.Matches(Send(strPage), "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            objForm(objField.Groups(1).Value) = objField.Groups(2).Value
        Next
        ' The trailing & leaves the remaining query parameters unchecked.
        Assert.Contains("src=""../UI.VelbeZa.Web/FrmRptTrl01.aspx?acmYear=115&acmNo=9001&acmno1=0&acppayyear=0&acppayno=0&", Send(strPage, objForm))
    End Sub

    <Fact>
    Public Sub Trl01ShowsEveryRowPageAfterPageWithThePettyCashText()
        Dim strHtml As String = Send("FrmRptTrl01.aspx?acmYear=115&acmNo=9001&acppayyear=0&acppayno=0&PageDataQty=2&rptflag=Trl01.xls")
        ' With PageDataQty 2, GroupNo is 1, 1, 2, so a new page with the continued title falls
        ' between 郵資 and 車資. Line feeds are removed because "." does not match them without
        ' Singleline.
        Assert.Equal({"1|5101|文具|1200|零用金支付", "2|5102|郵資|300|", "3|5103|車資|450|"}, DataRows(strHtml))
        Assert.Matches("郵資.*轉帳傳票明細表\(續\).*車資", strHtml.Replace(vbLf, ""))
    End Sub

    <Fact>
    Public Sub Trl02ShowsTheVoucherRowsOrOnlyThoseOfThePayment()
        ' PageDataQty 0 puts every row in group 1, so no continued title may appear.
        Dim strHtml As String = Send("FrmRptTrl02.aspx?acmYear=115&acmNo=9001&acppayyear=0&acppayno=0&PageDataQty=0&rptflag=Trl02.xls")
        Assert.Equal({"1|115|7|甲商行|1200", "2|115|8|郵局|300", "3|115|7|甲商行|450"}, DataRows(strHtml))
        Assert.DoesNotContain("(續)", strHtml)
        strHtml = Send("FrmRptTrl02.aspx?acmYear=115&acmNo=9001&acppayyear=0&acppayno=0&PageDataQty=2&rptflag=Trl02.xls")
        Assert.Equal({"1|115|7|甲商行|1200", "2|115|8|郵局|300", "3|115|7|甲商行|450"}, DataRows(strHtml))
        ' Payment 115/7 keeps only sequence numbers 1 and 3.
        strHtml = Send("FrmRptTrl02.aspx?acmYear=115&acmNo=9001&acppayyear=115&acppayno=7&PageDataQty=0&rptflag=Trl02.xls")
        Assert.Equal({"1|115|7|甲商行|1200", "3|115|7|甲商行|450"}, DataRows(strHtml))
    End Sub

    <Fact>
    Public Sub ReportOfAVoucherWithoutRowsShowsTheEmptyForm()
        ' Voucher 9003 exists but has no detail rows, so the empty table still has its columns and
        ' the form's headings show without data rows.
        Dim strHtml As String = Send("FrmRptTrl01.aspx?acmYear=115&acmNo=9003&acppayyear=0&acppayno=0&PageDataQty=2&rptflag=Trl01.xls")
        Assert.Contains("零用金支付", strHtml)
        Assert.Empty(DataRows(strHtml))
    End Sub
End Class
