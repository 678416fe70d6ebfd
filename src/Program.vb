' Runs a single-request TCP server on the loopback address that accepts one client, reads one
' XOR-encoded request, shows a Windows Forms dialog for it, and writes back one encoded status
' line before the process exits. Main parses the options and listens. It reads the request either
' as a text line (DOTNET mode) or byte by byte up to a terminator, then decodes it with EnDeCrypt,
' which also encodes every reply. A request must start with CMD, followed by a five-character
' command name and its value.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.Timers
Imports System.Windows.Forms

Module Program
    ''' <summary>
    ''' Set only during argument parsing, before the read; it chooses line-based framing instead of
    ''' the byte-terminator framing.
    ''' </summary>
    Dim DOTNET As Boolean
    Dim Timer1 As Timers.Timer

    ''' <summary>
    ''' The STA apartment is required for the Windows Forms dialogs shown with ShowDialog.
    ''' </summary>
    <STAThread>
    Sub Main(args As String())
        Console.WriteLine("Begin Execution.")
        Timer1 = New Timers.Timer
        ' The interval is 65000 ms. OnTimerEvent only disables the timer, and both dialog commands
        ' disable it before showing their form.
        Timer1.Interval = 65000
        AddHandler Timer1.Elapsed, AddressOf OnTimerEvent
        Timer1.Enabled = True

        Dim PortOut = "" 'This is for supplied Commandline Parameters.
        Dim port As Integer = 0
        Dim client As TcpClient
        Dim stream As NetworkStream
        Dim r As StreamReader
        Dim w As StreamWriter
        Dim s, textin As String

        ' A nonzero length converts to True. Each argument is checked on its own, so a later valid
        ' listenport overrides an earlier one.
        If args.Length Then
            For Each arg In args
                Console.WriteLine("{0} ", arg)
                If arg.Contains("=") Then
                    Dim delimiters() As Char = {"="c}
                    ' Splitting into at most two parts keeps any further equals signs in the
                    ' value; for example, listenport=5000 gives listenport and 5000.
                    Dim parsedVals() As String = arg.Split(delimiters, 2)
                    If parsedVals(0) = "listenport" Then
                        ' The module's own IsNumeric accepts only digit characters, so signs and
                        ' spaces are rejected. An empty value passes but leaves PortOut empty, so
                        ' the default port is kept.
                        If IsNumeric(parsedVals(1)) AndAlso Val(parsedVals(1)) <= IPEndPoint.MaxPort Then
                            PortOut = parsedVals(1)
                        End If
                    End If
                End If
                ' Matches DOTNET anywhere in an argument, case-sensitively.
                If arg.Contains("DOTNET") Then DOTNET = True
            Next
        End If

        port = 57698
        If PortOut.Length Then
            Console.WriteLine("Got a port from the command line: " + PortOut)
            port = Integer.Parse(PortOut)
        End If

        'Listen for Incoming Connection
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        ' Bound to loopback, so only local processes can connect.
        listener.Start()
        Console.WriteLine("Started Listening on Port " + port.ToString)

        ' Blocks until the first client connects; only this one connection is served.
        client = listener.AcceptTcpClient()
        Console.WriteLine("---------------------------------------------")
        Console.WriteLine("Got Connection.")
        stream = client.GetStream()

        Try
            ' Encoding.ASCII reads bytes above 127 as '?', so only 7-bit encoded data survives the
            ' DOTNET path. XOR of two 7-bit values stays 7-bit, so the encoded replies are
            ' unaffected.
            r = New StreamReader(stream, System.Text.Encoding.ASCII)
            w = New StreamWriter(stream, System.Text.Encoding.ASCII)

            'Get the data from the connection
            textin = ""
            If DOTNET = True Then
                ' ReadLine drops the line ending and returns Nothing at end of stream, which
                ' becomes an empty request and a FAIL reply.
                textin = If(r.ReadLine(), "")
                textin = EnDeCrypt(textin)
            Else
                Try
                    Do
                        ' Reads raw bytes straight from the stream, bypassing the reader, and maps
                        ' each one to a character with Chr.
                        s = Chr(stream.ReadByte())
                        textin &= s
                    Loop Until s = Chr(254) ' NOTE! this is checking the encrypted data for the fin value.

                    ' The terminator is tested on the encoded bytes, so the sender appends byte
                    ' 254 after encoding. Trim strips 254, CR and LF from both ends before
                    ' decoding, so encoded data that begins or ends with those values loses them
                    ' too.
                    textin = EnDeCrypt(textin.Trim(Chr(254), ControlChars.Cr, ControlChars.Lf))
                Catch ex As Exception
                    ' Any read failure clears the request, so it falls through to the FAIL reply.
                    Console.WriteLine("Error on read. Ex:" + ex.Message)
                    textin = ""
                End Try
                Console.WriteLine("here1")
                Console.WriteLine("here")
            End If

            ' Left tolerates short strings; anything not starting with CMD is answered with FAIL.
            If Left(textin, 3) = "CMD" Then
                Dim command As String = textin.Substring(3)
                Console.WriteLine(Left(command, 5))
                Dim cmd As String = Left(command, 5).Trim(" "c)
                ' For example, CMDDOVAL123456 gives cmd DOVAL and value 123456. Shorter names must
                ' be space-padded to five characters so that the value starts at position 6.
                Dim value As String = Mid(command, 6)
                Dim delimeters() As Char = {"|"c}
                Dim parsedVals() As String
                Select Case cmd
                    Case "DOVAL"
                        ' Stops the timer before the modal dialog blocks this thread.
                        Timer1.Enabled = False
                        Dim myform = New frmValidate
                        myform.MySecret = value
                        myform.Top = 0
                        myform.Left = 0
                        myform.StartPosition = FormStartPosition.CenterScreen
                        myform.TopMost = True
                        myform.ShowDialog()

                        ' An OK result gives SUCCESS, Ignore gives CLEAR, and any other result
                        ' gives FAIL.
                        If myform.DialogResult = DialogResult.OK Then
                            Try
                                Dim EncryptResults As String = EnDeCrypt("SUCCESS")
                                ' Each reply is the encoded word plus the writer's line ending;
                                ' Flush pushes it out because StreamWriter buffers.
                                w.WriteLine(EncryptResults)
                                w.Flush()

                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                            End Try
                        ElseIf myform.DialogResult = DialogResult.Ignore Then
                            Try
                                Dim EncryptResults As String = EnDeCrypt("CLEAR")
                                w.WriteLine(EncryptResults)
                                w.Flush()
                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                            End Try
                        Else
                            Try
                                Dim EncryptResults As String = EnDeCrypt("FAIL")
                                w.WriteLine(EncryptResults)
                                w.Flush()
                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                            End Try
                        End If
                    Case "SHWQR"
                        'Display MFA Setup Code QR Code
                        parsedVals = value.Split(delimeters, 3)
                        ' Pads the array to three elements; for abc|me the issuer becomes Nothing
                        ' instead of raising an index error.
                        ReDim Preserve parsedVals(2)
                        'Display Form.
                        Timer1.Enabled = False
                        Dim myform = New frmQRDisplay()
                        myform.MySecret = parsedVals(0)
                        myform.MyLabel = parsedVals(1)
                        myform.MyIssuer = parsedVals(2)
                        myform.Top = 0
                        myform.Left = 0
                        myform.StartPosition = FormStartPosition.CenterScreen
                        myform.TopMost = True
                        myform.ShowDialog()

                        ' Only OK counts as success here; this command has no CLEAR reply.
                        If myform.DialogResult = DialogResult.OK Then
                            Try
                                Dim EncryptResults As String = EnDeCrypt("SUCCESS")
                                w.WriteLine(EncryptResults)
                                w.Flush()

                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                            End Try
                        Else
                            Try
                                Dim EncryptResults As String = EnDeCrypt("FAIL")
                                w.WriteLine(EncryptResults)
                                w.Flush()

                            Catch ex As Exception
                                Console.WriteLine(ex.ToString)
                                Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                            End Try
                        End If

                        Try
                            Console.WriteLine("Closing the Client.")
                            client.Close()

                        Catch ex As Exception
                            Console.WriteLine(ex.ToString)
                            Console.WriteLine("Less than graceful Client.Close: [Error Suppressed]")
                        End Try

                    Case Else
                        ' The CMD prefix was present but the command name is not recognised.
                        Console.WriteLine("Received Unknown: " + textin)
                        Try
                            Dim EncryptResults As String = EnDeCrypt("FAIL")
                            w.WriteLine(EncryptResults)
                            w.Flush()
                        Catch ex As Exception
                            Console.WriteLine(ex.ToString)
                            Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                        End Try
                End Select
            Else
                Console.WriteLine("Received Unknown: " + textin)
                Try
                    Dim EncryptResults As String = EnDeCrypt("FAIL")
                    w.WriteLine(EncryptResults)
                    w.Flush()
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Console.WriteLine("Error With w.Writeline: " + ex.ToString)
                End Try
            End If

            Try
                Console.WriteLine("Closing the Client.")
                ' Reached on every path; close errors are logged and suppressed.
                client.Close()

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Console.WriteLine("Less than graceful Client.Close: [Error Suppressed]")
            End Try

            ' Ends the whole process after the single request.
            Environment.Exit(0)
        Finally
            ' Disposes the stream if an exception escapes the Try block.
            If Not stream Is Nothing Then
                stream.Dispose()
                'this is the alternative to "stream.Close()"
                'the benefit of this option is that you can dispose any object in your program 
                'without having to specifically use that object's internal Close() method
            End If
        End Try
    End Sub
    ''' <summary>
    ''' XORs each character with a repeating key, so applying it twice restores the input. The same
    ''' function decodes requests and encodes replies, and the output length always equals the input
    ''' length.
    ''' </summary>
    Private Function EnDeCrypt(ByVal DataIn As String) As String
        Dim key As String = "Cur10u5ly5+r0ng!"
        Dim SB As New System.Text.StringBuilder
        Console.WriteLine("String to EnDeCrypt length = " + DataIn.Length.ToString)
        Dim lLen As Integer
        Dim lCtr As Integer
        Dim lKey As Integer
        Dim inValue As Integer
        Dim TotVal As Integer
        lLen = DataIn.Length
        Dim packet As String = ""
        For lCtr = 1 To lLen

            inValue = Asc(DataIn.Substring(lCtr - 1, 1))
            ' The key index is lCtr Mod key.Length with lCtr starting at 1. The first character
            ' therefore uses key index 1, and index 0 is used only at every key.Length-th
            ' character; the peer must use the same offset.
            lKey = Asc(key.Substring(lCtr Mod key.Length, 1))
            TotVal = (inValue Xor lKey)
            packet &= Chr(TotVal)
        Next lCtr
        Console.WriteLine("EnDeCrypt Results length = " + packet.Length.ToString)
        Return packet
    End Function
    ''' <summary>
    ''' Returns True for an empty string, because All over no characters is True.
    ''' </summary>
    Private Function IsNumeric(value As String) As Boolean
        Return value.All(Function(c) c >= "0"c AndAlso c <= "9"c)
    End Function

    Private Sub OnTimerEvent(sender As Object, e As EventArgs)
        ' Only disables the timer; nothing else happens when it elapses.
        Timer1.Enabled = False
    End Sub
End Module
