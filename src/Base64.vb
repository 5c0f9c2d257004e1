''' <summary>
''' Turns an image file into a JPEG data URI holding a 145 by 145 thumbnail. A trailing
''' four-character extension is removed from the path first. Then .jpg, .png, .bmp and .gif are
''' tried in that order. An empty string is returned when none of them exists or when loading or
''' encoding fails.
''' </summary>
Module Base64
    Public Function ImgToBase64(rutaimg As String) As String
        ' Paths such as "foto.png" lose their extension here, so the lookup below can still find
        ' "foto.jpg". The path needs at least four characters, because this check runs before the
        ' Try.
        If rutaimg.Substring(rutaimg.Length - 4, 1) = "." Then
            rutaimg = rutaimg.Substring(0, rutaimg.Length - 4)
        End If
        Dim extim As String = ""
        If IO.File.Exists(rutaimg & ".jpg") Then
            extim = ".jpg"
        ElseIf IO.File.Exists(rutaimg & ".png") Then
            extim = ".png"
        ElseIf IO.File.Exists(rutaimg & ".bmp") Then
            extim = ".bmp"
        ElseIf IO.File.Exists(rutaimg & ".gif") Then
            extim = ".gif"
        Else
            Return ""
        End If

        Try
            ' The Bitmap is built from an in-memory copy of the bytes, so the file on disk is not
            ' held open while the image is in use.
            Using bmp As Bitmap = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(rutaimg & extim)))
                ' The thumbnail is always exactly 145 by 145, so images that are not square are
                ' stretched.
                Using ret As Bitmap = bmp.GetThumbnailImage(145, 145, Nothing, System.IntPtr.Zero), ms = New IO.MemoryStream()
                    ret.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Dim byteImage As String = Convert.ToBase64String(ms.ToArray())
                    Return "data:Image/jpg;base64," & byteImage
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try

    End Function
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function
End Module
