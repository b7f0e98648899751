Partial Public Class Projekty_kategorie_seznam
    
    '''<summary>
    '''Ovládací prvek ajax.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel
    
    '''<summary>
    '''Ovládací prvek cmdNovy.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents cmdNovy As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''Ovládací prvek phFormContainer.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents phFormContainer As Global.System.Web.UI.WebControls.PlaceHolder
    
    '''<summary>
    '''Ovládací prvek phTable.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents phTable As Global.System.Web.UI.WebControls.PlaceHolder
    
    '''<summary>
    '''Ovládací prvek ph.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents ph As Global.System.Web.UI.WebControls.PlaceHolder
    
    '''<summary>
    '''Ovládací prvek phNoItem.
    '''</summary>
    '''<remarks>
    '''Automaticky generované pole.
    '''Pro úpravu přesuňte deklaraci pole do souboru s kódem se skrytými proměnnými.
    '''</remarks>
    Protected WithEvents phNoItem As Global.System.Web.UI.WebControls.PlaceHolder
End Class
