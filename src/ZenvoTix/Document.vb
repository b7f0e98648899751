Imports System
Imports System.Globalization
Imports System.Text
Imports System.Linq
Imports System.Collections.Generic
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.Drawing

Namespace ZenvoTix
''' <summary>
''' Stateless string helpers for slugs, file names, HTML text and Czech typography.
''' PrevodNaBezpecnyNazevSouboru builds on OdstranitDiakritiku, and the other methods stand alone.
''' Each method returns a new string and leaves its input unchanged.
''' </summary>
Public Class Document
    ''' <summary>
    ''' Produces a slug-like string from free text. It strips accents, turns spaces and pipes into
    ''' sOddelovac, drops brackets and most punctuation, maps ":" to "-", reduces runs of
    ''' separators, and finally removes HTML tag characters.
    ''' </summary>
    Public Function OdstranitDiakritiku(ByVal str As String, ByVal sOddelovac As String) As String
        'Odstranění diakritiky
        str = str.Normalize(System.Text.NormalizationForm.FormD)
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim i As Integer
        ' FormD splits each accented letter into its base letter followed by combining marks, so
        ' "č" becomes "c" plus a caron. Copying every character except category NonSpacingMark
        ' keeps "c" and drops the caron.
        For i = 0 To str.Length - 1
            Dim uc As System.Globalization.UnicodeCategory = System.Globalization.CharUnicodeInfo.GetUnicodeCategory(str.Chars(i))
            If uc <> System.Globalization.UnicodeCategory.NonSpacingMark Then
                sb.Append(str.Chars(i))
            End If
        Next
        
        ' Spaces and pipes become the separator before the run reduction below, so they take part
        ' in it.
        sb = sb.Replace(" ", sOddelovac)
        sb = sb.Replace("|", sOddelovac)
        sb = sb.Replace("[", "")
        sb = sb.Replace("]", "")
        sb = sb.Replace("(", "")
        sb = sb.Replace(")", "")
        sb = sb.Replace("?", "")
        sb = sb.Replace("&", "")
        sb = sb.Replace("%", "")
        sb = sb.Replace(",", "")
        ' A colon always becomes "-", whatever sOddelovac is. With separator "-" this lets it join
        ' neighbouring separators into a run.
        sb = sb.Replace(":", "-")
        sb = sb.Replace("+", "")
        sb = sb.Replace("%", "")
        sb = sb.Replace("#", "")
        sb = sb.Replace("""", "")
        sb = sb.Replace("'", "")
        'Zmensim dvojita pomlcky, kdyz uz nejsou zmensene, resp. nahradi se prazdnym retezcem
        Try
            ' Each pass deletes adjacent pairs, so a run of n single-character separators keeps n
            ' mod 2 of them. With "-", "a - b" becomes "a---b" and then "a-b". "Vylet (letni):
            ' Praha" reaches "Vylet-letni--Praha" and then "Vylet-letniPraha". An exception thrown
            ' by Replace here is caught, and the text is kept as it stands.
            sb = sb.Replace(sOddelovac & sOddelovac, "")
            sb = sb.Replace(sOddelovac & sOddelovac, "")
            sb = sb.Replace(sOddelovac & sOddelovac, "")
            sb = sb.Replace(sOddelovac & sOddelovac, "")
        Catch
        End Try
        
        ' Tag characters are removed after the run reduction. "<strong>" and "</strong>" go first
        ' as whole units, before "<", ">" and "/" are stripped one by one. Other tags only lose
        ' those characters, so "a <em>b" with "-" gives "a-emb".
        sb = sb.Replace("<strong>", "")
        sb = sb.Replace("</strong>", "")
        sb = sb.Replace("<", "")
        sb = sb.Replace(">", "")
        sb = sb.Replace("/", "")
        sb = sb.Replace("\", "")
        Return sb.ToString
    End Function
    
    ''' <summary>
    ''' Uses the same accent stripping as OdstranitDiakritiku but replaces nothing else. Spaces, "@"
    ''' and "." survive, so "křížek@domena" gives "krizek@domena".
    ''' </summary>
    Public Function OdstranitDiakritikuEmail(ByVal str As String) As String
        'Odstranění diakritiky
        str = str.Normalize(System.Text.NormalizationForm.FormD)
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim i As Integer
        For i = 0 To str.Length - 1
            Dim uc As System.Globalization.UnicodeCategory = System.Globalization.CharUnicodeInfo.GetUnicodeCategory(str.Chars(i))
            If uc <> System.Globalization.UnicodeCategory.NonSpacingMark Then
                sb.Append(str.Chars(i))
            End If
        Next
        Return sb.ToString
    End Function
    
    ''' <summary>
    ''' Prepares Czech text for HTML output. The one-letter words s, a, o, v and i, in either case,
    ''' are bound to the following word with a non-breaking space.
    ''' </summary>
    Public Function JednoznakovePredlozky(ByVal str As String) As String
        'Rozlouceni jednoznakovych predlozek s dalsiho slovem (jen samostatne pismeno, ne konec slova)
        str = str.Replace("  ", " ")
        ' "(?<!\w)" requires that no word character comes before the letter, so the "s " ending
        ' "les " is left alone. Because ";" is not a word character, chains also work: "a v lese"
        ' becomes "a&nbsp;v&nbsp;lese". The earlier space replacement is a single pass, so three
        ' spaces become two.
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)s ", "s&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)S ", "S&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)a ", "a&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)A ", "A&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)o ", "o&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)O ", "O&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)v ", "v&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)V ", "V&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)i ", "i&nbsp;")
        str = RegularExpressions.Regex.Replace(str, "(?<!\w)I ", "I&nbsp;")
        ' Runs after the regexes and doubles every apostrophe, so "it's" becomes "it''s" in the
        ' returned text.
        str = str.Replace("'", "''")
        Return str
    End Function
    
    ''' <summary>
    ''' Builds a file-name-safe string on OdstranitDiakritiku with "-" as the separator, then also
    ''' drops "=", "!" and ".". The extension dot goes too, so "Foto č.1.jpg" becomes "Foto-c1jpg",
    ''' and any extension has to be added after this call.
    ''' </summary>
    Public Function PrevodNaBezpecnyNazevSouboru(ByVal s As String) As String
        s = OdstranitDiakritiku(s, "-")
        s = s.Replace(" ", "-")
        s = s.Replace("+", "")
        s = s.Replace("/", "")
        s = s.Replace("?", "")
        s = s.Replace(".", "")
        s = s.Replace("=", "")
        s = s.Replace("?", "")
        s = s.Replace("!", "")
        Return s
    End Function
    
    ''' <summary>
    ''' Keeps only the text outside "&lt;" ... "&gt;" spans. "&lt;b&gt;Hi&lt;/b&gt; there" gives "Hi
    ''' there". A "&lt;" with no later "&gt;" drops all remaining text, so "a &lt; b" gives "a ".
    ''' </summary>
    Public Function OdstranitHTMLzTXT(ByVal str As String) As String
        Dim c As Char
        Dim retStr As String = ""
        Dim html As Boolean = False
        For Each c In str
            ' The "<" test runs before the append and the ">" test after it, so both brackets
            ' themselves are left out.
            If c.ToString = "<" Then
                html = True
            End If
            If Not html Then
                retStr += c.ToString
            End If
            If c.ToString = ">" Then
                html = False
            End If
        Next
        Return retStr
    End Function
    
    Public Function OdstranitFontZHTML(ByVal str As String) As String
        Dim sTextLowcase As String
        Dim iPos As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
			
        'lowcase
        While True
            ' The lowercased copy is rebuilt on every pass because the previous Remove shifted all
            ' later positions. Its indexes are then applied directly to str.
            sTextLowcase = str.ToLower
            iPos = sTextLowcase.IndexOf("font-family:")
            iStart = iPos
            If iPos = -1 Then
                Exit While
            End If
				
            Dim sChar As String = ""
            ' Scans from the marker to the first ";" or double quote, or to the end of the text.
            While True
                If iPos = sTextLowcase.Length Then
                    Exit While
                End If
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = """" Or sChar = ";" Then
                    Exit While
                End If
                iPos += 1
            End While
				
            ' A ";" is removed together with the declaration, but a double quote is kept. So
            ' style="color:red;font-family:Arial" becomes style="color:red;" and the attribute
            ' stays closed.
            If sChar = ";" Then
                iEnd = (iPos + 1)
            Else
                iEnd = iPos
            End If
				
            ' The marker contains none of the stop characters, so each pass removes at least the
            ' marker and the loop always ends.
            str = str.Remove(iStart, iEnd - iStart)
        End While
			
        'lowcase
        While True
            sTextLowcase = str.ToLower
            ' Removes the whole opening tag through its ">" and keeps the text after it, so "<font
            ' face="Arial">Text" becomes "Text". "face" must directly follow "<font " to match.
            iPos = sTextLowcase.IndexOf("<font face")
            iStart = iPos
            If iPos = -1 Then
                Exit While
            End If
				
            Dim sChar As String = ""
            While True
                If iPos = sTextLowcase.Length Then
                    Exit While
                End If
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = ">" Then
                    Exit While
                End If
                iPos += 1
            End While
				
            If sChar = ">" Then
                iEnd = (iPos + 1)
            Else
                iEnd = iPos
            End If
				
            str = str.Remove(iStart, iEnd - iStart)
        End While
			
        'lowcase
        While True
            sTextLowcase = str.ToLower
            ' Catches tags that start with the size attribute, such as "<font size=2 face=x>",
            ' which the face loop does not match.
            iPos = sTextLowcase.IndexOf("<font size")
            iStart = iPos
            If iPos = -1 Then
                Exit While
            End If
				
            Dim sChar As String = ""
            While True
                If iPos = sTextLowcase.Length Then
                    Exit While
                End If
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = ">" Then
                    Exit While
                End If
                iPos += 1
            End While
				
            If sChar = ">" Then
                iEnd = (iPos + 1)
            Else
                iEnd = iPos
            End If
				
            str = str.Remove(iStart, iEnd - iStart)
        End While
			
        ' Closing tags are removed after the opening ones, case-insensitively, whichever opening
        ' tag they belonged to.
        str = RegularExpressions.Regex.Replace(str, "</font>", "", RegularExpressions.RegexOptions.IgnoreCase)
			
        'lowcase
        While True
            sTextLowcase = str.ToLower
            ' Cuts each "@font-face" rule through its first "}". A rule with no "}" is cut to the
            ' end of the text.
            iPos = sTextLowcase.IndexOf("@font-face")
            iStart = iPos
            If iPos = -1 Then
                Exit While
            End If
				
            Dim sChar As String = ""
            While True
                If iPos = sTextLowcase.Length Then
                    Exit While
                End If
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = "}" Then
                    Exit While
                End If
                iPos += 1
            End While
				
            If sChar = "}" Then
                iEnd = (iPos + 1)
            Else
                iEnd = iPos
            End If
			
            str = str.Remove(iStart, iEnd - iStart)
        End While
			
        Return str
			
    End Function
    
End Class
End Namespace
