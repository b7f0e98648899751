' Renders the admin top menu and, for some sections, a second-level submenu, each as a single
' literal of li elements. Both methods read the shared gTopMenuSelected and gSubMenuSelected
' values to give the current entry the selected class. Navigation runs through inline onclick
' handlers that set location.href. Menu always hides phSubmenuContainer, and Submenu shows it
' again only when it emits items, so Page_Load must call them in this order.
Imports System.Web.UI
Imports Admin.Docs, Admin.Elements, Admin.Links, Admin.Properties

Public Class TopMenu
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The order matters. Menu hides the submenu container, and only then can Submenu make it
        ' visible. Swapping the two calls would leave the submenu hidden on every page.
        Menu()
        Submenu()
    End Sub
    Sub Menu()
        Dim strgOut As String = ""
        Dim sClick As String = ""
        phSubmenuContainer.Visible = False
        'SLIDERY
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.UvodniStrana) & "';"""
        ' Each of the seven blocks follows one pattern: the click target comes from GetLink for
        ' that section, and the class selected is added when it is the current section. For
        ' example, on the Aktuality page only the second li is marked.
        If gTopMenuSelected = _TopMenu.UvodniStrana Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Úvodní strana</li>"
        'AKTUALITY
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Aktuality) & "';"""
        If gTopMenuSelected = _TopMenu.Aktuality Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Aktuality</li>"
        'PROJEKTY
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Projekty) & "';"""
        ' The Projekty section carries the label Reference in the menu.
        If gTopMenuSelected = _TopMenu.Projekty Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Reference</li>"
        'SLUZBY
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Sluzby) & "';"""
        If gTopMenuSelected = _TopMenu.Sluzby Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Služby</li>"
        'O NAS
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Onas) & "';"""
        If gTopMenuSelected = _TopMenu.Onas Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "O nás</li>"
        'KONTAKT
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Kontakt) & "';"""
        If gTopMenuSelected = _TopMenu.Kontakt Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Kontakt</li>"
        'NASTAVENI
        sClick = " onclick=""location.href='" & GetLink(_TopMenu.Nastaveni) & "';"""
        If gTopMenuSelected = _TopMenu.Nastaveni Then
            strgOut &= "<li class=""selected""" & sClick & ">"
        Else
            strgOut &= "<li" & sClick & ">"
        End If
        strgOut &= "Nastavení</li>"
        ' All items are added as one literal, and no ul wrapper is emitted here.
        phMenu.Controls.Add(New LiteralControl(strgOut))
    End Sub
    Sub Submenu()
        Dim strgOut As String = ""
        Dim sClick As String = ""

        ' A submenu appears only for UvodniStrana, Projekty and Kontakt, and only when
        ' gSubMenuSelected is above zero. For example, Projekty with 0 renders nothing and keeps
        ' the container hidden. VB And evaluates both comparisons, which has no side effect here.
        If gTopMenuSelected = _TopMenu.UvodniStrana And gSubMenuSelected > 0 Then
            'STRANKA
            phSubmenuContainer.Visible = True
            ' Submenu targets are fixed URLs rather than GetLink results, so a changed route has
            ' to be edited here too.
            sClick = " onclick=""location.href='/Uvodni-strana.html';"""
            If gSubMenuSelected = _SubMenu.UvodniStrana_Zaznam Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Stránka</li>"
            'SLIDER
            sClick = " onclick=""location.href='/Uvodni-strana-slider.html';"""
            If gSubMenuSelected = _SubMenu.UvodniStrana_Slider Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Slider</li>"
        ElseIf gTopMenuSelected = _TopMenu.Projekty And gSubMenuSelected > 0 Then
            'ZAZNAMY
            phSubmenuContainer.Visible = True
            sClick = " onclick=""location.href='/Reference-seznam.html';"""
            ' The entry matching gSubMenuSelected is marked. If the value matches neither entry of
            ' this section, both render unselected.
            If gSubMenuSelected = _SubMenu.Projekty_zaznamy Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Seznam referencí</li>"
            'ROCNIKY
            sClick = " onclick=""location.href='/Reference-kategorie-seznam.html';"""
            If gSubMenuSelected = _SubMenu.Projekty_roky Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Kategorie</li>"
        ElseIf gTopMenuSelected = _TopMenu.Kontakt And gSubMenuSelected > 0 Then
            'KONTAT
            phSubmenuContainer.Visible = True
            sClick = " onclick=""location.href='/Kontakt.html';"""
            If gSubMenuSelected = _SubMenu.Kontakt_kontaktni_udaje Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Kontaktní údaje</li>"
            ' The second Kontakt entry opens the people list.
            sClick = " onclick=""location.href='/Lide-seznam.html';"""
            If gSubMenuSelected = _SubMenu.Kontakt_lide Then
                strgOut &= "<li class=""selected""" & sClick & ">"
            Else
                strgOut &= "<li" & sClick & ">"
            End If
            strgOut &= "Lidé</li>"
        End If
        ' This runs in every case. When no branch matched, it adds an empty literal.
        phSubmenu.Controls.Add(New LiteralControl(strgOut))
    End Sub
End Class
