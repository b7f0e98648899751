Option Strict On
Option Explicit On


Partial Public Class UvodniStrana_Slider_Seznam

    '''<summary>
    '''Ovládací prvek ajax.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''Ovládací prvek cmdNovy.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents cmdNovy As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Ovládací prvek phFormContainer.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents phFormContainer As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek phTable.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents phTable As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek ph.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents ph As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek phTip.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents phTip As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek phNoItem.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents phNoItem As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovládací prvek phSort.
    '''</summary>
    '''<remarks>
    '''Automatické generované pole.
    '''Chcete-li upravit, přesuňte deklaraci pole z designer souboru do souboru kódu.
    '''</remarks>
    Protected WithEvents phSort As Global.System.Web.UI.WebControls.PlaceHolder
End Class
