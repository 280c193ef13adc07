Option Strict On
Option Explicit On


Namespace test1
Partial Public Class RegisterProductList

    '''<summary>
    '''products control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents products As Global.System.Web.UI.WebControls.Repeater
End Class
End Namespace
