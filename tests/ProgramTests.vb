' Starts TelneLio.exe with mono as its users do and talks to it through stubs/Caller.vb.
' One class, so that no test runs beside another: xdotool's keys go to the window in front.
Public Class ProgramTests
    Const Secret As String = "JBSWY3DPEHPK3PXP"

    ' Returns the line that says where the program listens, once it does.
    Private Shared Function Start(args As String) As String
        Dim program = Process.Start(New ProcessStartInfo("mono", "TelneLio.exe " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppContext.BaseDirectory})
        Dim line As String
        Do
            line = program.StandardOutput.ReadLine()
        Loop Until line Is Nothing OrElse line.StartsWith("Started Listening on Port")
        Task.Run(Function() program.StandardOutput.ReadToEnd()) ' a closed pipe would stop the program's next write
        Return line
    End Function

    ' Sends message while xdotool waits for the window titled title, then presses keys.
    Private Shared Function Dialog(port As Integer, message As String, dotnet As Boolean, title As String, keys As String) As String
        Start("listenport=" & port & If(dotnet, " DOTNET", ""))
        Dim reply = Task.Run(Function() Caller.Send(port, message, dotnet))
        Process.Start("timeout", "20 xdotool search --sync --name """ & title & """ sleep 0.5 key " & keys).WaitForExit()
        Assert.True(reply.Wait(20000), "no answer")
        Return reply.Result
    End Function

    <Fact>
    Public Sub MessageNotBeginningWithCmdIsAnsweredFailInBothFramings()
        Start("listenport=57711")
        Assert.Equal("FAIL", Caller.Send(57711, "HELLO", False))
        Start("listenport=57712 DOTNET")
        Assert.Equal("FAIL", Caller.Send(57712, "HELLO", True))
    End Sub

    <Fact>
    Public Sub NonNumericListenPortIsIgnored()
        Assert.Equal("Started Listening on Port 57698", Start("listenport=abc"))
        Assert.Equal("FAIL", Caller.Send(57698, "HELLO", False))
    End Sub

    <Fact>
    Public Sub CurrentCodeIsAnsweredSuccess()
        Dim code = New Totp(Base32Encoding.ToBytes(Secret)).ComputeTotp()
        Assert.Equal("SUCCESS", Dialog(57713, "CMDDOVAL" & Secret, True, "Validate MFA Code", String.Join(" ", code.AsEnumerable()) & " Return"))
    End Sub

    <Fact>
    Public Sub WrongCodeIsAnsweredFailAndClearClear()
        Assert.Equal("FAIL", Dialog(57714, "CMDDOVAL" & Secret, True, "Validate MFA Code", "0 0 0 0 0 0 Return"))
        Assert.Equal("CLEAR", Dialog(57715, "CMDDOVAL" & Secret, True, "Validate MFA Code", "alt+l"))
    End Sub

    <Fact>
    Public Sub QRDisplayIsAnsweredSuccessOnEnterAndFailOnEscape()
        Dim message = "CMDSHWQR" & Secret & "|alice@example.com|Example Co"
        Assert.Equal("SUCCESS", Dialog(57716, message, False, "MFA Setup", "Return"))
        Assert.Equal("FAIL", Dialog(57717, message, False, "MFA Setup", "Escape"))
    End Sub
End Class
