' Stand-in for AxSHDocVw.AxWebBrowser, the ActiveX wrapper of Internet Explorer's web browser
' control, which cannot run here. A plain control: it keeps the OcxState the designer gives it and,
' on Navigate, shows the URL it was sent to as text; no page is fetched or rendered.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits Control
        Implements ISupportInitialize

        Private m_OcxState As AxHost.State
        Private m_UrlLabel As Label

        Public Sub New()
            m_UrlLabel = New Label()
            m_UrlLabel.Dock = DockStyle.Fill
            m_UrlLabel.TextAlign = ContentAlignment.MiddleCenter
            m_UrlLabel.BackColor = Color.White
            Controls.Add(m_UrlLabel)
        End Sub

        ''' <summary>
        ''' The persisted ActiveX state from the form's resources; kept as given, may be Nothing.
        ''' </summary>
        Public Property OcxState() As AxHost.State
            Get
                Return m_OcxState
            End Get
            Set(ByVal value As AxHost.State)
                m_OcxState = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the URL it was sent to. The other arguments (navigation flags, target frame, POST
        ''' data, extra headers) only matter to a real browser and are ignored.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object)
            m_UrlLabel.Text = URL
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
