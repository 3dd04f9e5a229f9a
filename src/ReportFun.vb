''' <summary>
''' Fills a copy of an Excel template with the tables of a DataSet through ExcelHelper.ExcelRpt and
''' sends the result either as an XLS download or as HTML. ShowExcel first resolves three folders
''' from app settings with Server.MapPath: output, Excel templates and HTML templates. It then picks
''' the template by the download flag and writes table i to sheet i+1, applying the group field from
''' the second table onward. When there are several tables, every sheet after the first is then
''' deleted. Page numbering, the footer sheet and the helper sheets are handled last, before
''' OutputExcelFile writes the file. The report pages here call it with two tables, "GroupNo" and no
''' download.
''' </summary>
Public Class ReportFun

    Public Shared Sub ShowExcel(ByVal parDataSet As DataSet, ByVal parRptName As String, _
                                Optional ByVal parGroupField As String = Nothing, _
                                Optional ByVal parDownLoadFlag As Boolean = True, _
                                Optional ByVal parSortField As String = Nothing, _
                                Optional ByVal parDrawFlag As Boolean = True, _
                                Optional ByVal parPageFormat As String = Nothing, _
                                Optional ByVal parBPageNo As Integer = 1, _
                                Optional ByVal parLastRowQty As Integer = 0, _
                                Optional ByVal parDTtoExcelFlag As String = "1", _
                                Optional ByVal parExcelPath As String = Nothing, _
                                Optional ByVal parCopySheetFlag As Boolean = True, _
                                Optional ByVal parExcelPathAppSettingName As String = Nothing, _
                                Optional ByVal parArrSheetName As Array = Nothing)
        Dim strExcelPath As String
        Dim strHtmlPath As String
        Dim strOutputPath As String = System.Configuration.ConfigurationSettings.AppSettings("OutputRptPath")
        ' With OutputRptPath unset, output goes to TempReport under the folder of the page being
        ' requested. The folder is created if missing.
        If strOutputPath & "" = "" Then
            strOutputPath = System.Web.HttpContext.Current.Server.MapPath("./") & "TempReport\"
        Else
            strOutputPath = System.Web.HttpContext.Current.Server.MapPath(strOutputPath)
        End If
        If Not System.IO.Directory.Exists(strOutputPath) Then
            System.IO.Directory.CreateDirectory(strOutputPath)
        End If
        ' A trailing backslash is ensured because file names are appended to this path directly.
        If Right(Trim(strOutputPath), 1) <> "\" Then
            strOutputPath = Trim(strOutputPath) & "\"
        End If

        ' Comparing a string with Nothing treats Nothing as empty, so an empty argument counts as
        ' not given. Priority runs: explicit path, then the named app setting, then ExcelRptPath.
        If parExcelPath <> Nothing Then
            strExcelPath = parExcelPath
        ElseIf parExcelPathAppSettingName <> Nothing Then
            strExcelPath = System.Configuration.ConfigurationSettings.AppSettings(parExcelPathAppSettingName)
        Else
            strExcelPath = System.Configuration.ConfigurationSettings.AppSettings("ExcelRptPath")
        End If
        ' An unset folder stays empty instead of being mapped, and the existence checks below then
        ' treat it as missing.
        If strExcelPath & "" <> "" Then
            strExcelPath = System.Web.HttpContext.Current.Server.MapPath(strExcelPath)
            If Right(Trim(strExcelPath), 1) <> "\" Then
                strExcelPath = Trim(strExcelPath) & "\"
            End If
        End If

        strHtmlPath = System.Configuration.ConfigurationSettings.AppSettings("HtmlRptPath")
        If strHtmlPath & "" <> "" Then
            strHtmlPath = System.Web.HttpContext.Current.Server.MapPath(strHtmlPath)
            If Right(Trim(strHtmlPath), 1) <> "\" Then
                strHtmlPath = Trim(strHtmlPath) & "\"
            End If
        End If

        Dim strTemplateFile As String
        ' A download always needs the Excel template. HTML output prefers the HTML folder, falls
        ' back to the Excel folder, and throws when neither holds the file. For example, with
        ' HtmlRptPath unset and parDownLoadFlag False, "Trl01.xls" must exist in the Excel folder.
        If parDownLoadFlag Then
            If strExcelPath = "" OrElse Not System.IO.File.Exists(strExcelPath & parRptName) Then
                Throw New Exception("找不到Excel範本檔案")
            End If
            strTemplateFile = strExcelPath & parRptName
        Else
            If strHtmlPath = "" OrElse Not System.IO.File.Exists(strHtmlPath & parRptName) Then
                If strExcelPath = "" OrElse Not System.IO.File.Exists(strExcelPath & parRptName) Then
                    Throw New Exception("找不到Excel範本檔案")
                End If
                strTemplateFile = strExcelPath & parRptName
            Else
                strTemplateFile = strHtmlPath & parRptName
            End If
        End If

        Dim objExcel As New ExcelHelper.ExcelRpt
        With objExcel
            .OpenExcel(strTemplateFile)
            .OutputFilePath = strOutputPath
            ' The table count is later used as the highest sheet number to delete.
            .intMultipleSheets = parDataSet.Tables.Count
            Dim dtData As DataTable
            If parDataSet.Tables.Count > 1 Then
                For i As Integer = 0 To parDataSet.Tables.Count - 1
                    If i <> 0 Then
                        ' The group field is assigned only before tables after the first, so the
                        ' first table is written before this loop sets any group field.
                        If parGroupField <> Nothing Then
                            .DataGroupField = parGroupField
                        End If
                    End If
                    dtData = parDataSet.Tables(i)
                    If dtData.Rows.Count > 0 Then
                        .DataTableToExcel(dtData, i + 1, Nothing)
                        ' Only non-empty tables after the first reach CopyWorkSheetData, with
                        ' their own sheet number and 1. Empty tables are still written at the Else
                        ' branch but skip this call.
                        If i > 0 AndAlso parCopySheetFlag Then
                            .CopyWorkSheetData(i + 1, 1, False, False)
                        End If
                    Else
                        .DataTableToExcel(dtData, i + 1, Nothing)
                    End If
                Next
                ' Deletes from the highest sheet down to 2, so each deletion leaves the numbers of
                ' the sheets still to go unchanged. With two tables only sheet 2 is removed, and
                ' sheet 1 becomes current.
                For j As Integer = .intMultipleSheets To 2 Step -1
                    .DeleteWorkSheet(j)
                Next
                .ChangeCurrentWorkSheet(1)
            Else
                ' A single table goes to sheet 1 with no grouping, copying or sheet deletion.
                dtData = parDataSet.Tables(0)
                .DataTableToExcel(dtData, 1, Nothing)
            End If
            .ClearLastPagePageBK()
            ' The first page number is applied only when a footer format is given, so parBPageNo
            ' is ignored otherwise.
            If parPageFormat <> Nothing Then
                .SetFirstPageNumber = parBPageNo
                .SetCenterFooter = parPageFormat
            End If
            .SetLastRowQty = CStr(parLastRowQty)
            .IsDownloadFile = parDownLoadFlag
            ' ReportFooter is deleted without a Try. The "參數設定" and "範本" deletions below swallow
            ' any exception, so templates lacking those sheets still produce output.
            .DeleteWorkSheet("ReportFooter")
            If parDownLoadFlag Then
                Try
                    .DeleteWorkSheet("參數設定")
                Catch ex As Exception
                End Try
                .OutputExcelFile("XLS")
            Else
                Try
                    .DeleteWorkSheet("參數設定")
                Catch ex As Exception
                End Try
                ' Only HTML output also drops the "範本" sheet.
                Try
                    .DeleteWorkSheet("範本")
                Catch ex As Exception
                End Try
                .OutputExcelFile("HTML")
            End If
        End With
        objExcel = Nothing
    End Sub

End Class
