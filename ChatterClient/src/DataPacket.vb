' Parses one text line into a command and its argument text: a leading slash marks a command
' ending at the first space, and any other line becomes "chat" with the whole line as argument.
Option Explicit On
Option Strict On

Public Class DataPacket

    Private _command As String
    Private _other As String

    Public ReadOnly Property Command() As String
        Get
            Return _command
        End Get
    End Property

    Default Public ReadOnly Property Arguments(ByVal count As Integer) As String()
        Get
            Dim delim() As Char = {" "c}

            ' The result has at most count pieces, and the last keeps any remaining spaces, so "a
            ' b c" with count 2 gives "a" and "b c".
            Return _other.Split(delim, count)
        End Get
    End Property

    Public Sub New(ByVal data As String)
        If (data Is Nothing) Then
            Throw New ArgumentNullException("data")
        End If

        data = data.Trim()
        ' A line of only spaces is trimmed to empty and rejected like a null one.
        If data = "" Then _
             Throw New ArgumentNullException("data")

        If data.StartsWith("/") Then
            Dim i As Integer

            i = data.IndexOf(" ")
            If (i = -1) Then
                _command = data.Substring(1)
                _other = ""
            Else
                ' For "/nick bob", i is 5, so the command is "nick" and the argument text is
                ' "bob".
                _command = data.Substring(1, i - 1)
                _other = data.Substring(i + 1)
            End If

        Else

            _command = "chat"
            _other = data

        End If

    End Sub

End Class
