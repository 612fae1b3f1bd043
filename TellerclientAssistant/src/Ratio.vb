''' <summary>
''' Shows Configuration.ratiovalue as five option buttons: loading checks the matching button, and
''' checking a button stores its caption as the value.
''' </summary>
Public Class Ratio


    ''' <summary>
    ''' Also wired to each button so Escape closes the form whichever control has focus.
    ''' </summary>
    Private Sub Ratio_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, Me.KeyDown, sixty.KeyDown, seventy.KeyDown, eighty.KeyDown, sixtyfive.KeyDown, seventyfive.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If


    End Sub

    Private Sub Ratio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any other stored value leaves no button checked.
        Select Case Configuration.ratiovalue
            Case 60
                sixty.Checked = True

            Case 65
                sixtyfive.Checked = True

            Case 70
                seventy.Checked = True


            Case 75
                seventyfive.Checked = True


            Case 80
                eighty.Checked = True


        End Select

    End Sub

    Private Sub sixty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sixty.CheckedChanged, sixtyfive.CheckedChanged, seventy.CheckedChanged, seventyfive.CheckedChanged, eighty.CheckedChanged
        ' The button being cleared raises this event too, so only the checked one is stored.
        If sender.checked = True Then
            Configuration.ratiovalue = sender.text
        End If
    End Sub
End Class
