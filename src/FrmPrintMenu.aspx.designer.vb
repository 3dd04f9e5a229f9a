Option Strict On
Option Explicit On

Partial Public Class FrmPrintMenu

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''LBAacmWordNum 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents LBAacmWordNum As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RBRptList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents RBRptList As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''LBMsg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents LBMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BtnPrint 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents BtnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CBExcel 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改變更可以移至程式碼檔案 (code-behind)。
    '''</remarks>
    Protected WithEvents CBExcel As Global.System.Web.UI.WebControls.CheckBox
End Class
