' A user control that shows a thumbnail picture above a name label, a second label and a hidden
' rename text box. Setting Picture draws the image into a new bitmap held by the control and
' disposes the bitmap it showed before. A click on any part toggles the selection, stores the name
' in Configuration.Lastimagename and raises Press, unless Configuration.processstart is set. A
' hover stores the name the same way and raises over. A double-click on the second label opens the
' text box, and when the box validates, AddImages is raised with its text and the stored name.
Imports System.ComponentModel

''' <summary>
''' Display control for thumbnails including the image and text under it
''' </summary>
<DefaultEvent("Press")> _
<ToolboxBitmap(GetType(PictureBox))> _
Public Class TellerImageThumpnail
    Public Event Press(ByVal uc As TellerImageThumpnail, ByVal Selected As Boolean, ByVal Text As String, ByVal newname As String)
    Public Event over(ByVal Text As String)
    Public Event AddImages(ByVal imagename As String, ByVal lastname As String)
    Private IsSelected As Boolean = False
    Private selectall As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' sets the image
    ''' </summary>
    <Description("Sets the image"), Category("Appearance"), DefaultValue(GetType(Image), "")> _
    Public WriteOnly Property Picture() As Image
        Set(ByVal value As Image)

            ' set image; the bitmap shown before is released once replaced
            Dim previous As Image = ImageBox.Image
            If value Is Nothing Then
                ImageBox.Image = Nothing

            Else

                ' Images under 1000 pixels wide are redrawn at their own size. Wider ones are
                ' shrunk to a tenth and then scaled to fit the box.
                If value.Size.Width < 1000 Then
                    value = New Bitmap(value, New Size(value.Size.Width, value.Size.Height))
                    Dim bmp As Bitmap = New Bitmap(value.Width, value.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    Dim rect As Rectangle = New Rectangle(0, 0, value.Width, value.Height)

                    g.DrawImage(value, rect, 0, 0, value.Width, value.Height, GraphicsUnit.Pixel)
                    ImageBox.Image = bmp
                    g.Dispose()
                    ' This disposes only the copy made on the line above; the image passed in by
                    ' the caller is left alone.
                    value.Dispose()
                Else
                    value = New Bitmap(value, New Size(CInt(value.Size.Width * 0.1), CInt(value.Size.Height * 0.1)))
                    ' this code resizes the image for the thumbnail 
                    Dim ratio As Single = CSng(Math.Max(value.Width / ImageBox.Width, value.Height / ImageBox.Height))
                    Dim bmp As Bitmap = New Bitmap(CInt(value.Width / ratio), CInt(value.Height / ratio))
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    Dim rect As Rectangle = New Rectangle(0, 0, CInt(value.Width / ratio), CInt(value.Height / ratio))

                    g.DrawImage(value, rect, 0, 0, value.Width, value.Height, GraphicsUnit.Pixel)

                    ImageBox.Image = bmp
                    g.Dispose()
                    value.Dispose()
                End If

            End If
            If Not previous Is Nothing Then previous.Dispose()

        End Set
    End Property
    ''' <summary>
    ''' Each output colour channel gets the same weighted sum of red, green and blue, and alpha
    ''' passes through unchanged. The weights add up to 1, so white stays white.
    ''' </summary>
    Private Function GrayScale() As System.Drawing.Imaging.ColorMatrix
        Dim cm As New System.Drawing.Imaging.ColorMatrix(New Single()() _
            {New Single() {0.3086F, 0.3086F, 0.3086F, 0, 0}, _
             New Single() {0.6094F, 0.6094F, 0.6094F, 0, 0}, _
             New Single() {0.082F, 0.082F, 0.082F, 0, 0}, _
             New Single() {0, 0, 0, 1, 0}, _
             New Single() {0, 0, 0, 0, 1}})

        GrayScale = cm
    End Function

    ''' <summary>
    ''' Gets or Sets the controlSelection
    ''' </summary>
    <Description("Gets or Sets the controlSelection"), Category("Appearance"), DefaultValue(GetType(Boolean), "False")> _
    Public Property Selected() As Boolean
        Get
            Return IsSelected
        End Get
        Set(ByVal value As Boolean)
            ' Setting this only recolours the control and stores the flag; it raises no event.
            If value = True Then
                Me.BackColor = Color.LightSteelBlue
            Else
                Me.BackColor = Color.WhiteSmoke
            End If

            IsSelected = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets the Name
    ''' </summary>
    <Description("Gets or Sets the Name"), Category("Appearance"), DefaultValue("")> _
    Public Property PictureName() As String
        Get
            Return ImageName.Text
        End Get
        Set(ByVal value As String)
            ImageName.Text = value

        End Set
    End Property

    Public Property PictureName1() As String
        Get
            Return imagename1.Text
        End Get
        Set(ByVal value As String)
            imagename1.Text = value

        End Set
    End Property


    Private Sub onPress(ByVal sender As Object, ByVal e As EventArgs) Handles ImageBox.Click, _
    imagename1.Click, Me.Click, ImageName.Click
        ' While processstart is true, every click is ignored.
        If Configuration.processstart Then
        Else
            ' A thumbnail with no name can't be selected and raises nothing.
            If ImageName.Text = "" Then
                Exit Sub
            End If
            Selected = Not Selected
            Configuration.Lastimagename = ImageName.Text
            ' Press receives the selection state after the toggle, the name label's text and
            ' whatever text the rename box currently holds.
            RaiseEvent Press(Me, Selected, PictureName, TextBox1.Text)
        End If

    End Sub
    Private Sub onover(ByVal sender As Object, ByVal e As EventArgs) Handles ImageBox.MouseHover, imagename1.MouseHover, Me.MouseHover, ImageName.MouseHover
        Configuration.Lastimagename = ImageName.Text
        RaiseEvent over(PictureName)
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Visible = False
        TextBox1.SendToBack()
        ' Only the second label takes the new text; PictureName keeps its old value.
        imagename1.Text = TextBox1.Text
        ' Pumping messages lets the hidden box and the new label repaint before the AddImages
        ' handlers run.
        System.Windows.Forms.Application.DoEvents()
        ' Lastimagename holds the name stored by the most recent click or hover, which is not
        ' necessarily when the box was opened.
        RaiseEvent AddImages(TextBox1.Text, Configuration.Lastimagename)
    End Sub
    ''' <summary>
    ''' A double-click on the name opens the rename box over it; leaving the box renames. Its
    ''' first click toggled the selection, so onPress toggles it back.
    ''' </summary>
    Private Sub imagename1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles imagename1.DoubleClick
        onPress(sender, e)
        ' The box starts from the current label text, so leaving it without an edit still raises
        ' AddImages with that same text.
        TextBox1.Text = imagename1.Text
        TextBox1.Visible = True
        TextBox1.BringToFront()
        ' The box needs focus so that moving focus away later fires Validated.
        TextBox1.Focus()
    End Sub
End Class
