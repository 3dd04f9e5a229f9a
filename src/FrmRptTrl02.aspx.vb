Imports DB.VelbeZa.DAT

Public Class FrmRptTrl02
    Inherits System.Web.UI.Page
    Private strRptFlag As String
    Private intAcmYear As Integer
    Private intAcmNoPrv As Integer
    Private intAcmNo1 As Integer = 0
    Private intAcmNo2 As Integer = 0
    Private intAcpPayYear As Integer
    Private intAcpPayNo As Integer
    Private intAcpPayNo1 As Integer = 0
    Private strAcmWordNum As String
    Private strAcmKidNum As String
    Private strBgtDepCode As String
    Private strWorkDepCode As String
    Private strDefUserNo As String
    Private strDirectPrintFlag As String
    Private strVisaStage As String
    Private strPrintAddVisaFlag As String = "0"
    Private intAcmNo As Integer = 0
    Private intPageDataQty As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strBgtDepCode = Session("Default_UnitNo")
        strDefUserNo = Session("Default_UserNo")

        strRptFlag = Request.QueryString("rptflag") & ""
        ' A missing key converts to 0, while non-numeric text throws an InvalidCastException,
        ' unlike the Val-parsed fields. Key case does not matter in QueryString lookup.
        intAcmYear = Request.QueryString("acmYear")
        intAcmNoPrv = Request.QueryString("AcmNoPrv")
        intAcmNo = Request.QueryString("AcmNo")
        intAcmNo1 = Val(Request.QueryString("acmno1") & "")
        intAcpPayYear = Request.QueryString("AcpPayYear")
        intAcpPayNo = Request.QueryString("AcpPayNo")
        intAcpPayNo1 = Request.QueryString("AcpPayNo1")
        strAcmKidNum = Request.QueryString("acmkidNum") & ""
        strAcmWordNum = Request.QueryString("acmWordNum") & ""
        intPageDataQty = Val(Request.QueryString("PageDataQty") & "")

        ' With no pay year given, the record year is used for the pay lookup as well.
        If intAcpPayYear = 0 Then
            intAcpPayYear = intAcmYear
        End If
        Dim dtTrl02 As DataTable

        ' Unlike FrmRptTrl01, the rows go to the report without any column values being rewritten.
        dtTrl02 = DB.VelbeZa.DAT.ReportTrl.GetReportTrl02DT(intAcmYear, intAcmNo, intAcpPayYear, intAcpPayNo, intPageDataQty)

        ' The template name is fixed regardless of the rptflag received.
        strRptFlag = "Trl02.xls"
        '----------------------------------------------------
        '增加轉帳 傳票明細
        Dim myDataSet As New DataSet
        Dim tblReportTrl02 As DataTable
        ' The copy is taken before the deletions, so it still holds every row. Renaming it avoids
        ' a duplicate table name when both tables are added to the DataSet.
        tblReportTrl02 = dtTrl02.Copy()
        tblReportTrl02.TableName = "Table2"
        With dtTrl02
            .DefaultView.RowFilter = "GroupNo >1 " ' 轉帳
            If .DefaultView.Count > 0 Then
                ' Runs backwards because each deletion removes the row from the filtered view and
                ' renumbers the rows after it. This table ends up with only GroupNo 1 and below.
                For i As Integer = .DefaultView.Count - 1 To 0 Step -1
                    .DefaultView(i).Delete()
                Next
            End If
            ' Removes the deleted rows for good, so ShowExcel sees only the remaining ones.
            .AcceptChanges()
        End With
        With tblReportTrl02
            ' The second table drops GroupNo 1 and keeps the rest, so the two tables split the
            ' rows between them.
            .DefaultView.RowFilter = "GroupNo=1 " ' 轉帳
            If .DefaultView.Count > 0 Then
                For i As Integer = .DefaultView.Count - 1 To 0 Step -1
                    .DefaultView(i).Delete()
                Next
            End If
            tblReportTrl02.AcceptChanges()
        End With
        myDataSet.Tables.Add(dtTrl02)
        myDataSet.Tables.Add(tblReportTrl02)
        ' GroupNo becomes the group field for the second table; False asks ShowExcel for HTML
        ' output.
        ReportFun.ShowExcel(myDataSet, strRptFlag, "GroupNo", False)


    End Sub
End Class
