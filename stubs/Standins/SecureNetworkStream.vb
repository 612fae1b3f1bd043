' Stand-in for Org.Mentalis.Security.Ssl.SecureNetworkStream (the Mentalis.org Security Library),
' which is not to be had here. The client wraps its connected chat socket in one of these, inside a
' BufferedStream, for every message it sends; this stand-in hands reads and writes on to a plain
' System.Net.Sockets.NetworkStream over the same socket, without owning the socket, so that closing
' or dropping the stream leaves the chat connection open.
Imports System.IO
Imports System.Net.Sockets

Namespace Org.Mentalis.Security.Ssl

    Public Class SecureNetworkStream
        Inherits Stream

        Private m_Stream As NetworkStream

        Public Sub New(ByVal socket As Socket)
            m_Stream = New NetworkStream(socket, False)
        End Sub

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return m_Stream.CanRead
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return m_Stream.CanWrite
            End Get
        End Property

        Public Overrides ReadOnly Property Length() As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Return m_Stream.Read(buffer, offset, count)
        End Function

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            m_Stream.Write(buffer, offset, count)
        End Sub

        Public Overrides Sub Flush()
            m_Stream.Flush()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    ' The NetworkStream does not own the socket, so this leaves the socket open.
                    m_Stream.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

    End Class

End Namespace
