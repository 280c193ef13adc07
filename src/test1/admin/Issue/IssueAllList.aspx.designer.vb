Namespace test1
Partial Public Class IssueAllList

    '''<summary>
    '''issues control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents issues As Global.System.Web.UI.WebControls.Repeater
End Class
End Namespace
