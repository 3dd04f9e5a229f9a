'Stand-in for ExcelHelper.ExcelRpt, an outside Excel report helper that drove Excel, which can't be had here.
'It has only the members that ReportFun.ShowExcel calls and hands the workbook work to NPOI (HSSF .xls).
'A template marks where each column goes by a heading cell whose text is the column's name; the rows go below it.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Global.ExcelHelper

    Public Class ExcelRpt
        Private objBook As HSSFWorkbook
        Private objSheet As ISheet
        Public OutputFilePath As String
        Public intMultipleSheets As Integer
        Public DataGroupField As String
        Public IsDownloadFile As Boolean = True

        Public Sub OpenExcel(ByVal strFileName As String)
            Using objStream As New IO.FileStream(strFileName, IO.FileMode.Open, IO.FileAccess.Read)
                objBook = New HSSFWorkbook(objStream)
            End Using
            objSheet = objBook.GetSheetAt(0)
        End Sub

        '資料列填入第 intSheetNo 頁標題下; DataGroupField 每個新值換頁
        Public Sub DataTableToExcel(ByVal dtData As DataTable, ByVal intSheetNo As Integer, ByVal arrColumns As Object)
            ChangeCurrentWorkSheet(intSheetNo)
            Dim dicColumns As New Dictionary(Of Integer, String)
            Dim intRow As Integer
            For intRow = 0 To objSheet.LastRowNum
                Dim objRow As IRow = objSheet.GetRow(intRow)
                If objRow IsNot Nothing Then
                    For Each objCell As ICell In objRow.Cells
                        If objCell.CellType = CellType.String AndAlso dtData.Columns.Contains(objCell.StringCellValue) Then
                            dicColumns(objCell.ColumnIndex) = objCell.StringCellValue
                        End If
                    Next
                End If
                If dicColumns.Count > 0 Then Exit For
            Next
            Dim objGroup As Object = Nothing
            For Each dr As DataRow In dtData.Rows
                If DataGroupField <> "" Then
                    If objGroup IsNot Nothing AndAlso Not dr(DataGroupField).Equals(objGroup) Then objSheet.SetRowBreak(intRow)
                    objGroup = dr(DataGroupField)
                End If
                intRow += 1
                Dim objRow As IRow = objSheet.CreateRow(intRow)
                For Each kv In dicColumns
                    Dim objValue As Object = dr(kv.Value)
                    If IsNumeric(objValue) AndAlso Not TypeOf objValue Is String Then
                        objRow.CreateCell(kv.Key).SetCellValue(CDbl(objValue))
                    Else
                        objRow.CreateCell(kv.Key).SetCellValue(CStr(objValue & ""))
                    End If
                Next
            Next
            If objGroup IsNot Nothing Then objSheet.SetRowBreak(intRow)
        End Sub

        '第 intFromSheet 頁的各列接在第 intToSheet 頁之後, 另起一頁
        Public Sub CopyWorkSheetData(ByVal intFromSheet As Integer, ByVal intToSheet As Integer, ByVal blnCopyFormat As Boolean, ByVal blnCopyPageSetup As Boolean)
            Dim objFrom As ISheet = objBook.GetSheetAt(intFromSheet - 1)
            Dim objTo As ISheet = objBook.GetSheetAt(intToSheet - 1)
            Dim intBase As Integer = objTo.LastRowNum + 1
            objTo.SetRowBreak(intBase - 1)
            For intRow As Integer = 0 To objFrom.LastRowNum
                Dim objRow As IRow = objFrom.GetRow(intRow)
                If objRow Is Nothing Then Continue For
                Dim objNewRow As IRow = objTo.CreateRow(intBase + intRow)
                For Each objCell As ICell In objRow.Cells
                    Dim objNewCell As ICell = objNewRow.CreateCell(objCell.ColumnIndex)
                    objNewCell.CellStyle = objCell.CellStyle
                    If objCell.CellType = CellType.Numeric Then
                        objNewCell.SetCellValue(objCell.NumericCellValue)
                    Else
                        objNewCell.SetCellValue(objCell.ToString())
                    End If
                Next
            Next
            For Each intBreak As Integer In objFrom.RowBreaks
                objTo.SetRowBreak(intBase + intBreak)
            Next
        End Sub

        Public Sub DeleteWorkSheet(ByVal intSheetNo As Integer)
            objBook.RemoveSheetAt(intSheetNo - 1)
        End Sub

        Public Sub DeleteWorkSheet(ByVal strSheetName As String)
            Dim intIndex As Integer = objBook.GetSheetIndex(strSheetName)
            If intIndex < 0 Then Throw New ArgumentException("找不到工作表 " & strSheetName)
            objBook.RemoveSheetAt(intIndex)
        End Sub

        Public Sub ChangeCurrentWorkSheet(ByVal intSheetNo As Integer)
            objSheet = objBook.GetSheetAt(intSheetNo - 1)
        End Sub

        Public Sub ClearLastPagePageBK()
            If objSheet.RowBreaks.Length > 0 Then objSheet.RemoveRowBreak(objSheet.RowBreaks.Max())
        End Sub

        Public WriteOnly Property SetFirstPageNumber() As Integer
            Set(ByVal value As Integer)
                objSheet.PrintSetup.UsePage = True
                objSheet.PrintSetup.PageStart = CShort(value)
            End Set
        End Property

        Public WriteOnly Property SetCenterFooter() As String
            Set(ByVal value As String)
                objSheet.Footer.Center = value
            End Set
        End Property

        '報表最後保留的空白列數
        Public WriteOnly Property SetLastRowQty() As String
            Set(ByVal value As String)
                Dim intLastRow As Integer = objSheet.LastRowNum
                For i As Integer = 1 To CInt(Val(value))
                    objSheet.CreateRow(intLastRow + i)
                Next
            End Set
        End Property

        '存入 OutputFilePath 後送出: IsDownloadFile 為 False 時顯示於頁面, True 時下載 .xls
        Public Sub OutputExcelFile(ByVal strFileType As String)
            Dim strFileName As String = OutputFilePath & Guid.NewGuid().ToString("N")
            Dim objResponse As HttpResponse = HttpContext.Current.Response
            objResponse.Clear()
            If strFileType = "HTML" Then
                Dim objConverter As New NPOI.SS.Converter.ExcelToHtmlConverter()
                objConverter.OutputColumnHeaders = False
                objConverter.OutputRowNumbers = False
                objConverter.ProcessWorkbook(objBook)
                strFileName &= ".html"
                objConverter.Document.Save(strFileName)
                objResponse.ContentType = "text/html"
            Else
                strFileName &= ".xls"
                Using objStream As IO.FileStream = IO.File.Create(strFileName)
                    objBook.Write(objStream)
                End Using
                objResponse.ContentType = "application/vnd.ms-excel"
            End If
            If IsDownloadFile Then
                objResponse.AddHeader("Content-Disposition", "attachment; filename=" & IO.Path.GetFileName(strFileName))
            End If
            objResponse.WriteFile(strFileName)
            objResponse.End()
        End Sub
    End Class

End Namespace
