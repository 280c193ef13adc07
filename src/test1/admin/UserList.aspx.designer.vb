Namespace test1
Partial Public Class UserList

    '''<summary>
    '''gridUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridUsers As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''detailsUser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents detailsUser As Global.System.Web.UI.WebControls.DetailsView
End Class
End Namespace
