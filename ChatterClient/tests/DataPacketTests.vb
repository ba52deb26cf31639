''' <summary>
''' Checks how DataPacket splits a typed line. A leading slash makes the first word the command, and
''' the indexer cuts the rest into at most that many space-separated parts. Other text is a "chat"
''' command holding the whole line.
''' </summary>
Public Class DataPacketTests

    <Fact>
    Public Sub CommandsSplitAtTheFirstSpace()
        Dim packet As New DataPacket("  /msg bob hello there ")

        Assert.Equal("msg", packet.Command)
        Assert.Equal({"bob hello there"}, packet(1))
        Assert.Equal({"bob", "hello there"}, packet(2))
        ' Integer.MaxValue splits at every space, and the trimmed ends leave no empty part.
        Assert.Equal({"bob", "hello", "there"}, packet(Integer.MaxValue))
    End Sub

    <Fact>
    Public Sub CommandWithoutArgumentsGivesOneEmptyString()
        Dim packet As New DataPacket("/users")

        Assert.Equal("users", packet.Command)
        Assert.Equal({""}, packet(2))
    End Sub

    <Fact>
    Public Sub PlainTextIsChat()
        Dim packet As New DataPacket("hello /nick")

        Assert.Equal("chat", packet.Command)
        Assert.Equal({"hello /nick"}, packet(1))
    End Sub

    <Fact>
    Public Sub BlankInputIsRefused()
        ' Both null and whitespace-only input throw ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Function() New DataPacket(Nothing))
        Assert.Throws(Of ArgumentNullException)(Function() New DataPacket("   "))
    End Sub

End Class
