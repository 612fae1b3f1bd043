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

    Public Sub Start()

    End Sub

End Class

End Namespace
