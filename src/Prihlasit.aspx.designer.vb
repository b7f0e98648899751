Option Strict On
Option Explicit On


Partial Public Class Prihlasit

    '''<summary>
    '''Ovládací prvek cHeader.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents cHeader As Global.Admin.Header

    '''<summary>
    '''Ovládací prvek frmMain.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents frmMain As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Ovládací prvek sm.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents sm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''Ovládací prvek am.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents am As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Ovládací prvek txtUserName.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents txtUserName As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Ovládací prvek txtPassword.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents txtPassword As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Ovládací prvek cmdPrihlasit.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents cmdPrihlasit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Ovládací prvek txtName.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents txtName As Global.Telerik.Web.UI.RadCaptcha

    '''<summary>
    '''Ovládací prvek ajax.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''Ovládací prvek ph.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents ph As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek cFooter.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents cFooter As Global.Admin.Footer
End Class
