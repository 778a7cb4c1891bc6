Imports System.IO
Imports System.Drawing.Imaging

Namespace App.Imaging
Module ImageShrinker
    ''' <summary>
    ''' Writes source to target within the limits that are set (0 means no limit), in the given
    ''' format. One scale factor, never above 1, keeps the aspect ratio. A JPEG first lowers its
    ''' quality through codec; then the image shrinks step by step until the file fits. Throws
    ''' when the image can't be read or can't fit.
    ''' </summary>
    Public Sub Shrink(ByVal source As String, ByVal target As String, ByVal format As ImageFormat, ByVal codec As ImageCodecInfo, ByVal maxFileSize As Integer, ByVal maxWidth As Integer, ByVal maxHeight As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(target))

        Using img As Image = Image.FromFile(source)
            Dim scale As Double = 1
            If maxWidth > 0 Then scale = Math.Min(scale, maxWidth / img.Width)
            If maxHeight > 0 Then scale = Math.Min(scale, maxHeight / img.Height)

            ' An image that already meets every limit is written as it is.
            If scale = 1 AndAlso (maxFileSize = 0 OrElse FileLen(source) <= maxFileSize) Then
                File.Copy(source, target, True)
                Exit Sub
            End If

            Dim quality As Long = 90
            Do
                Dim width As Integer = CInt(img.Width * scale)
                Dim height As Integer = CInt(img.Height * scale)
                If width < 1 OrElse height < 1 Then
                    Throw New IOException(source & " can't be made smaller than " & maxFileSize & " bytes.")
                End If

                Using bmp As New Bitmap(img, width, height), ms As New MemoryStream()
                    If format.Equals(ImageFormat.Jpeg) Then
                        Dim params As New EncoderParameters(1)
                        params.Param(0) = New EncoderParameter(Encoder.Quality, quality)
                        bmp.Save(ms, codec, params)
                    Else
                        bmp.Save(ms, format)
                    End If

                    If maxFileSize = 0 OrElse ms.Length <= maxFileSize Then
                        File.WriteAllBytes(target, ms.ToArray())
                        Exit Sub
                    End If
                End Using

                If format.Equals(ImageFormat.Jpeg) AndAlso quality > 10 Then
                    quality -= 10
                Else
                    scale *= 0.9
                End If
            Loop
        End Using
    End Sub
End Module
End Namespace
