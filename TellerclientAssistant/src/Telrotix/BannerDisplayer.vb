Option Strict On

Namespace Telrotix
Public Class BannerDisplayer
    Dim chatWnd As ChatForm
    Dim intervalSeconds As Integer

    Public Sub New(ByVal chatWnd As ChatForm)
        Me.chatWnd = chatWnd
        ' The interval is kept in seconds: 180 is three minutes.
        intervalSeconds = 180
    End Sub

    Public Delegate Sub DelShowUrl(ByVal url As String)

    ''' <summary>
    ''' Shows the banner URL from the settings in the chat window, again every intervalSeconds,
    ''' until the window closes (which also aborts this thread).
    ''' </summary>
    Public Sub Start()
        Dim url As String = System.Configuration.ConfigurationManager.AppSettings("BannerUrl")
        Try
            Do Until chatWnd.IsHandleCreated
                System.Threading.Thread.Sleep(100)
            Loop
            Do
                chatWnd.Invoke(New DelShowUrl(AddressOf chatWnd.showURL), url)
                System.Threading.Thread.Sleep(intervalSeconds * 1000)
            Loop Until chatWnd.IsDisposed
        Catch ex As Exception
            ' The window went away while the banner waited.
        End Try
    End Sub

End Class

End Namespace
