Namespace test1
Partial Public Class customer

    '''<summary>
    '''MainContent2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MainContent2 As Global.System.Web.UI.WebControls.ContentPlaceHolder
End Class
End Namespace
