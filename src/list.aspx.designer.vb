Option Strict On
Option Explicit On


Partial Public Class list

    '''<summary>
    '''GV_Cakes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents GV_Cakes As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''CakeDatabaseConnection control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CakeDatabaseConnection As Global.System.Web.UI.WebControls.SqlDataSource
End Class
