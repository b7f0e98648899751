Option Strict On
Option Explicit On


Partial Public Class Aktuality_foto_upravit

    '''<summary>
    '''Control ajax.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''Control lblBC.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBC As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblCaption.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdFoto.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFoto As Global.Telerik.Web.UI.RadAsyncUpload

    '''<summary>
    '''Control lblFoto.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFoto As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdFotoDelete.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFotoDelete As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Control ddFoto_umisteni.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddFoto_umisteni As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Control lblPopis.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPopis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control txtPopis.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPopis As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Control cmdSave.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control cmdStorno.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdStorno As Global.System.Web.UI.WebControls.Button
End Class
