' Stand-in for the calling program, which is not part of this repository.
' Caller.exe PORT MESSAGE [DOTNET]: encodes MESSAGE as Program.EnDeCrypt does, sends it to
' 127.0.0.1:PORT ended by byte 254 (or by a line end with DOTNET), then prints the decoded reply.

Public Module Caller
    Sub Main(args As String())
        Console.WriteLine(Send(Integer.Parse(args(0)), args(1), args.Length > 2 AndAlso args(2) = "DOTNET"))
    End Sub

    Public Function Send(port As Integer, message As String, dotnet As Boolean) As String
        Using client As New Net.Sockets.TcpClient("127.0.0.1", port), stream = client.GetStream()
            Dim data As New List(Of Byte)(Text.Encoding.ASCII.GetBytes(EnDeCrypt(message)))
            If dotnet Then data.Add(10) Else data.Add(254)
            stream.Write(data.ToArray(), 0, data.Count)
            Return EnDeCrypt(If(New IO.StreamReader(stream, Text.Encoding.ASCII).ReadLine(), ""))
        End Using
    End Function

    ' The XOR of Program.EnDeCrypt: character i (from 0) takes key character (i + 1) Mod 16.
    Private Function EnDeCrypt(value As String) As String
        Const key As String = "Cur10u5ly5+r0ng!"
        Dim sb As New Text.StringBuilder
        For i = 0 To value.Length - 1
            sb.Append(ChrW(AscW(value(i)) Xor AscW(key((i + 1) Mod key.Length))))
        Next
        Return sb.ToString()
    End Function
End Module
