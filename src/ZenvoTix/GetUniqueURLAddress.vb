Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports Telerik.Web.UI
Imports System.Web.UI

Imports Admin.ZenvoTix
Imports Admin.ZenvoTix.DB

Namespace ZenvoTix
Public Class GetUniqueURLAddress
    Public Function GetURL(ByVal sURL As String, ByVal iStrankaID As Integer, ByVal iZaznamID As Integer, ByVal iTyp As Int16, ByVal sLang As String) As String
        
        Dim docUnit As New ZenvoTix.Document
        sURL = docUnit.OdstranitDiakritiku(sURL, "-")

        Dim s As String = "SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & sURL & "'"
        Dim dt As DataTable = DB.ExecuteSelectCommand(s, "")

        If dt.Rows.Count = 0 Then
            Return sURL
        Else
            'Pokud se jedna o  stejnou adresu a typ zaznamu, tak muzu vratit to co bylo puvodne
            If dt.Rows(0)("strankaid") = iStrankaID And dt.Rows(0)("zaznamid") = iZaznamID And dt.Rows(0)("lang") = sLang And dt.Rows(0)("typ") = iTyp Then
                Return sURL
            End If

            For i As Int16 = 1 To 99
                s = "SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & sURL & "-" & i & "'"
                dt = DB.ExecuteSelectCommand(s, "")

                If dt.Rows.Count = 0 Then
                    Return sURL & "-" & i
                Else
                    'Pokud se jedna o  stejnou adresu a typ zaznamu, tak muzu vratit to co bylo puvodne
                    If dt.Rows(0)("strankaid") = iStrankaID And dt.Rows(0)("zaznamid") = iZaznamID And dt.Rows(0)("lang") = sLang And dt.Rows(0)("typ") = iTyp Then
                        Return sURL & "-" & i
                    End If
                End If
            Next

            Return ""
        End If
    End Function
End Class
End Namespace
