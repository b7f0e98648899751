Imports System.Web
Imports System.Web.UI
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls

Namespace ZenvoTix
Public Class SortItems

    ''' <summary>
    ''' These fields are read at construction, so the object must be created during a request whose
    ''' handler is a Page with controls named ajax and ph.
    ''' </summary>
    Private pPage As Page = HttpContext.Current.Handler
    Private ajax As RadAjaxPanel = pPage.FindControl("ajax")
    Private ph As PlaceHolder = pPage.FindControl("ph")
    Public _Table As String

    Public Enum eRazeni
        Tabulka
        Seznam
    End Enum

    ''' <summary>
    ''' Adds the hSort field, an AJAX panel wired to ajaxSort_Start, a loading panel and a SortTable
    ''' or SortUL call. These are dynamic controls, so they must be added again on each request for
    ''' the event to reach this instance and its _Table.
    ''' </summary>
    Public Sub InsertSorting(ByVal sTable As String, Optional cilRazeni As SortItems.eRazeni = SortItems.eRazeni.Tabulka)
        _Table = sTable

        'hidden pole
        Dim hS As New HiddenField
        hS.ID = "hSort"
        hS.Value = ""
        ph.Controls.Add(hS)

        'ajax
        Dim ajax2 As New RadAjaxPanel
        ajax2.ID = "ajaxSort"
        AddHandler ajax2.AjaxRequest, AddressOf ajaxSort_Start
        ajax2.LoadingPanelID = "ajaxLoading"
        ajax2.Width = 16
        ajax2.Height = 11
        ph.Controls.Add(ajax2)

        'loading
        Dim ajaxLoading As New RadAjaxLoadingPanel
        ajaxLoading.ID = "ajaxLoading"
        ajaxLoading.Skin = ""
        ajaxLoading.Controls.Add(New LiteralControl("<img src=""/Img/progress.gif"" alt=""Data..."" />"))
        ph.Controls.Add(ajaxLoading)

        'jquery
        If cilRazeni = eRazeni.Tabulka Then
            ph.Controls.Add(New LiteralControl("<script type=""text/javascript"">SortTable();</script>"))
        ElseIf cilRazeni = eRazeni.Seznam Then
            ph.Controls.Add(New LiteralControl("<script type=""text/javascript"">SortUL();</script>"))
        End If
    End Sub

    Private Sub ajaxSort_Start(sender As Object, e As AjaxRequestEventArgs)
        ajax.ResponseScripts.Add("HidePopInfo();")
        Dim hS As HiddenField = pPage.FindControl("hSort")
        ' hSort holds comma-separated IDs: "sort5,sort9,,sort2" sets sort 1 on id 5, 2 on id 9 and
        ' 3 on id 2. Empty or non-numeric entries are skipped without advancing the position.
        Dim radiceS() = hS.Value.Split(",")
        Dim i As Int16 = 1

        For Each sID In radiceS
            If sID = "" Then Continue For
            Dim sortId As Long
            If Not Long.TryParse(sID.Replace("sort", ""), sortId) Then Continue For
            DB.ExecuteCommand("UPDATE " & _Table & " SET sort = " & i & " WHERE id = " & sortId)
            i = i + 1
        Next

    End Sub

End Class
End Namespace
