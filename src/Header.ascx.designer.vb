Partial Public Class Header

    '''<summary>
    '''phTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phTitle As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phMeta control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phMeta As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''phSkripty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phSkripty As Global.System.Web.UI.WebControls.PlaceHolder
End Class
