' Copies the images of a chosen folder into a working directory under the startup path and shows
' them twelve at a time in thumbnail controls. StartNo and EndNo hold the inclusive range of
' Imagenames on the current page, and image index i always goes to slot i Mod 12. Pressing
' thumbnails builds SelectedImages and the imagecollection hashtable. Saving writes each collected
' image as a JPEG into a second chosen folder. setvalues works out a resolution from the file name
' into resovalue, and the resize and save code reads it right after calling it.
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Image
Public Class Retrievefoto

    ''' <summary>
    ''' Twelve slots (indices 0 to 11), filled in Load in designer order, so slot k shows the images
    ''' whose index Mod 12 equals k.
    ''' </summary>
    Dim ImageThumpNails(11) As TellerImageThumpnail
    Dim Dirpath As String
    Dim imagename As String
    Dim selectedimage As String
    ''' <summary>
    ''' File names of the copied images in directory order; paging indexes into this list.
    ''' </summary>
    Dim Imagenames As New ArrayList
    ''' <summary>
    ''' Names the user has selected; it is used to restore checkmarks after paging or saving.
    ''' </summary>
    Dim SelectedImages As New ArrayList
    ''' <summary>
    ''' Output of setvalues, read by its callers right after the call to set the bitmap DPI.
    ''' </summary>
    Dim resovalue As Integer
    ''' <summary>
    ''' Inclusive bounds in Imagenames of the page on screen; showimage updates EndNo, and the page
    ''' buttons update both.
    ''' </summary>
    Dim StartNo, EndNo As Integer
    Dim tempfile As Bitmap
    Dim bmp As Bitmap
    Dim orginal As Bitmap
    Dim ms As MemoryStream
    ''' <summary>
    ''' Keyed by the file name in the copy directory; each value is an imageretreive holding the
    ''' target save name and the resolution label text.
    ''' </summary>
    Dim imagecollection As New Hashtable
    Dim objimg As imageretreive
    Dim index(1) As Integer

    Dim imgselect As Boolean = False

    'copy path 
    Dim Copypath = Application.StartupPath & "\copyfiles\"

    Dim UC1 As String
    Dim UC2 As String


    ''' <summary>
    ''' EndNo starts at 11 to match a full first page. The copy directory must exist before any load
    ''' copies into it or deletes from it.
    ''' </summary>
    Private Sub FrmRetrievefoto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        EndNo = 11

        'check if directory of copy exists
        If System.IO.Directory.Exists(CStr(Copypath)) = False Then

            System.IO.Directory.CreateDirectory(CStr(Copypath))

        End If

        'fill array of imagethumpnail
        ImageThumpNails(0) = TellerImageThumpnail1
        ImageThumpNails(1) = TellerImageThumpnail2
        ImageThumpNails(2) = TellerImageThumpnail3
        ImageThumpNails(3) = TellerImageThumpnail4
        ImageThumpNails(4) = TellerImageThumpnail5
        ImageThumpNails(5) = TellerImageThumpnail6
        ImageThumpNails(6) = TellerImageThumpnail7
        ImageThumpNails(7) = TellerImageThumpnail8
        ImageThumpNails(8) = TellerImageThumpnail9
        ImageThumpNails(9) = TellerImageThumpnail10
        ImageThumpNails(10) = TellerImageThumpnail11
        ImageThumpNails(11) = TellerImageThumpnail12

    End Sub

    ''' <summary>
    ''' Loads each image from the copy directory into slot a Mod 12, then blanks the rest of the
    ''' twelve slots. For 15 images, page 2 is FirstNo 12 and LastNo 14: slots 0 to 2 are filled and
    ''' indices 15 to 23 clear slots 3 to 11.
    ''' </summary>
    Private Sub showimage(ByVal images As ArrayList, ByVal FirstNo As Integer, ByVal LastNo As Integer)

        For a As Integer = FirstNo To LastNo

            Dim k As Integer = a Mod 12

            If a <= LastNo Then

                ms = New MemoryStream(File.ReadAllBytes(Copypath & images.Item(a)))

                tempfile = Bitmap.FromStream(ms)
                orginal = CType(tempfile.Clone, Bitmap)
                ' The caption is cleared before the picture is assigned, and the new name is set
                ' afterwards.
                ImageThumpNails(k).PictureName1 = ""

                ImageThumpNails(k).Picture = orginal
                ' Picture keeps its own copy, so the loaded bitmaps are released here.
                orginal.Dispose()
                tempfile.Dispose()
                ImageThumpNails(k).PictureName1 = getactualimagename(images.Item(a))
                ImageThumpNails(k).PictureName = images.Item(a)

            Else

                Exit For


            End If
            ImageThumpNails(k).Selected = False

        Next

        For b As Integer = LastNo + 1 To FirstNo + 11

            Dim k As Integer = b Mod 12
            ImageThumpNails(k).PictureName1 = ""

            ImageThumpNails(k).Picture = Nothing
            ImageThumpNails(k).PictureName = Nothing


        Next

        EndNo = LastNo


    End Sub
    ''' <summary>
    ''' Returns the text after the last backslash. InStrRev is 1-based, so its result is already the
    ''' start index for Substring. With no backslash it returns 0, and the whole string comes back.
    ''' </summary>
    Public Function getactualimagename(ByVal s As String) As String

        Return s.Substring(InStrRev(s, "\", , CompareMethod.Binary), s.Length - InStrRev(s, "\", , CompareMethod.Binary))


    End Function

    ''' <summary>
    ''' Toggles a thumbnail in SelectedImages and imagecollection while select-all mode is off. In
    ''' select-all mode only the save button is enabled. Deselecting exits early, so it leaves the
    ''' save button as it was.
    ''' </summary>
    Private Sub TellerImageThumpnail1_Press(ByVal uc As TellerImageThumpnail, ByVal Selected As Boolean, ByVal Text As String, ByVal newname As String) Handles TellerImageThumpnail1.Press, TellerImageThumpnail2.Press, TellerImageThumpnail3.Press, TellerImageThumpnail4.Press, TellerImageThumpnail5.Press, TellerImageThumpnail6.Press, TellerImageThumpnail7.Press, TellerImageThumpnail8.Press, TellerImageThumpnail9.Press, TellerImageThumpnail10.Press, TellerImageThumpnail11.Press, TellerImageThumpnail12.Press



        If Configuration.selectall = False Then
            If SelectedImages.Contains(Text) Then
                SelectedImages.Remove(Text)
                imagecollection.Remove(Text)
                Exit Sub

            Else
                SelectedImages.Add(Text)
                Dim tempimg As Bitmap
                Dim e As New Rectangle
                Dim tempfile2 As Bitmap
                setvalues(Text)
                assignobj(Text)
                imagecollection.Add(Text, objimg)
                ' For a newly selected thumbnail, the ImageBox is redrawn from the copied file at
                ' the resolution that setvalues derived.
                If uc.Selected = True Then

                    setvalues(Text)

                    ms = New MemoryStream(File.ReadAllBytes(Copypath & "\" & Text))
                    tempfile2 = Bitmap.FromStream(ms)
                    tempfile2.SetResolution(resovalue, resovalue)

                    Dim org As Bitmap = New Bitmap(tempfile2, tempfile2.Width, tempfile2.Height)

                    ' Scales by the larger of the width and height ratios so the image fits the
                    ' box with its aspect kept. 1200x600 into a 300x200 box gives Ratio 4 and a
                    ' 300x150 result.
                    Dim Ratio As Single = CSng(Math.Max(org.Width / uc.ImageBox.Width, org.Height / uc.ImageBox.Height))

                    tempimg = New Bitmap(CInt(org.Width / Ratio), CInt(org.Height / Ratio))
                    Dim g As Graphics = Graphics.FromImage(tempimg)
                    e = New Rectangle(0, 0, CInt(org.Width / Ratio), CInt(org.Height / Ratio))
                    g.DrawImage(org, e, 0, 0, org.Width, org.Height, GraphicsUnit.Pixel)
                    uc.ImageBox.Image = tempimg

                End If
            End If

        End If
        Buttsave.Enabled = True

    End Sub


    ''' <summary>
    ''' Reloads the copied file into bmp and sets resovalue. Where the name has an underscore and
    ''' the text after the last one starts with digits before a 'c' or a '.', that number is used;
    ''' otherwise the bitmap's horizontal DPI is used. Only the numeric case writes Lblorgreso.
    ''' </summary>
    Private Sub setvalues(ByVal text As String)

        ms = New MemoryStream(File.ReadAllBytes(Copypath & "\" & text))

        'load bmp
        bmp = Bitmap.FromStream(ms)

        'set image name
        imagename = text


        Dim s As String

        'check 
        If imagename.Contains("_") = True Then

            'get name till extension
            s = imagename.Substring(InStrRev(imagename, "_", , CompareMethod.Binary), imagename.Length - InStrRev(imagename, "_", , CompareMethod.Binary))
            ' Example: "scan_300c.jpg" gives "300c.jpg" after the last underscore, then "300c",
            ' then "300", so resovalue is 300 and the label shows 300. A value above 350 blanks
            ' the label but still sets resovalue.
            Dim str() = s.Split(CChar("."))

            Dim st = str(0)
            'get resolution
            Dim b() = st.Split(CChar("c"))

            'check if value is numeric
            If IsNumeric(b(0)) = True Then

                resovalue = CInt(b(0))

                'Display only resolution
                If b(0) > 350 Then

                    Lblorgreso.Text = ""

                Else

                    Lblorgreso.Text = resovalue
                End If

                'check if image has resolution
            Else

                resovalue = bmp.HorizontalResolution

            End If

            'if underscore not there
        Else

            resovalue = bmp.HorizontalResolution

            Dim xInch As Single = bmp.Width / resovalue
            Dim yInch As Single = bmp.Height / resovalue

        End If

    End Sub



    ''' <summary>
    ''' Builds the hashtable value for one image. orgreso captures Lblorgreso as the last setvalues
    ''' call left it.
    ''' </summary>
    Private Sub assignobj(ByVal NewImageName As String)

        objimg = New imageretreive

        objimg.imagename = NewImageName
        objimg.orgreso = Lblorgreso.Text

    End Sub


    ''' <summary>
    ''' Resets paging to the first page before loading the new folder.
    ''' </summary>
    Private Sub Buttbrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Buttbrowse.Click

        selectedimage = Nothing
        StartNo = 0
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then

            Textpath.Text = FolderBrowserDialog1.SelectedPath
            DirListBox1.Path = FolderBrowserDialog1.SelectedPath

            LoadImages()


        End If

    End Sub


    ''' <summary>
    ''' Marks thumbnails whose names are in List. Others are cleared only when List is empty, so a
    ''' non-empty list never unchecks anything.
    ''' </summary>
    Public Sub SelectionAsInList(ByVal List As ArrayList)


        For Each uc As TellerImageThumpnail In ImageThumpNails


            If List.Contains(uc.PictureName) Then
                uc.Selected = True

            Else

                If List.Count = 0 Then
                    uc.Selected = False
                End If


            End If


        Next

    End Sub

    ''' <summary>
    ''' Select-all mode: recopies the whole folder and puts every image into imagecollection and
    ''' SelectedImages. The cleanup must come first, because AddtoHashTable uses Hashtable.Add,
    ''' which throws on a key that is already present.
    ''' </summary>
    Private Sub SaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtAll.Click
        Configuration.selectall = True
        ClearCopyPath()
        clearArrayList()


        AddtoImages(DirListBox1.Path)
        AddtoHashTable()

        ' Redraws the current page range through ChangeToOrignal so the thumbnails show at their
        ' derived resolution.
        For i As Integer = StartNo To EndNo

            ChangeToOrignal(CStr(Imagenames(i)), ImageThumpNails(i Mod 12))


        Next

        MakeSelectionAsInList(Imagenames, True)
        Buttsave.Enabled = True
    End Sub


    ''' <summary>
    ''' Unlike SelectionAsInList, names outside a non-empty List get the opposite of Check. An empty
    ''' List gives every slot Check.
    ''' </summary>
    Public Sub MakeSelectionAsInList(ByVal List As ArrayList, ByVal Check As Boolean)


        For Each uc As TellerImageThumpnail In ImageThumpNails


            If List.Contains(uc.PictureName) Then
                uc.Selected = Check

            ElseIf List.Count = 0 Then
                uc.Selected = Check

            Else

                uc.Selected = Not (Check)
            End If

        Next

    End Sub


    Private Sub Buttcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buttcancel.Click

        Close()

    End Sub



    ''' <summary>
    ''' Reloads from the directory the user clicked, then redraws the StartNo to EndNo range at the
    ''' derived resolution.
    ''' </summary>
    Private Sub DirListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DirListBox1.MouseUp

        Textpath.Text = CStr(DirListBox1.SelectedItem)

        LoadImages()


        If (Imagenames.Count > 0) Then

            For i As Integer = StartNo To EndNo

                ChangeToOrignal(CStr(Imagenames(i)), ImageThumpNails(i Mod 12))


            Next

        End If


    End Sub

    ''' <summary>
    ''' Saving needs at least one collected image. After a confirmed save the collections are
    ''' cleared, so the final SelectionAsInList call unchecks every thumbnail. If the dialog is
    ''' cancelled, it reapplies the current selection.
    ''' </summary>
    Private Sub SaveFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Buttsave.Click

        If imagecollection.Count > 0 Then

            If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then


                SaveImages()
                clearArrayList()
                Configuration.selectall = False


            End If


        Else

            MsgBox("Please select an image")
            Exit Sub

        End If

        SelectionAsInList(SelectedImages)
    End Sub


    Private Sub clearArrayList()

        imagecollection.Clear()
        SelectedImages.Clear()
        Imagenames.Clear()

    End Sub


    ''' <summary>
    ''' Empties the copy directory. AddtoImages copies without overwrite, which throws if a file of
    ''' the same name is still there.
    ''' </summary>
    Public Sub ClearCopyPath()


        If Directory.GetFiles(CStr(Copypath)).Length > 0 Then

            For Each file As String In Directory.GetFiles(CStr(Copypath))


                System.IO.File.Delete(file)

            Next

        End If


    End Sub


    ''' <summary>
    ''' Only the top-level files of Imagepath are scanned. Each accepted file is copied, run through
    ''' setvalues, and appended to Imagenames. ButtAll is enabled once any image is found.
    ''' </summary>
    Public Sub AddtoImages(ByVal Imagepath As String)

        For Each imagefiles As String In Directory.GetFiles(Imagepath)


            Dim files As New FileInfo(imagefiles)

            Dim shortname As String = System.IO.Path.GetFileName(imagefiles)

            ' .bmp, .jpeg, .jpg, .tif and .tiff match in any case.
            If (files.Extension.ToLower = ".bmp" Or files.Extension.ToLower = ".jpeg" Or files.Extension.ToLower = ".jpg" Or files.Extension.ToLower = ".tif") Or files.Extension.ToLower = ".tiff" Then

                files.CopyTo(CStr(Copypath & shortname))
                setvalues(shortname)


                'add to name array
                Imagenames.Add(shortname)

                If Not ButtAll.Enabled Then
                    ButtAll.Enabled = True

                End If

            End If

        Next




    End Sub

    ''' <summary>
    ''' Clears all state and shows the first page: 5 images show indices 0 to 4, and 30 images show
    ''' 0 to 11.
    ''' </summary>
    Public Sub LoadImages()
        ClearCopyPath()
        clearArrayList()
        Buttsave.Enabled = False
        ButtAll.Enabled = False

        AddtoImages(DirListBox1.Path)

        If (Imagenames.Count > 0) Then
            showimage(Imagenames, 0, Math.Min(11, Imagenames.Count - 1))

        Else
            ' No images: every slot is blanked, as the copies behind them are deleted.
            showimage(Imagenames, 0, -1)
        End If

    End Sub

    ''' <summary>
    ''' Writes every collected image as JPEG to the chosen folder under its stored name. Hashtable
    ''' key order is not defined, so the write order is not fixed.
    ''' </summary>
    Public Sub SaveImages()


        Dim s As String
        If (imagecollection.Count > 0) Then

            For Each ImageName As String In imagecollection.Keys


                ms = New MemoryStream(File.ReadAllBytes(Copypath & "\" & ImageName))

                bmp = Bitmap.FromStream(ms)

                s = FolderBrowserDialog1.SelectedPath & "\" & imagecollection.Item(ImageName).imagename

                ' setvalues reloads bmp from the same copy and refreshes resovalue for this image
                ' before the DPI is applied.
                setvalues(ImageName)


                bmp.SetResolution(resovalue, resovalue)

                Dim k As Integer = 1
                Dim m As String
                Dim v() As String

                ' On a name clash, the counter is appended to the stored name's base with the
                ' copied file's extension. If "scan.jpg" exists, it tries "scan1.jpg", then
                ' "scan2.jpg", and so on.
                While (File.Exists(s) = True)

                    m = Path.GetExtension(ImageName)

                    v = New String() {FolderBrowserDialog1.SelectedPath, "\", Path.GetFileNameWithoutExtension(imagecollection.Item(ImageName).imagename), k, m}

                    s = String.Concat(v)

                    k += 1

                End While

                bmp.Save(Path.GetFullPath(s), Imaging.ImageFormat.Jpeg)


            Next

            MsgBox("saved")

        End If


    End Sub


    ''' <summary>
    ''' Every listed image becomes selected, with a fresh imageretreive for each.
    ''' </summary>
    Public Sub AddtoHashTable()

        For i As Integer = 0 To Imagenames.Count - 1

            assignobj(CStr(Imagenames(i)))

            imagecollection.Add(Imagenames(i), objimg)
            SelectedImages.Add(Imagenames(i))

        Next

    End Sub


    ''' <summary>
    ''' A rename raised by a thumbnail changes the target save name only if that image is already
    ''' collected; renames of unselected images are dropped.
    ''' </summary>
    Private Sub ChangeImagename(ByVal NewName As String, ByVal OldName As String) Handles TellerImageThumpnail1.AddImages, TellerImageThumpnail2.AddImages, TellerImageThumpnail3.AddImages, TellerImageThumpnail4.AddImages, TellerImageThumpnail5.AddImages, TellerImageThumpnail6.AddImages, TellerImageThumpnail7.AddImages, TellerImageThumpnail8.AddImages, TellerImageThumpnail9.AddImages, TellerImageThumpnail10.AddImages, TellerImageThumpnail11.AddImages, TellerImageThumpnail12.AddImages

        If imagecollection.ContainsKey(OldName) Then

            imagecollection.Item(OldName).imagename = NewName

        End If


    End Sub

    ''' <summary>
    ''' Redraws one thumbnail from its copied file, scaled to fit the ImageBox at the derived
    ''' resolution. The old box image is disposed only after the new one is assigned, so the box
    ''' never holds a disposed image.
    ''' </summary>
    Public Sub ChangeToOrignal(ByVal ImageName As String, ByVal uc As TellerImageThumpnail)

        setvalues(ImageName)

        ms = New MemoryStream(File.ReadAllBytes(Copypath & "\" & ImageName))

        Dim img As Bitmap = Bitmap.FromStream(ms)
        img.SetResolution(resovalue, resovalue)

        Dim org As Bitmap = New Bitmap(img, img.Width, img.Height)
        Dim temp As Bitmap
        Dim Ratio As Single = CSng(Math.Max(org.Width / uc.ImageBox.Width, org.Height / uc.ImageBox.Height))
        temp = New Bitmap(CInt(org.Width / Ratio), CInt(org.Height / Ratio))
        Dim g As Graphics = Graphics.FromImage(temp)
        Dim e As New Rectangle(0, 0, CInt(org.Width / Ratio), CInt(org.Height / Ratio))
        g.DrawImage(org, e, 0, 0, org.Width, org.Height, GraphicsUnit.Pixel)
        Dim previous As Image = uc.ImageBox.Image
        uc.ImageBox.Image = temp
        If Not previous Is Nothing Then previous.Dispose()
        g.Dispose()
        org.Dispose()
        img.Dispose()

    End Sub


    ''' <summary>
    ''' Previous page. With 30 images and StartNo 24, EndNo becomes 23 and StartNo 12. From StartNo
    ''' 12, both reset to 0 and 11, then EndNo is clamped to the last index.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

        If EndNo > 1 Then

            EndNo = StartNo - 1

        End If

        If StartNo - 12 <= 0 Then
            StartNo = 0
            EndNo = 11
        Else

            StartNo = StartNo - 12

        End If

        If EndNo > Imagenames.Count - 1 Then
            EndNo = Imagenames.Count - 1
        End If

        If StartNo <= EndNo Then

            showimage(Imagenames, StartNo, EndNo)

        End If
        For i As Integer = StartNo To EndNo

            ChangeToOrignal(CStr(Imagenames(i)), ImageThumpNails(i Mod 12))


        Next

        SelectionAsInList(SelectedImages)

    End Sub

    ''' <summary>
    ''' Next page. With 30 images on page 0 to 11, StartNo becomes 12 and EndNo 23, then 24 and 29.
    ''' On the last page the same range is drawn again.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

        ImageThumpNails(0).TextBox1.Visible = False

        ' On the last page StartNo stays at that page's start.
        If EndNo + 1 < Imagenames.Count Then StartNo = EndNo + 1


        If EndNo + 12 >= Imagenames.Count Then
            EndNo = Imagenames.Count - 1
        Else

            EndNo = EndNo + 12

        End If

        ' An empty range, where StartNo is one past EndNo, is not drawn.
        If StartNo - 1 <> EndNo Then

            showimage(Imagenames, StartNo, EndNo)

        End If

        For i As Integer = StartNo To EndNo

            ChangeToOrignal(CStr(Imagenames(i)), ImageThumpNails(i Mod 12))


        Next

        SelectionAsInList(SelectedImages)


    End Sub


End Class
