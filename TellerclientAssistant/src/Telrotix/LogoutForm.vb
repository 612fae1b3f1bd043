' Shows a message popup placed near the bottom-right of the primary screen's working area, and
' closes it when the form is clicked inside a fixed region that serves as the OK button.
Namespace Telrotix
Public Class LogoutForm
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub setMessage(ByVal msg As String)
        lblMsg.Text = msg
    End Sub
    Public Sub setWindowLocation(ByVal X As Integer, ByVal Y As Integer)
        ' X and Y are distances back from the working area's right and bottom edges, so X=300,
        ' Y=200 puts the form's top-left corner 300 pixels left of the right edge and 200 pixels
        ' up from the bottom.
        Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Right - X, _
                                Screen.PrimaryScreen.WorkingArea.Bottom - Y)
    End Sub
    Private Sub BtnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub LogoutForm_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        ' Only clicks passing this fixed-region check close the form.
        If Configuration.IsInsideRect(e.X, e.Y, 207, 247, 87, 26) Then
            BtnOKClick(Me, e)
        End If
    End Sub
    Private Sub LogoutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
