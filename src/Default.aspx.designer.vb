Partial Public Class _Default

    '''<summary>
    '''Ovladač cHeader.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents cHeader As Global.Admin.Header

    '''<summary>
    '''Ovladač frmMain.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents frmMain As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Ovladač sm.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents sm As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''Ovladač am.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents am As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Ovladač cTitle.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents cTitle As Global.Admin.Title

    '''<summary>
    '''Ovladač cTopMenu.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents cTopMenu As Global.Admin.TopMenu

    '''<summary>
    '''Ovladač phContent.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents phContent As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovladač ajax.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''Ovladač ph.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents ph As Global.System.Web.UI.WebControls.PlaceHolder

    '''<summary>
    '''Ovladač cFooter.
    '''</summary>
    '''<remarks>
    '''Automaticky generované.
    '''Upravte, prosím, přesunutím deklarace ovladače z Designer k souboru kódu za sebou.
    '''</remarks>
    Protected WithEvents cFooter As Global.Admin.Footer
End Class
