Imports System.IO
Imports System.Drawing.Graphics
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace ZenvoTix.Images
''' <summary>
''' Reads a source image from Path and writes the result into PathSave as SaveFileName plus an
''' extension.
''' </summary>
Public Class Images
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Chooses one of three modes by which size is zero. iWidth 0 scales to iHeight and keeps the
    ''' aspect ratio. iHeight 0 scales to iWidth and keeps it. Both positive stretches the image to
    ''' exactly iWidth by iHeight. Each mode leaves the other zero untouched, so for such input only
    ''' one block runs. Negative sizes match no block and write nothing. lKvalita is the JPEG
    ''' quality.
    ''' </summary>
    Public Sub SaveFoto(ByVal Path As String, ByVal PathSave As String, _
                        ByVal OriginalFile As String, ByVal SaveFileName As String, _
                        ByVal iWidth As Integer, ByVal iHeight As Integer, _
                        ByVal lKvalita As Integer, Optional ByVal sExt As String = "jpg")

        Path = Path.Replace("\\", "\")
        ' libgdiplus opens and saves files by their native path, which MONO_IOMAP does not map.
        Dim sep As String = IO.Path.DirectorySeparatorChar
        Path = Path.Replace("\", sep) : PathSave = PathSave.Replace("\", sep)
        ' The extension is normalised, so ".PNG" becomes "png". Only "jpg" and "png" produce a
        ' file. The source is opened under its lower-cased name, so on a case-sensitive file
        ' system it must be stored that way.
        sExt = sExt.Replace(".", "")
        sExt = sExt.ToLower
        OriginalFile = OriginalFile.ToLower

        ' Creates PathSave and any missing parents, and does nothing if it already exists.
        Directory.CreateDirectory(PathSave)

        If iWidth = 0 Then
            Dim obrP As Bitmap
            obrP = New Bitmap(Path & sep & OriginalFile)
            Dim width, height As Integer
            width = obrP.Width
            height = obrP.Height

            ' The target height is clamped to the source height, so this mode only shrinks the
            ' image.
            If height < iHeight Then iHeight = height

            ' The new width keeps the aspect ratio. For a 1000×800 source and iHeight 400, one
            ' percent of height is 8 and the reduction is 100 - 50 = 50 percent. One percent of
            ' width is 10, so vel1 = 1000 - 500 = 500 and the output is 500×400. The Double is
            ' rounded to an Integer on assignment.
            Dim onePercentHeight As Double = height / 100
            Dim prevel_procent As Double = 100 - (iHeight / onePercentHeight)
            Dim onePercentWidth As Double = width / 100
            Dim dif1 As Double = prevel_procent * onePercentWidth
            Dim vel1 As Integer = width - dif1
            Dim obrazek As Bitmap
            Dim newSize1 As New Size(vel1, iHeight)

            ' The first Bitmap only supplies the dimensions. The file is opened again for the
            ' resize, which New Bitmap(image, size) performs.
            obrP.Dispose()

            obrazek = New Bitmap(Path & sep & OriginalFile)
            Dim newImg As Bitmap
            Dim newGr1 As Graphics = Graphics.FromImage(obrazek)
            newImg = New Bitmap(obrazek, newSize1)

            Dim parametry As New EncoderParameters()
            Dim param As EncoderParameter = New EncoderParameter(Encoder.Quality, lKvalita)
            parametry.Param(0) = param

            Dim CodecInfo() As ImageCodecInfo
            CodecInfo = ImageCodecInfo.GetImageEncoders()

            ' The first installed encoder is the fallback, and the loop replaces it with the one
            ' whose FormatDescription is exactly "JPEG". If none matches, the .jpg file is written
            ' with whichever encoder came first.
            Dim InfoObrazuJPEG As ImageCodecInfo = CodecInfo(0)
            Dim c As Integer

            For c = 0 To CodecInfo.Length - 1
                If CodecInfo(c).FormatDescription.Equals("JPEG") Then
                    InfoObrazuJPEG = CodecInfo(c)
                    Exit For
                End If
            Next c

            ' Disposing the source releases GDI+'s hold on the file before the output is written.
            obrazek.Dispose()
            newGr1.Dispose()

            If sExt = "jpg" Then
                newImg.Save(PathSave & sep & SaveFileName & ".jpg", InfoObrazuJPEG, parametry)
            ElseIf sExt = "png" Then
                newImg.Save(PathSave & sep & SaveFileName & ".png", ImageFormat.Png)
            End If
            newImg.Dispose()
        End If

        If iHeight = 0 Then
            Dim obrP As Bitmap
            Dim Original As String = Path & sep & OriginalFile
            obrP = New Bitmap(Original)

            Dim obr As Bitmap
            obr = New Bitmap(Path & sep & OriginalFile)
            Dim width, height As Integer
            width = obr.Width
            height = obr.Height

            If width < iWidth Then iWidth = width

            ' This mirrors the height mode. A 1000×800 source with iWidth 250 gives a 75 percent
            ' reduction, a height of 800 - 600 = 200, and output of 250×200.
            Dim onePercentWidth As Double = width / 100
            Dim prevel_procent As Double = 100 - (iWidth / onePercentWidth)
            Dim onePercentHeight As Double = height / 100
            Dim dif1 As Double = prevel_procent * onePercentHeight
            Dim vel1 As Integer = height - dif1

            obr.Dispose()

            Dim obrazek As Bitmap
            Dim newSize1 As New Size(iWidth, vel1)

            obrazek = New Bitmap(Path & sep & OriginalFile)
            Dim newImg As Bitmap
            Dim newGr1 As Graphics = Graphics.FromImage(obrazek)
            newImg = New Bitmap(obrazek, newSize1)

            Dim parametry As New EncoderParameters()
            Dim param As EncoderParameter = New EncoderParameter(Encoder.Quality, lKvalita)
            parametry.Param(0) = param

            Dim CodecInfo() As ImageCodecInfo
            CodecInfo = ImageCodecInfo.GetImageEncoders()

            Dim InfoObrazuJPEG As ImageCodecInfo = CodecInfo(0)
            Dim c As Integer

            For c = 0 To CodecInfo.Length - 1
                If CodecInfo(c).FormatDescription.Equals("JPEG") Then
                    InfoObrazuJPEG = CodecInfo(c)
                    Exit For
                End If
            Next c

            obrazek.Dispose()
            newGr1.Dispose()
            obrP.Dispose()

            If sExt = "jpg" Then
                newImg.Save(PathSave & sep & SaveFileName & ".jpg", InfoObrazuJPEG, parametry)
            ElseIf sExt = "png" Then
                ' File.Delete does nothing when the file is absent, and the folder exists from
                ' CreateDirectory above.
                IO.File.Delete(PathSave & sep & SaveFileName & ".png")
                newImg.Save(PathSave & sep & SaveFileName & ".png", ImageFormat.Png)
            End If
            newImg.Dispose()
        End If

        If iWidth > 0 And iHeight > 0 Then
            Dim obrP As Bitmap
            Dim Original As String = Path & sep & OriginalFile
            obrP = New Bitmap(Original)
            obrP.Dispose()

            Dim obrazek As Bitmap
            ' Both sizes are given, so the image is stretched to them and the aspect ratio is not
            ' kept.
            Dim newSize1 As New Size(iWidth, iHeight)

            obrazek = New Bitmap(Path & sep & OriginalFile)
            Dim newImg As Bitmap
            Dim newGr1 As Graphics = Graphics.FromImage(obrazek)
            newImg = New Bitmap(obrazek, newSize1)

            Dim parametry As New EncoderParameters()
            Dim param As EncoderParameter = New EncoderParameter(Encoder.Quality, lKvalita)
            parametry.Param(0) = param

            Dim CodecInfo() As ImageCodecInfo
            CodecInfo = ImageCodecInfo.GetImageEncoders()

            Dim InfoObrazuJPEG As ImageCodecInfo = CodecInfo(0)
            Dim c As Integer

            For c = 0 To CodecInfo.Length - 1
                If CodecInfo(c).FormatDescription.Equals("JPEG") Then
                    InfoObrazuJPEG = CodecInfo(c)
                    Exit For
                End If
            Next c

            obrazek.Dispose()
            newGr1.Dispose()

            If sExt = "jpg" Then
                newImg.Save(PathSave & sep & SaveFileName & ".jpg", InfoObrazuJPEG, parametry)
            ElseIf sExt = "png" Then
                newImg.Save(PathSave & sep & SaveFileName & ".png", ImageFormat.Png)
            End If
            newImg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Cuts the rectangle from (iLeft, iTop) to (iRight, iBottom) out of the source. With left 10,
    ''' top 20, right 110 and bottom 70, the output is 100×50 pixels copied from (10, 20). iRight
    ''' must exceed iLeft and iBottom exceed iTop, or the Bitmap constructor throws. Paths are
    ''' joined with a literal backslash, and PathSave is not created here.
    ''' </summary>
    Public Sub CropImage(ByVal Path As String, ByVal PathSave As String, _
                         ByVal OriginalFile As String, ByVal SaveFileName As String, _
                         ByVal iTop As Int16, ByVal iLeft As Int16, _
                         ByVal iRight As Int16, ByVal iBottom As Int16, _
                         Optional ByVal sExt As String = "jpg")

        Path = Path.Replace("\\", "\")
        sExt = sExt.Replace(".", "")
        sExt = sExt.ToLower
        OriginalFile = OriginalFile.ToLower


        Dim startPoint As Point = New Point(iLeft, iTop)
        Dim endPoint As Point = New Point(iRight, iBottom)

        Dim originalImage As Bitmap = New Bitmap(Path & "\" & OriginalFile)

        Dim croppedImage As New Bitmap(endPoint.X - startPoint.X, endPoint.Y - startPoint.Y)
        Dim gr As Graphics = Graphics.FromImage(croppedImage)

        gr.DrawImage(originalImage, New Rectangle(0, 0, croppedImage.Width, croppedImage.Height), startPoint.X, startPoint.Y, croppedImage.Width, croppedImage.Height, GraphicsUnit.Pixel)

        ' JPEG output uses a fixed quality of 80, and any extension other than jpg or png writes
        ' nothing.
        If sExt = "jpg" Then
            Dim parametry As New EncoderParameters()
            Dim param As EncoderParameter = New EncoderParameter(Encoder.Quality, 80L)
            parametry.Param(0) = param

            Dim CodecInfo() As ImageCodecInfo
            CodecInfo = ImageCodecInfo.GetImageEncoders()

            Dim InfoObrazuJPEG As ImageCodecInfo = CodecInfo(0)
            Dim c As Integer

            For c = 0 To CodecInfo.Length - 1
                If CodecInfo(c).FormatDescription.Equals("JPEG") Then
                    InfoObrazuJPEG = CodecInfo(c)
                    Exit For
                End If
            Next c

            Dim outputfile As String = PathSave & "\" & SaveFileName & "." & sExt
            croppedImage.Save(outputfile, InfoObrazuJPEG, parametry)
        ElseIf sExt = "png" Then
            Dim outputfile As String = PathSave & "\" & SaveFileName & "." & sExt
            croppedImage.Save(outputfile, ImageFormat.Png)
        End If

        originalImage.Dispose()
        croppedImage.Dispose()
        gr.Dispose()

        ' Removes a file named temp with the same extension from the target folder, and ignores
        ' any error from the delete.
        Try
            IO.File.Delete(PathSave & "\" & "temp." & sExt)
        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
