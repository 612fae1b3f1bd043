Option Strict On

Namespace Telrotix
Public Class BackgroundLoginThread
    Private frmMain As MainForm1


    Public Sub New(ByVal frmMain As MainForm1)
        Me.frmMain = frmMain
    End Sub
    ''' <summary>
    ''' Blocks the caller and sleeps 30 seconds after each failed attempt, so stopping can take up
    ''' to 30 seconds.
    ''' </summary>
    Public Sub Start()
        While Not frmMain.abortBackgroundLoginThread And Not general.isConnected()
            If (general.isConnected()) Then
                Return
            End If
            Try
                general.setMainForm(Me.frmMain)
                general.Login(general.getSelfLoginID(), general.getSelfPassword())
            Catch ex As Exception
                frmMain.SetStatusBarText(ex.Message, 1)
            End Try

            If general.isConnected() Then
                ' Reached only once a login has succeeded.
                frmMain.PostLoginAttempt()
                Return
            End If

            System.Threading.Thread.Sleep(30000)
        End While
    End Sub
End Class
End Namespace
