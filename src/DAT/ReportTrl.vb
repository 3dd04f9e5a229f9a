Imports Npgsql

Namespace Global.DB.VelbeZa.DAT

    Public Class ReportTrl

        Public Shared Function GetReportTrl01DT(ByVal intAcmYear As Integer, ByVal intAcmNo As Integer, ByVal intAcpPayYear As Integer, ByVal intAcpPayNo As Integer, ByVal intPageDataQty As Integer) As DataTable
            ' The petty-cash flag comes back as the text '1' or '0' rather than a boolean.
            ' GetTrlDT wraps these columns with 序號 in front and GroupNo at the end.
            Return GetTrlDT("acdSubject AS ""科目"", acdSummary AS ""摘要"", acdAmount AS ""金額"", " &
                            "CASE WHEN acdPettyCash THEN '1' ELSE '0' END AS ""零用金支付""",
                            intAcmYear, intAcmNo, intAcpPayYear, intAcpPayNo, intPageDataQty)
        End Function

        Public Shared Function GetReportTrl02DT(ByVal intAcmYear As Integer, ByVal intAcmNo As Integer, ByVal intAcpPayYear As Integer, ByVal intAcpPayNo As Integer, ByVal intPageDataQty As Integer) As DataTable
            ' Gives the payment year, payment number and payee of each detail row, in the same row
            ' order and paging as Trl01.
            Return GetTrlDT("acpPayYear AS ""付款年度"", acpPayNo AS ""付款號"", acpPayee AS ""受款人"", acdAmount AS ""金額""",
                            intAcmYear, intAcmNo, intAcpPayYear, intAcpPayNo, intPageDataQty)
        End Function

        '傳票明細; intAcpPayNo 不為 0 時只取該筆付款; GroupNo 為每 intPageDataQty 筆一頁的頁次 (0: 全部第 1 頁)
        Private Shared Function GetTrlDT(ByVal strColumns As String, ByVal intAcmYear As Integer, ByVal intAcmNo As Integer, ByVal intAcpPayYear As Integer, ByVal intAcpPayNo As Integer, ByVal intPageDataQty As Integer) As DataTable
            ' ROW_NUMBER counts rows after the WHERE filter, so pages are cut from the kept rows
            ' only. Integer division gives the page: with @qty 2, rows 1, 2 and 3 give 0/2+1=1,
            ' 1/2+1=1 and 2/2+1=2. When @acpPayNo is 0, @acpPayYear is not looked at. strColumns
            ' is pasted into the SQL text, and only the two fixed lists above pass through it.
            Return DBConn.GetDataTable(
                "SELECT acdSeq AS ""序號"", " & strColumns & ", " &
                "CASE WHEN @qty > 0 THEN (ROW_NUMBER() OVER (ORDER BY acdSeq) - 1) / @qty + 1 ELSE 1 END AS ""GroupNo"" " &
                "FROM acd WHERE acmYear = @acmYear AND acmNo = @acmNo " &
                "AND (@acpPayNo = 0 OR (acpPayYear = @acpPayYear AND acpPayNo = @acpPayNo)) ORDER BY acdSeq",
                New NpgsqlParameter("acmYear", intAcmYear), New NpgsqlParameter("acmNo", intAcmNo),
                New NpgsqlParameter("acpPayYear", intAcpPayYear), New NpgsqlParameter("acpPayNo", intAcpPayNo),
                New NpgsqlParameter("qty", intPageDataQty))
        End Function

    End Class

End Namespace
