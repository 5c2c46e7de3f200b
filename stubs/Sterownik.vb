' Stand-in for the network controller, a device that is not rebuilt here: a console program that
' answers the Start form's 25-byte UDP frames as Start.vb reads them. Start: mono Sterownik.exe <address>
Module Sterownik
    Dim IP As Byte()
    Dim Port As Integer = 1007

    Sub Main(args As String())
        Dim Adres As IPAddress = IPAddress.Parse(args(0))
        IP = Adres.GetAddressBytes()
        Dim Gniazdo As New UdpClient()
        Gniazdo.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        Gniazdo.Client.Bind(New IPEndPoint(Adres, 1007))
        Console.WriteLine("listening on " & args(0) & ":1007")
        Do
            Dim Nadawca As IPEndPoint = Nothing
            Dim Ramka As Byte() = Gniazdo.Receive(Nadawca)
            If Ramka.Length <> 25 OrElse Ramka(0) <> &HEB OrElse Ramka(1) <> &HBB OrElse Suma(Ramka) <> Ramka(23) * 256 + Ramka(24) Then Continue Do
            Dim Odpowiedz(24) As Byte
            If Ramka(2) = 3 Then
                ' Service 03 stores the IP (bytes 10-13) and the port (bytes 17-18), then acknowledges.
                Array.Copy(Ramka, 9, IP, 0, 4)
                Port = Ramka(16) * 256 + Ramka(17)
                Dim Potwierdzenie As Byte() = {&HEB, &HEE, 1, 2, 3, 4, 5, 6, 7, 8, 9, &H10, &H11}
                Potwierdzenie.CopyTo(Odpowiedz, 0)
            ElseIf Ramka(2) = 4 Then
                ' Service 04 answers EB, the four octets, port high and low.
                Odpowiedz(0) = &HEB
                IP.CopyTo(Odpowiedz, 1)
                Odpowiedz(5) = Port \ 256
                Odpowiedz(6) = Port Mod 256
            Else
                Continue Do
            End If
            Dim S As Integer = Suma(Odpowiedz)
            Odpowiedz(23) = S \ 256
            Odpowiedz(24) = S Mod 256
            Gniazdo.Send(Odpowiedz, 25, Nadawca)
        Loop
    End Sub

    ' The form's checksum over bytes 1-23 followed by two zero bytes: the state starts at FFFF;
    ' per data bit d, most significant first, with t the state's top bit, state = (state << 1)
    ' Xor d, also Xor &H1021 when t = 1.
    Function Suma(Ramka As Byte()) As Integer
        Dim Stan As Integer = &HFFFF
        For I = 0 To 24
            Dim B As Integer = If(I < 23, Ramka(I), 0)
            For Bit = 7 To 0 Step -1
                Dim T As Integer = Stan >> 15
                Stan = ((Stan << 1) And &HFFFF) Xor ((B >> Bit) And 1)
                If T = 1 Then Stan = Stan Xor &H1021
            Next
        Next
        Return Stan
    End Function
End Module
