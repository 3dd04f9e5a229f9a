Option Strict Off

''' <summary>
''' Shows the list of reports available for the session's default year and the record number in the
''' query string, and on Print builds the URL of the chosen report page in strFrameSrc, forwarding
''' the same parameters plus rptflag. Page fields do not survive between requests, so Page_Load
''' re-reads every query value and the session year on each request, postbacks included, before
''' BtnPrint_Click uses them. The list is bound only on the first load, so a postback keeps the
''' user's selection instead of rebinding and clearing it.
''' </summary>
Public Class FrmPrintMenu
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set only in BtnPrint_Click, and only when the selected value is one of the two handled file
    ''' names; otherwise it keeps its default of Nothing.
    ''' </summary>
    Public strFrameSrc As String
    Private strAcmWordNum As String

    Private intDefYear As Int32
    Private intAcmNo As Int32
    Private intAcmNo1 As Int32 = 0
    Private intAcmNo2 As Int32 = 0
    Private intAcpPayYear As Int32 = 0
    Private intAcpPayNo As Int32 = 0
    Private intAcpPayNo1 As Int32 = 0

    Private intPage1Qty As Int32
    Private intPage2Qty As Int32
    Private intPageDataQty As Int32

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Appending "" turns a missing key into an empty string. Val then yields 0 for empty or
        ' non-numeric text and reads only a leading number, so "12abc" gives 12.
        strAcmWordNum = Request.QueryString("acmWordNum") & ""
        intAcmNo = Val(Request.QueryString("acmno") & "")
        intAcmNo1 = Val(Request.QueryString("acmno1") & "")
        intAcmNo2 = Val(Request.QueryString("acmno2") & "")
        intAcpPayYear = Val(Request.QueryString("acpPayYear") & "")
        intAcpPayNo = Val(Request.QueryString("acpPayNo") & "")
        intAcpPayNo1 = Val(Request.QueryString("acpPayNo1") & "")

        intPage1Qty = Val(Request.QueryString("page1qty") & "")
        intPage2Qty = Val(Request.QueryString("page2qty") & "")
        intPageDataQty = Val(Request.QueryString("PageDataQty") & "")
        ' Converted implicitly under Option Strict Off; a missing session entry converts to 0.
        intDefYear = Session("Default_Year")

        If IsPostBack = False Then
            BindReportNameList()
        End If

    End Sub
    '----------------------------------------------------------------------
    Private Sub BindReportNameList()
        Dim dtReportMenuAC As DataTable
        ' Each row supplies rptTitleName as the visible text and rptFileName as the value that
        ' BtnPrint_Click matches against.
        dtReportMenuAC = DB.VelbeZa.DAT.ReportMenu.GetReportMenuTrl(intDefYear, intAcmNo)
        With RBRptList
            .DataSource = dtReportMenuAC
            .DataTextField = "rptTitleName"
            .DataValueField = "rptFileName"
            .DataBind()
            ' With no rows LBMsg is shown. A single report is preselected, so Print works without
            ' a click.
            If .Items.Count = 0 Then
                LBMsg.Visible = True
            Else
                LBMsg.Visible = False
                If .Items.Count = 1 Then
                    .Items(0).Selected = True
                End If
            End If

        End With
    End Sub

    Protected Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        Dim strQueryString As String
        ' The keys differ in case from those the target pages read, such as acmNo against AcmNo,
        ' which works because QueryString lookup ignores case.
        strQueryString = "acmYear=" & intDefYear & "&acmNo=" & intAcmNo & "&acmno1=" & intAcmNo1 & _
              "&acppayyear=" & intAcpPayYear & "&acppayno=" & intAcpPayNo & "&acppayno1=" & intAcpPayNo1 & _
              "&page1qty=" & intPage1Qty & "&page2qty=" & intPage2Qty & _
              "&acmwordnum=" & strAcmWordNum & "&PageDataQty=" & intPageDataQty


        ' Only "Trl01.xls" and "Trl02.xls" produce a URL. For example, selecting "Trl02.xls" gives
        ' "../UI.VelbeZa.Web/FrmRptTrl02.aspx?acmYear=…&rptflag=Trl02.xls".
        For i As Integer = 0 To RBRptList.Items.Count - 1
            Dim strReportFlag As String
            If RBRptList.Items(i).Selected Then
                strReportFlag = RBRptList.Items(i).Value
                Select Case strReportFlag
                    Case "Trl01.xls"
                        strQueryString = strQueryString & "&rptflag=" & RBRptList.Items(i).Value
                        strFrameSrc = "../UI.VelbeZa.Web/FrmRptTrl01.aspx?" & strQueryString
                    Case "Trl02.xls"
                        strQueryString = strQueryString & "&rptflag=" & RBRptList.Items(i).Value
                        strFrameSrc = "../UI.VelbeZa.Web/FrmRptTrl02.aspx?" & strQueryString
                End Select
            End If
        Next
    End Sub

End Class
