Imports System.Web

Public Module Docs

    Public Function _PrevestTextNaBezpecny(ByVal sText As String) As String
        Return sText.Replace("'", "''")
    End Function

    Public Function _PrevestTextZBezpecneho(ByVal sText As String) As String
        Return HttpUtility.HtmlDecode(sText)
    End Function

    ''' <summary>
    ''' Hash hesla k uložení do [users].[list]: PBKDF2 s náhodnou solí, "PBKDF2$" a Base64 soli a hashe.
    ''' </summary>
    Public Function _HashHesla(ByVal sHeslo As String, Optional ByVal bSul As Byte() = Nothing) As String
        If bSul Is Nothing Then
            bSul = New Byte(15) {}
            System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(bSul)
        End If
        Using kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(sHeslo, bSul, 10000, System.Security.Cryptography.HashAlgorithmName.SHA256)
            Return "PBKDF2$" & Convert.ToBase64String(bSul.Concat(kdf.GetBytes(32)).ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Ověří heslo proti uloženému hashi; heslo uložené ještě bez hashe se porovná přímo.
    ''' </summary>
    Public Function _OveritHeslo(ByVal sHeslo As String, ByVal sUlozene As String) As Boolean
        If Not sUlozene.StartsWith("PBKDF2$") Then Return sHeslo = sUlozene
        Return _HashHesla(sHeslo, Convert.FromBase64String(sUlozene.Substring(7)).Take(16).ToArray()) = sUlozene
    End Function

    Public Function _FirstLetterUpper(ByVal sText As String) As String
        Return sText.Substring(0, 1).ToUpper & sText.Substring(1)
    End Function

End Module
