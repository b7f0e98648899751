Option Strict On
Option Explicit On


Partial Public Class Onas_Upravit

    '''<summary>
    '''Control ajax.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents ajax As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''Control lblBC.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblBC As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblCaption.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblNadpis.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblNadpis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control txtNadpis.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents txtNadpis As Global.Telerik.Web.UI.RadTextBox

    '''<summary>
    '''Control lblText.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblText As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control txtPopis.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents txtPopis As Global.CKEditor.NET.CKEditorControl

    '''<summary>
    '''Control cmdFoto1.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto1 As Global.Telerik.Web.UI.RadAsyncUpload

    '''<summary>
    '''Control lblFoto1.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblFoto1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdFoto1Delete.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto1Delete As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Control ddFoto_umisteni1.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents ddFoto_umisteni1 As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Control cmdFoto2.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto2 As Global.Telerik.Web.UI.RadAsyncUpload

    '''<summary>
    '''Control lblFoto2.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblFoto2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdFoto2Delete.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto2Delete As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Control ddFoto_umisteni2.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents ddFoto_umisteni2 As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Control cmdFoto3.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto3 As Global.Telerik.Web.UI.RadAsyncUpload

    '''<summary>
    '''Control lblFoto3.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents lblFoto3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdFoto3Delete.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdFoto3Delete As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Control ddFoto_umisteni3.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents ddFoto_umisteni3 As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''Control chkZobrazit.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents chkZobrazit As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control cmdSave.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control cmdStorno.
    '''</summary>
    '''<remarks>
    '''Automaticky vygenerováno.
    '''Chcete-li to upravit, přesuňte deklaraci sboru z designer souboru do souboru kódu na pozadí.
    '''</remarks>
    Protected WithEvents cmdStorno As Global.System.Web.UI.WebControls.Button
End Class
