Imports System.IO

Namespace ZenvoTix

Public Class Foto_umisteni

    ''' <summary>
    ''' Items are appended, so calling this twice lists each placement twice. The values 0 to 8, not
    ''' the display text, identify the placement.
    ''' </summary>
    Public Sub NaplnitRozbalovaciSeznam(dd As Telerik.Web.UI.RadComboBox)

        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Na střed", eFotoUmisteni.Center))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Levý horní roh", eFotoUmisteni.TopLeft))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Nahoru na střed", eFotoUmisteni.TopCenter))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Pravý horní roh", eFotoUmisteni.TopRight))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Vlevo na střed", eFotoUmisteni.CenterLeft))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Vpravo na střed", eFotoUmisteni.CenterRight))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Spodní levý roh", eFotoUmisteni.BottomLeft))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Dolů na střed", eFotoUmisteni.BottomCenter))
        dd.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Spodní pravý roh", eFotoUmisteni.BottomRight))
    End Sub
End Class

End Namespace
Namespace ZenvoTix.DateTime




Friend Class DBDate

    Public Function DateToDBDate(ByVal d As System.DateTime) As String
        ' Parts are not zero-padded, so month 3 and minute 7 come out as "3" and "7".
        Return d.Year & "-" & d.Month & "-" & d.Day & " " & d.Hour & ":" & d.Minute & ":" & d.Second
    End Function

    Public Function DateFromDBDate(ByVal d As String) As System.DateTime

        Dim ds() As String = d.Split(" ")

        Dim day As String = ""
        Dim month As String = ""
        Dim year As String = ""
        Dim hour As String = ""
        Dim minute As String = ""
        Dim second As String = ""


        Dim dms() As String


        ' Dotted dates are read as day.month.year and slashed ones as month/day/year. Any other
        ' form leaves the parts empty, and the final constructor call then throws.
        If ds(0).ToString.Contains(".") Then
            dms = ds(0).Split(".")
            year = dms(2)
            month = dms(1)
            day = dms(0)
        ElseIf ds(0).ToString.Contains("/") Then
            dms = ds(0).Split("/")
            year = dms(2)
            month = dms(0)
            day = dms(1)
        End If



        ' A missing time part, or one with fewer than three fields, falls back to midnight.
        Try
            dms = ds(1).Split(":")
            hour = dms(0)
            minute = dms(1)
            second = dms(2)
        Catch

            hour = 0
            minute = 0
            second = 0
        End Try


        ' The string parts are converted to Integer implicitly, so a non-numeric part throws here.
        Return New System.DateTime(year, month, day, hour, minute, second)

    End Function


End Class

End Namespace
Namespace ZenvoTix


Public Class DecodeFile
    ''' <summary>
    ''' Rewrites the file in place. The input must be UTF-8, because a second run would read the
    ''' code page 1250 bytes as UTF-8.
    ''' </summary>
    Public Sub Main(ByVal FileName As String)
        Dim FileStreamVar As New FileStream(FileName, FileMode.Open)
        ' Create a BinaryReader object.
        Dim BinaryReaderVar As New BinaryReader(FileStreamVar)

        ' Read a file into buffer variable.
        Dim FileBuff(FileStreamVar.Length - 1) As Byte
        ' Reads until ReadByte throws at end of stream. The buffer is sized to the file length
        ' beforehand.
        Dim ByteReadCounter As Integer = 0
        While True
            Try
                FileBuff(ByteReadCounter) = BinaryReaderVar.ReadByte()
                ByteReadCounter = ByteReadCounter + 1
            Catch
                Exit While
            End Try
        End While
        ' Close the streams after finish the read.
        BinaryReaderVar.Close()
        FileStreamVar.Close()

        ' Convert 
        Dim WildBuff As Byte() = Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.GetEncoding(1250), FileBuff)


        ' Create FileStream variable to write to the text file.
        FileStreamVar = New FileStream(FileName, FileMode.Create)

        ' Create BinaryWriter object to write to the text file.
        Dim BinaryWriterVar As New BinaryWriter(FileStreamVar)

        ' Write to the text file.
        BinaryWriterVar.Write(WildBuff)

        ' Close the streams after finish the writing.
        BinaryWriterVar.Close()
        FileStreamVar.Close()
    End Sub

End Class


End Namespace
Namespace ZenvoTix
Public Class DirectoryDelete
    Public Sub Delete(ByVal sDirectory As String)
        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sDirectory)

        ' First, delete all subfolders in the current directory... 
        Try
            Dim d As System.IO.DirectoryInfo
            Dim dis As System.IO.DirectoryInfo() = di.GetDirectories

            For Each d In dis
                Try
                    ' Recursive call for each subdirectory.
                    TraverseDirectory(d)
                Catch ex As Exception
                    ' One failing subfolder ends the whole call, leaving this folder's files and
                    ' the folder itself in place.
                    Return
                End Try
            Next d
        Catch ex As Exception
            ' Can't get list of subfolders... 
        End Try

        ' Delete all files in the current directory... 
        CleanAllFilesInDirectory(di)

        ' And finally, if this directory is EMPTY, delete it. 
        Try
            Dim fis As System.IO.FileInfo() = di.GetFiles
            If fis.Length = 0 Then
                di.Delete()
            End If
        Catch ex As Exception
            ' Can't get a list of files 
        End Try
    End Sub

    ''' <summary>
    ''' Nothing here is guarded after the subfolder loop. Delete throws if a subfolder survived, and
    ''' that failure ends the caller's loop.
    ''' </summary>
    Private Sub TraverseDirectory(ByVal di As System.IO.DirectoryInfo)

        ' Find subfolders... 
        Try
            Dim d As System.IO.DirectoryInfo
            Dim dis As System.IO.DirectoryInfo() = di.GetDirectories

            For Each d In dis
                ' Recursive call for each subdirectory. 
                TraverseDirectory(d)
            Next d
        Catch ex As Exception
            ' Can't get list of subfolders... 
        End Try

        ' Delete all files in the current directory... 
        CleanAllFilesInDirectory(di)

        ' And finally, if this directory is EMPTY, delete it. 
        Dim fis As System.IO.FileInfo() = di.GetFiles
        If fis.Length = 0 Then
            di.Delete()
        End If
    End Sub

    Private Sub CleanAllFilesInDirectory(ByVal DirectoryToClean As System.IO.DirectoryInfo)

        ' Delete all files in the current directory... 
        Try
            Dim f As System.IO.FileInfo
            Dim fis As System.IO.FileInfo() = DirectoryToClean.GetFiles

            For Each f In fis
                ' Only files created more than one second ago are removed. A newer file stays, so
                ' its folder is not empty and is kept.
                If (f.CreationTime < Now.Subtract(New TimeSpan(0, 0, 1))) Then
                    f.IsReadOnly = False ' Remove read-only attribute (if any is set)... 
                    f.Delete()  ' ...and delete the file. 
                    System.Threading.Thread.Sleep(50)  ' ...wait 50 millseconds to note slow computer and allow other processes time to act.
                End If
            Next f
        Catch ex As Exception
            ' Can't get list of files in this folder. 
        End Try
    End Sub
End Class
End Namespace
