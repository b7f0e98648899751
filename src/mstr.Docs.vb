Imports System.Web

Public Module Docs

    Public Function _PrevestTextNaBezpecny(ByVal sText As String) As String
        Return sText.Replace("'", "''")
    End Function

    Public Function _PrevestTextZBezpecneho(ByVal sText As String) As String
        Return HttpUtility.HtmlDecode(sText)
    End Function

    Public Function _FirstLetterUpper(ByVal sText As String) As String
        Return sText.Substring(0, 1).ToUpper & sText.Substring(1)
    End Function

End Module
