Option Strict On
Option Explicit On


Namespace test1
Partial Public Class Register

    '''<summary>
    '''CreateUserWizard1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CreateUserWizard1 As Global.System.Web.UI.WebControls.CreateUserWizard

    '''<summary>
    '''CreateUserWizardStep1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CreateUserWizardStep1 As Global.System.Web.UI.WebControls.CreateUserWizardStep

    '''<summary>
    '''CompleteWizardStep1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CompleteWizardStep1 As Global.System.Web.UI.WebControls.CompleteWizardStep
End Class
End Namespace
