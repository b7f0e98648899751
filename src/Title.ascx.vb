' Renders the admin page header. On load, ZobrazitAplikace builds a Bootstrap nav-pills list of
' three dropdowns (language, keyboard shortcuts, current user) and adds it to phApps as one
' literal. Each dropdown comes from PridatAplikaci, which turns a compact item string into menu
' markup. Callers use _Nadpis and _Podnadpis to set the heading and subheading.
Imports System.Web.UI
Imports Admin.Docs, Admin.Links, Admin.Properties

Public Class Title
    Inherits System.Web.UI.UserControl
    Public Enum ddAlign
        Vlevo
        Vpravo
    End Enum
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ZobrazitAplikace()
    End Sub
    Sub ZobrazitAplikace()
        Dim strgOut As String = ""
        strgOut &= "<ul class=""nav nav-pills apps"">"
        Dim Jazyk As String = "Čeština"
        ' The label is the language name. Any _Language other than "en" shows Čeština.
        If _Language = "en" Then Jazyk = "Angličtina"
        Dim url As String = System.Web.HttpContext.Current.Request.RawUrl
        strgOut &= PridatAplikaci("/Img/icoLanguage.png", Jazyk, 0, "#", "Čeština;/ChangeLanguage.aspx?lang=cz^Angličtina;/ChangeLanguage.aspx?lang=en", ddAlign.Vlevo, "Probíhá změna jazyka...")
        strgOut &= PridatAplikaci("/Img/icoKeyboard.png", "Klávesové zkratky", 0, "", "Alt+A - Přidat nový záznam;#^Alt+S - Uložit záznam;#^Alt+B - Zpět na seznam;#", ddAlign.Vlevo, "")
        ' From this item string the dropdown gets a settings link carrying _UserID, a user-list
        ' link, a divider ("-;") and a logout link. The menu is right-aligned.
        strgOut &= PridatAplikaci("/Img/icoUser.png", _UserRealName, 0, "#", "Nastavení;/id-" & _UserID & "/Nastaveni-Uzivatele.html^Správa uživatelů;/Seznam-Uzivatelu.html^-;^Odhlásit;/Odhlasit.html", ddAlign.Vpravo, "Probíhá načítání uživatelských informací...")
        strgOut &= "</ul>"
        Me.phApps.Controls.Add(New LiteralControl(strgOut))
    End Sub
    ''' <summary>
    ''' Returns one li dropdown. A count badge appears only when iPocetNeprectenych is above zero.
    ''' Vlevo gives a plain dropdown-menu, and Vpravo adds dropdown-menu-right.
    ''' </summary>
    Public Function PridatAplikaci(ByVal sIkona As String, ByVal sNazev As String, ByVal iPocetNeprectenych As Int16, sOdkaz As String, ByVal sItems As String, ByVal DropDownPosition As ddAlign, Optional sTextNacitani As String = "Probíhá načítání stránky...") As String
        Dim strgOut As String = ""
        strgOut &= "<li class=""nav-item dropdown"">"
        strgOut &= "<a class=""nav-link dropdown-toggle"" data-toggle=""dropdown"" href=""" & sOdkaz & """ role=""button"" aria-haspopup=""true"" aria-expanded=""false""><img src=""" & sIkona & """ alt=""" & sNazev & """ />"
        If iPocetNeprectenych > 0 Then
            strgOut &= "<span class=""label label-default"">" & iPocetNeprectenych & "</span>"
        End If
        strgOut &= " <div class=""text hidden-sm-down"">" & sNazev & "</div></a>"
        If sItems <> "" Then
            If DropDownPosition = ddAlign.Vlevo Then
                strgOut &= "<div class=""dropdown-menu"">"
            Else
                strgOut &= "<div class=""dropdown-menu dropdown-menu-right"">"
            End If
            Dim arItems As String() = sItems.Split(New Char() {"^"c})
            For Each sItem As String In arItems
                If sItem = "" Then Continue For
                Dim Polozka As String() = sItem.Split(New Char() {";"c})
                ' Entries that do not split into exactly two parts are dropped silently. A divider
                ' still needs its semicolon: "-;" splits into "-" and "", which is two parts.
                If Polozka.Length = 2 Then
                    If Polozka(0) = "-" Then
                        strgOut &= "<div class=""dropdown-divider""></div>"
                    Else
                        ' A target of # gives plain text, as in the shortcut list. Any other
                        ' target becomes a link whose click shows sTextNacitani through
                        ' ShowPopInfo.
                        If Polozka(1) = "#" Then
                            strgOut &= "<div class=""dropdown-item"">" & Polozka(0) & "</div>"
                        Else
                            strgOut &= "<a class=""dropdown-item"" href=""" & Polozka(1) & """ onclick=""ShowPopInfo('" & sTextNacitani & "');"">" & Polozka(0) & "</a>"
                        End If
                    End If
                End If
            Next
            strgOut &= "</div>"
        End If
        strgOut &= "</li>"
        Return strgOut
    End Function
    Public Sub _Nadpis(ByVal text As String)
        ' Clearing first makes a repeated call replace the heading instead of appending to it.
        ' Empty text falls back to Administrace.
        phNadpis.Controls.Clear()
        If text = "" Then text = "Administrace"
        phNadpis.Controls.Add(New LiteralControl(_PrevestTextZBezpecneho(text)))
    End Sub
    Public Sub _Podnadpis(ByVal text As String)
        phPodnadpis.Controls.Clear()
        ' Non-empty text is indented by two non-breaking spaces. Empty text still adds an empty
        ' literal, so the subheading ends up blank.
        If text <> "" Then text = "&nbsp;&nbsp;" & text
        phPodnadpis.Controls.Add(New LiteralControl(_PrevestTextZBezpecneho(text)))
    End Sub
End Class
