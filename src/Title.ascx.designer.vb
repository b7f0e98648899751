Option Strict On
Option Explicit On


Partial Public Class Title

    '''<summary>
    '''phNadpis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phNadpis As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phPodnadpis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phPodnadpis As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phApps control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phApps As Global.System.Web.UI.WebControls.PlaceHolder
End Class
