Imports System.IO

''' <summary>
''' Makes the small cached copies of large photos that the upload window shows as thumbnails.
''' </summary>
Public Class reduce

    ''' <summary>
    ''' Writes the source image scaled by factor (0.33 gives a third of each side) to target, in
    ''' the source's own format. The source is read into memory, so it is not kept open; the
    ''' target goes through GetFullPath because GDI+ opens it itself, without MONO_IOMAP's mapping
    ''' of the callers' backslashes.
    ''' </summary>
    Public Sub reducefile(ByVal source As String, ByVal target As String, ByVal factor As Double)
        Using ms As New MemoryStream(File.ReadAllBytes(source))
            Using img As Image = Image.FromStream(ms)
                Dim width As Integer = Math.Max(1, CInt(img.Width * factor))
                Dim height As Integer = Math.Max(1, CInt(img.Height * factor))
                Using small As New Bitmap(img, width, height)
                    small.Save(Path.GetFullPath(target), img.RawFormat)
                End Using
            End Using
        End Using
    End Sub
End Class
