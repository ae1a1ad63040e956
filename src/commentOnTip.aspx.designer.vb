Option Strict On
Option Explicit On


Partial Public Class commentOnTip
    
    '''<summary>
    '''tb_comment control.
    '''</summary>
    Protected WithEvents tb_comment As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''RequiredFieldValidator1 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''btn_comment control.
    '''</summary>
    Protected WithEvents btn_comment As Global.System.Web.UI.WebControls.Button
End Class
