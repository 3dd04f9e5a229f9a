Imports Npgsql

Namespace Global.DB.VelbeZa.DAT

    Public Class ReportMenu

        '傳票 (intYear, intAcmNo) 可列印的轉帳報表; 傳票不存在時無資料
        Public Shared Function GetReportMenuTrl(ByVal intYear As Integer, ByVal intAcmNo As Integer) As DataTable
            ' The EXISTS test does not refer to rptMenu. An existing voucher therefore lists every
            ' rptMenu row in rptSort order. The quoted aliases keep the mixed-case names, which
            ' PostgreSQL would otherwise fold to lower case.
            Return DBConn.GetDataTable(
                "SELECT rptTitleName AS ""rptTitleName"", rptFileName AS ""rptFileName"" FROM rptMenu " &
                "WHERE EXISTS (SELECT 1 FROM acm WHERE acmYear = @year AND acmNo = @acmNo) ORDER BY rptSort",
                New NpgsqlParameter("year", intYear), New NpgsqlParameter("acmNo", intAcmNo))
        End Function

    End Class

End Namespace
