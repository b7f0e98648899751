Option Strict On
Option Explicit On


Partial Public Class Lide_seznam

    '''<summary>
    '''ajax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''cmdNovy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdNovy As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdNovy_nadpis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdNovy_nadpis As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdNovy_podnadpis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdNovy_podnadpis As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''phFormContainer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phFormContainer As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phTable As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''ph control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ph As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phNoItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phNoItem As Global.System.Web.UI.WebControls.PlaceHolder
End Class
