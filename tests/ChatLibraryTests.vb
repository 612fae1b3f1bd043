Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports TellerChatLibrary.chatlibrary

Public Class ChatLibraryTests

    <Fact>
    Public Sub FileRecordCrossesTheWireWithItsBytes()
        Dim ms As New MemoryStream()
        Dim bf As New BinaryFormatter()
        bf.Serialize(ms, New CustomFile("k1", "1", New Byte() {1, 2, 3}, "bob"))
        ms.Position = 0
        Dim back As CustomFile = CType(bf.Deserialize(ms), CustomFile)
        Assert.Equal("k1", back.getKey())
        Assert.Equal("1", back.getFileType())
        Assert.Equal(New Byte() {1, 2, 3}, back.getBytes())
        Assert.Equal("bob", back.getReceiverID())
    End Sub

End Class
