' Sends a 25-byte UDP command frame to a controller and reads its 25-byte reply, either to write a
' new IP address and port into it or to read the current ones back. Both button handlers build the
' frame as hex text and pass it to LICZENIE_CCITT_ZALVANIX through the shared
' LiczbaCCITTdoPoliczenia field, which returns its checksum in CRC_H and CRC_L. Each hex pair is
' then turned into one byte with Hex_Dec and Chr. Before sending, a handler starts Receivedata on
' a background thread, which stores the first datagram arriving on the shared Client in
' Przyszlo_LAN; the handler waits 500 ms and then parses whatever has arrived by then.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class Start
    ''' <summary>
    ''' Bound to local port 1007 when the form is created. Each click handler closes it and binds a
    ''' new one, so a receiver thread still blocked from an earlier click gets an exception and
    ''' ends.
    ''' </summary>
    Public Client As UdpClient = New UdpClient(1007)
    Dim S1, S2, S3, S4, S5, S6, S7, S8, S9, S10, S11, S12, S13, S14, S15, S16 As Integer
    ''' <summary>
    ''' Reply bytes 1 to 25 as two-digit uppercase hex text. They are reset to "" before each
    ''' request, so an empty value means no usable reply.
    ''' </summary>
    Dim Od1A, Od2A, Od3A, Od4A, Od5A, Od6A, Od7A, Od8A, Od9A, Od10A, Od11A, Od12A, Od13A, Od14A, Od15A, Od16A, Od17A, Od18A, Od19A, Od20A, Od21A, Od22A, Od23A, Od24A, Od25A As String
    ''' <summary>
    ''' The same reply bytes as numbers from 0 to 255, decoded from the hex text above.
    ''' </summary>
    Dim Od1, Od2, Od3, Od4, Od5, Od6, Od7, Od8, Od9, Od10, Od11, Od12, Od13, Od14, Od15, Od16, Od17, Od18, Od19, Od20, Od21, Od22, Od23, Od24, Od25 As Integer
    Dim Par1, Par2, Par3, Par4, Par5, Par6, Par7, Par8, Par9, Par10, Par11, Par12 As String
    Dim Par13, Par14, Par15, Par16, Par17, Par18, Par19, Par20 As String
    Dim AdresBR As String
    Dim PortBR As Integer = 1007
    Dim NazwaBR, StatusBR, TypBR As String
    ''' <summary>
    ''' Checksum output of LICZENIE_CCITT_ZALVANIX: the high and low byte of a 16-bit register. Each
    ''' stays between 0 and 255 between bit steps.
    ''' </summary>
    Dim CRC_H, CRC_L As Short
    Dim CzasStart As Integer
    Dim Polecenie As String
    ''' <summary>
    ''' Written by the Receivedata thread and read by the click handler after its 500 ms wait. There
    ''' is no other synchronisation between them.
    ''' </summary>
    Dim Przyszlo_LAN As String
    Dim Blad_Odczytu_Danych As String = "nie"
    ''' <summary>
    ''' Checksum input as hex text, two characters per byte, for example "EBBB03" for three bytes.
    ''' </summary>
    Dim LiczbaCCITTdoPoliczenia As String = ""
    Private Sub Sleep(ByVal dwMilliseconds As Int32)
        Thread.Sleep(dwMilliseconds)
    End Sub

    Private Sub Start_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Asks the user to move a jumper back to the 'PRACA' position, then closes the form. End then
    ''' stops the whole process, including any receiver thread.
    ''' </summary>
    Private Sub Klawisz_koniec_Click(sender As Object, e As EventArgs) Handles Klawisz_koniec.Click
        MsgBox("proszę przełożyć zworkę w pozycję 'PRACA'", MsgBoxStyle.Information, "Zalvanix")
        Me.Close()
        End
    End Sub

    Private Sub Klawisz_zmien_IP_Click(sender As Object, e As EventArgs) Handles Klawisz_zmien_IP.Click
        ' Any runtime error does not stop the handler, for example non-numeric text in the IP or
        ' port boxes or an unparsable address. The failing statement is skipped and the variable
        ' keeps its earlier value.
        On Error Resume Next
        Client.Close()
        Client = New UdpClient(1007)
        ' Commands go to the address in the environment variable AdresBR, else to this fixed one,
        ' whatever is typed into the IP fields. Label2 warns against giving this PC that address.
        AdresBR = If(Environment.GetEnvironmentVariable("AdresBR"), "192.168.0.100")
        Od1 = 0
        Od2 = 0
        Od3 = 0
        Od4 = 0
        Od5 = 0
        Od6 = 0
        Od7 = 0
        Od8 = 0
        Od9 = 0
        Od10 = 0
        Od11 = 0
        Od12 = 0
        Od13 = 0
        Od14 = 0
        Od15 = 0
        Od16 = 0
        Od17 = 0
        Od18 = 0
        Od19 = 0
        Od20 = 0
        Od21 = 0
        Od22 = 0
        Od23 = 0
        Od24 = 0
        Od25 = 0

        Od1A = ""
        Od2A = ""
        Od3A = ""
        Od4A = ""
        Od5A = ""
        Od6A = ""
        Od7A = ""
        Od8A = ""
        Od9A = ""
        Od10A = ""
        Od11A = ""
        Od12A = ""
        Od13A = ""
        Od14A = ""
        Od15A = ""
        Od16A = ""
        Od17A = ""
        Od18A = ""
        Od19A = ""
        Od20A = ""
        Od21A = ""
        Od22A = ""
        Od23A = ""
        Od24A = ""
        Od25A = ""

        Dim IP1, IP2, IP3, IP4, IP5, IP6 As String

        Dim bytes As Byte()
        Dim CRC_HA, CRC_LA, Port1A1, Port1A2, Port1A3, Port1A4, Port1A5, Port1A6, Port1A7 As String

        Dim thread As Thread
        Dim AdresSterownika As IPEndPoint
        Dim Polecenie As String


        Dim Deviceaddress As String
        ' Fixed first two frame bytes. A reply is only parsed when its first byte is also EB.
        Deviceaddress = "EB"

        Dim Deviceport As String
        Deviceport = "BB"

        Dim DeviceServiceR1, DeviceServiceR2, DeviceServiceR3, DeviceServiceR4, DeviceServiceR5, DeviceServiceR6, DeviceServiceR7 As String
        ' The first service byte is 03 for this write request. The read handler sends 04 with all
        ' address bytes zero.
        DeviceServiceR1 = "03"
        DeviceServiceR2 = "00"
        DeviceServiceR3 = "00"
        DeviceServiceR4 = "00"
        DeviceServiceR5 = "00"
        DeviceServiceR6 = "00"
        DeviceServiceR7 = "00"

        ' Dec_Hex converts the typed decimal text to two hex digits: "192" gives "C0", "5" gives
        ' "05".
        IP1 = Dec_Hex(txt_IP_1.Text)
        IP2 = Dec_Hex(txt_IP_2.Text)
        IP3 = Dec_Hex(txt_IP_3.Text)
        IP4 = Dec_Hex(txt_IP_4.Text)
        IP5 = "00"
        IP6 = "00"
        Dim IP7 As String
        IP7 = "00"

        Dim Port1 As String
        Dim Port1Hi, Port1Lo As String
        Port1Hi = ""
        Port1Lo = ""
        ' Port text to hex, padded to four digits so Mid can split it into bytes. For example 1007
        ' gives "3EF", then "03EF", so Port1Hi is "03" and Port1Lo is "EF".
        Port1 = Hex(txt_Port.Text)
        If (Len(Port1) = 3) Then
            Port1 = "0" & Port1
        Else
            If (Len(Port1) = 2) Then
                Port1 = "00" & Port1
            End If
        End If
        Port1Hi = Mid(Port1, 1, 2)
        Port1Lo = Mid(Port1, 3, 2)


        Port1A5 = Port1Hi
        Port1A6 = Port1Lo
        Port1A1 = "00"
        Port1A2 = "00"
        Port1A3 = "00"
        Port1A4 = "00"
        Port1A7 = "00"
        CRC_HA = "00"
        CRC_LA = "00"

        ' Frame order, 25 bytes: header (2), service (7), IP area (4 typed octets plus 3 zeros),
        ' port high and low, five zero bytes, then the two checksum bytes.
        LiczbaCCITTdoPoliczenia = Deviceaddress & Deviceport & DeviceServiceR1 & DeviceServiceR2 & DeviceServiceR3 & DeviceServiceR4 & DeviceServiceR5 & DeviceServiceR6 & DeviceServiceR7 & IP1 & IP2 & IP3 & IP4 & IP5 & IP6 & IP7 & Port1A5 & Port1A6 & Port1A1 & Port1A2 & Port1A3 & Port1A4 & Port1A7 & CRC_HA & CRC_LA

        ' The checksum is taken while the last two bytes are still "00". Filling CRC_HA/CRC_LA
        ' first would change the result.
        Call LICZENIE_CCITT_ZALVANIX()

        ' Dec_Hex pads a register byte to two digits, so 14 becomes "0E" and the frame stays
        ' exactly 25 bytes.
        CRC_HA = Dec_Hex(CRC_H)
        CRC_LA = Dec_Hex(CRC_L)

        ' Each hex pair becomes one character. Chr here and the encoding below must use the same
        ' ANSI code page, or bytes above 127 will not reach the wire unchanged.
        Polecenie = Chr(Hex_Dec(Deviceaddress)) & Chr(Hex_Dec(Deviceport)) & Chr(Hex_Dec(DeviceServiceR1)) & Chr(Hex_Dec(DeviceServiceR2)) & Chr(Hex_Dec(DeviceServiceR3)) & Chr(Hex_Dec(DeviceServiceR4)) & Chr(Hex_Dec(DeviceServiceR5)) & Chr(Hex_Dec(DeviceServiceR6)) & _
            Chr(Hex_Dec(DeviceServiceR7)) & Chr(Hex_Dec(IP1)) & Chr(Hex_Dec(IP2)) & Chr(Hex_Dec(IP3)) & Chr(Hex_Dec(IP4)) & Chr(Hex_Dec(IP5)) & Chr(Hex_Dec(IP6)) & Chr(Hex_Dec(IP7)) & Chr(Hex_Dec(Port1A5)) & Chr(Hex_Dec(Port1A6)) & Chr(Hex_Dec(Port1A1)) & Chr(Hex_Dec(Port1A2)) & Chr(Hex_Dec(Port1A3)) & _
            Chr(Hex_Dec(Port1A4)) & Chr(Hex_Dec(Port1A7)) & Chr(Hex_Dec(CRC_HA)) & Chr(Hex_Dec(CRC_LA))

        Przyszlo_LAN = ""

        ' The target address comes from AdresBR, not from the text boxes. IPAddress.Parse throws
        ' on malformed text, and under On Error Resume Next the endpoint then stays Nothing.
        AdresSterownika = New IPEndPoint(IPAddress.Parse(AdresBR), PortBR)
        ' The receiver is started before Send so it is already waiting when the reply comes. It
        ' handles a single datagram and then ends.
        thread = New Thread(AddressOf Receivedata)
        thread.IsBackground = True
        thread.Start()
        bytes = Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(Polecenie)
        Client.Send(bytes, bytes.Length, AdresSterownika)
        ' The reply is only read after this fixed 500 ms wait. A datagram that arrives later fills
        ' Przyszlo_LAN after the check below and is ignored.
        Call Sleep(500)

        ' At least 25 characters are needed because bytes 1 to 25 are read. Because of the
        ' matching ANSI decode, Asc returns each original byte value.
        If Len(Przyszlo_LAN) > 24 Then
            If Hex(Asc(Mid(Przyszlo_LAN, 1, 1))) = "EB" Then
                Od1A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 1, 1)))
                Od2A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 2, 1)))
                Od3A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 3, 1)))
                Od4A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 4, 1)))
                Od5A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 5, 1)))
                Od6A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 6, 1)))
                Od7A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 7, 1)))
                Od8A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 8, 1)))
                Od9A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 9, 1)))
                Od10A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 10, 1)))
                Od11A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 11, 1)))
                Od12A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 12, 1)))
                Od13A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 13, 1)))
                Od14A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 14, 1)))
                Od15A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 15, 1)))
                Od16A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 16, 1)))
                Od17A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 17, 1)))
                Od18A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 18, 1)))
                Od19A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 19, 1)))
                Od20A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 20, 1)))
                Od21A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 21, 1)))
                Od22A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 22, 1)))
                Od23A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 23, 1)))
                Od24A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 24, 1)))
                Od25A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 25, 1)))
                Od1 = Hex_Dec(Od1A)
                Od2 = Hex_Dec(Od2A)
                Od3 = Hex_Dec(Od3A)
                Od4 = Hex_Dec(Od4A)
                Od5 = Hex_Dec(Od5A)
                Od6 = Hex_Dec(Od6A)
                Od7 = Hex_Dec(Od7A)
                Od8 = Hex_Dec(Od8A)
                Od9 = Hex_Dec(Od9A)
                Od10 = Hex_Dec(Od10A)
                Od11 = Hex_Dec(Od11A)
                Od12 = Hex_Dec(Od12A)
                Od13 = Hex_Dec(Od13A)
                Od14 = Hex_Dec(Od14A)
                Od15 = Hex_Dec(Od15A)
                Od16 = Hex_Dec(Od16A)
                Od17 = Hex_Dec(Od17A)
                Od18 = Hex_Dec(Od18A)
                Od19 = Hex_Dec(Od19A)
                Od20 = Hex_Dec(Od20A)
                Od21 = Hex_Dec(Od21A)
                Od22 = Hex_Dec(Od22A)
                Od23 = Hex_Dec(Od23A)
                Od24 = Hex_Dec(Od24A)
                Od25 = Hex_Dec(Od25A)

                ' Recomputes the checksum over the reply's first 23 bytes plus two zero bytes.
                ' This leaves CRC_H and CRC_L in the same form as the last two bytes of a sent
                ' frame.
                LiczbaCCITTdoPoliczenia = Od1A & Od2A & Od3A & Od4A & Od5A & Od6A & Od7A & Od8A & Od9A & Od10A & Od11A & Od12A & Od13A & Od14A & Od15A & Od16A & Od17A & Od18A & Od19A & Od20A & Od21A & Od22A & Od23A & "0000"

                Call LICZENIE_CCITT_ZALVANIX()
            End If
        End If

        ' Success requires the reply's first 13 bytes to equal this fixed sequence. With no reply
        ' every Od*A is "", the joined text is empty, and the failure message is shown.
        If Od1A & Od2A & Od3A & Od4A & Od5A & Od6A & Od7A & Od8A & Od9A & Od10A & Od11A & Od12A & Od13A = "EBEE0102030405060708091011" Then
            MsgBox("Polecenie zostało wykonane", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Zalvanix")
        Else
            MsgBox("Adres IP nie został wpisany do sterownika", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Zalvanix")
        End If

    End Sub

    ''' <summary>
    ''' Converts a number, or numeric text, to uppercase hex with at least two digits: 235 gives
    ''' "EB" and 7 gives "07". Values over 255 give more digits and are not cut.
    ''' </summary>
    Public Function Dec_Hex(Znak)
        On Error Resume Next
        Dim ZnakHex As String
        ZnakHex = Hex(Znak)
        If Len(ZnakHex) < 2 Then
            ZnakHex = "0" & ZnakHex
        End If
        Dec_Hex = ZnakHex
    End Function
    ''' <summary>
    ''' Converts uppercase hex text back to a number. Only the first two characters are used, so
    ''' "EB" gives 14*16+11 = 235 and "7" gives 7. Empty text gives 0, and digits 0 to 9 are
    ''' converted as plain numeric text.
    ''' </summary>
    Public Function Hex_Dec(Znak)
        On Error Resume Next

        Dim ZnakDec As Short = 0
        Dim ZnakHi, ZnakLo As String

        ' Letters are matched in uppercase only, which is the form Hex and Dec_Hex produce.
        If Len(Znak) > 1 Then

            ZnakHi = Mid(Znak, 1, 1)
            If ZnakHi = "A" Then
                ZnakHi = 10
            ElseIf ZnakHi = "B" Then
                ZnakHi = 11
            ElseIf ZnakHi = "C" Then
                ZnakHi = 12
            ElseIf ZnakHi = "D" Then
                ZnakHi = 13
            ElseIf ZnakHi = "E" Then
                ZnakHi = 14
            ElseIf ZnakHi = "F" Then
                ZnakHi = 15
            End If

            ZnakLo = Mid(Znak, 2, 1)
            If ZnakLo = "A" Then
                ZnakLo = 10
            ElseIf ZnakLo = "B" Then
                ZnakLo = 11
            ElseIf ZnakLo = "C" Then
                ZnakLo = 12
            ElseIf ZnakLo = "D" Then
                ZnakLo = 13
            ElseIf ZnakLo = "E" Then
                ZnakLo = 14
            ElseIf ZnakLo = "F" Then
                ZnakLo = 15
            End If

            ZnakDec = CDbl(ZnakHi) * 16 + ZnakLo
        Else
            If Len(Znak) = 1 Then
                ZnakLo = Znak
                If ZnakLo = "A" Then
                    ZnakLo = 10
                ElseIf ZnakLo = "B" Then
                    ZnakLo = 11
                ElseIf ZnakLo = "C" Then
                    ZnakLo = 12
                ElseIf ZnakLo = "D" Then
                    ZnakLo = 13
                ElseIf ZnakLo = "E" Then
                    ZnakLo = 14
                ElseIf ZnakLo = "F" Then
                    ZnakLo = 15
                End If
                ZnakDec = ZnakLo
            Else
                If Len(Znak) = 0 Then ZnakDec = 0
            End If
        End If
        Hex_Dec = ZnakDec

    End Function


    ''' <summary>
    ''' Blocks on Client until one datagram arrives, then decodes it with the ANSI code page so each
    ''' byte becomes one character whose Asc is that byte. When Client is closed the blocked Receive
    ''' throws; the exception is swallowed and the thread ends.
    ''' </summary>
    Private Sub Receivedata()
        Try
            Dim data As Byte()
            Dim AdresNadawcy As IPEndPoint = Nothing
            data = Client.Receive(AdresNadawcy)
            Przyszlo_LAN = Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetString(data, 0, data.Length)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Bitwise CRC over LiczbaCCITTdoPoliczenia with a 16-bit register held in CRC_H:CRC_L, started
    ''' at FFFF, taking data bits most significant first into the low end. The last two bytes must
    ''' be zero so that every real byte is pushed through the whole register. On an empty string the
    ''' loop body still runs once and processes one zero byte.
    ''' </summary>
    Private Sub LICZENIE_CCITT_ZALVANIX()
        On Error Resume Next

        CRC_H = &HFF
        CRC_L = &HFF

        Dim I, KolejneBity As Short
        Dim ILE_POL As Integer

        ILE_POL = Len(LiczbaCCITTdoPoliczenia)
        I = 1
        Do
            Dim BajtDanych As String = Mid(LiczbaCCITTdoPoliczenia, I, 2)
            BajtDanych = Hex_Dec(BajtDanych)
            KolejneBity = 8
            Do While KolejneBity > 0
                ' When the top register bit is set, XOR with 8810 before the left shift is the
                ' same as XOR with 1021 after it, with the low bit flipped. That is why this
                ' branch shifts in the inverted data bit. Worked step: register FFFF with data bit
                ' 1 gives 7788 after the XOR and EFDE after the shift.
                If (CRC_H > 127) Then
                    CRC_H = CRC_H Xor &H88
                    CRC_L = CRC_L Xor &H10

                    If (CRC_L > 127) Then
                        ' CRC_H*2 is computed before Mod 256. Adding 1 when CRC_L is above 127
                        ' carries the top bit of the low byte into the high byte, so the two bytes
                        ' shift as one 16-bit value.
                        CRC_H = CRC_H * 2 Mod 256
                        CRC_H = CRC_H + 1
                    Else
                        CRC_H = CRC_H * 2 Mod 256
                    End If


                    ' The data bit shifted into CRC_L is the top bit of BajtDanych.
                    If (BajtDanych > 127) Then
                        CRC_L = CRC_L * 2 Mod 256
                    Else
                        CRC_L = CRC_L * 2 Mod 256
                        CRC_L = CRC_L + 1
                    End If

                Else
                    CRC_H = CRC_H Xor &H0
                    CRC_L = CRC_L Xor &H0

                    ' Plain shift with no polynomial: the high byte takes the carry from CRC_L,
                    ' and the low byte takes the data bit unchanged.
                    If (CRC_L > 127) Then
                        CRC_H = CRC_H * 2 Mod 256
                        CRC_H = CRC_H + 1
                    Else
                        CRC_H = CRC_H * 2 Mod 256
                    End If
                    If (BajtDanych > 127) Then
                        CRC_L = CRC_L * 2 Mod 256
                        CRC_L = CRC_L + 1
                    Else
                        CRC_L = CRC_L * 2 Mod 256
                    End If
                End If
                ' Doubling modulo 256 moves the next data bit into the top position for the
                ' following step.
                BajtDanych = (CDbl(BajtDanych) * 2 Mod 256)
                KolejneBity = KolejneBity - 1
            Loop
            I = I + 2
        Loop While I < ILE_POL

    End Sub

    ''' <summary>
    ''' Reads the controller's current address. It sends the same frame layout with service byte 04
    ''' and all IP and port bytes zero, then shows what the reply contains.
    ''' </summary>
    Private Sub Klawisz_sprawdz_IP_Click(sender As Object, e As EventArgs) Handles Klawisz_sprawdz_IP.Click

        On Error Resume Next
        Client.Close()
        Client = New UdpClient(1007)
        AdresBR = If(Environment.GetEnvironmentVariable("AdresBR"), "192.168.0.100")
        Od1 = 0
        Od2 = 0
        Od3 = 0
        Od4 = 0
        Od5 = 0
        Od6 = 0
        Od7 = 0
        Od8 = 0
        Od9 = 0
        Od10 = 0
        Od11 = 0
        Od12 = 0
        Od13 = 0
        Od14 = 0
        Od15 = 0
        Od16 = 0
        Od17 = 0
        Od18 = 0
        Od19 = 0
        Od20 = 0
        Od21 = 0
        Od22 = 0
        Od23 = 0
        Od24 = 0
        Od25 = 0

        Od1A = ""
        Od2A = ""
        Od3A = ""
        Od4A = ""
        Od5A = ""
        Od6A = ""
        Od7A = ""
        Od8A = ""
        Od9A = ""
        Od10A = ""
        Od11A = ""
        Od12A = ""
        Od13A = ""
        Od14A = ""
        Od15A = ""
        Od16A = ""
        Od17A = ""
        Od18A = ""
        Od19A = ""
        Od20A = ""
        Od21A = ""
        Od22A = ""
        Od23A = ""
        Od24A = ""
        Od25A = ""

        Dim IP1, IP2, IP3, IP4, IP5, IP6 As String

        Dim bytes As Byte()

        Dim thread As Thread
        Dim AdresSterownika As IPEndPoint
        Dim Polecenie As String

        Dim Deviceaddress As String
        Deviceaddress = "EB"

        Dim Deviceport As String
        Deviceport = "BB"

        Dim DeviceServiceR1, DeviceServiceR2, DeviceServiceR3, DeviceServiceR4, DeviceServiceR5, DeviceServiceR6, DeviceServiceR7 As String
        ' Read request: only this byte differs from the write frame, and it changes the checksum.
        DeviceServiceR1 = "04"
        DeviceServiceR2 = "00"
        DeviceServiceR3 = "00"
        DeviceServiceR4 = "00"
        DeviceServiceR5 = "00"
        DeviceServiceR6 = "00"
        DeviceServiceR7 = "00"

        IP1 = "00"
        IP2 = "00"
        IP3 = "00"
        IP4 = "00"
        IP5 = "00"
        IP6 = "00"

        Dim IP7, CRC_HA, CRC_LA, Port1A1, Port1A2, Port1A3, Port1A4, Port1A5, Port1A6, Port1A7 As String
        IP7 = "00"
        Port1A5 = "00"
        Port1A6 = "00"
        Port1A1 = "00"
        Port1A2 = "00"
        Port1A3 = "00"
        Port1A4 = "00"
        Port1A7 = "00"
        CRC_HA = "00"
        CRC_LA = "00"

        LiczbaCCITTdoPoliczenia = Deviceaddress & Deviceport & DeviceServiceR1 & DeviceServiceR2 & DeviceServiceR3 & DeviceServiceR4 & DeviceServiceR5 & DeviceServiceR6 & DeviceServiceR7 & IP1 & IP2 & IP3 & IP4 & IP5 & IP6 & IP7 & Port1A5 & Port1A6 & Port1A1 & Port1A2 & Port1A3 & Port1A4 & Port1A7 & CRC_HA & CRC_LA

        Call LICZENIE_CCITT_ZALVANIX()

        CRC_HA = Dec_Hex(CRC_H)
        CRC_LA = Dec_Hex(CRC_L)

        Polecenie = Chr(Hex_Dec(Deviceaddress)) & Chr(Hex_Dec(Deviceport)) & Chr(Hex_Dec(DeviceServiceR1)) & Chr(Hex_Dec(DeviceServiceR2)) & Chr(Hex_Dec(DeviceServiceR3)) & Chr(Hex_Dec(DeviceServiceR4)) & Chr(Hex_Dec(DeviceServiceR5)) & Chr(Hex_Dec(DeviceServiceR6)) & _
            Chr(Hex_Dec(DeviceServiceR7)) & Chr(Hex_Dec(IP1)) & Chr(Hex_Dec(IP2)) & Chr(Hex_Dec(IP3)) & Chr(Hex_Dec(IP4)) & Chr(Hex_Dec(IP5)) & Chr(Hex_Dec(IP6)) & Chr(Hex_Dec(IP7)) & Chr(Hex_Dec(Port1A5)) & Chr(Hex_Dec(Port1A6)) & Chr(Hex_Dec(Port1A1)) & Chr(Hex_Dec(Port1A2)) & Chr(Hex_Dec(Port1A3)) & _
            Chr(Hex_Dec(Port1A4)) & Chr(Hex_Dec(Port1A7)) & Chr(Hex_Dec(CRC_HA)) & Chr(Hex_Dec(CRC_LA))

        Przyszlo_LAN = ""

        AdresSterownika = New IPEndPoint(IPAddress.Parse(AdresBR), PortBR)
        thread = New Thread(AddressOf Receivedata)
        thread.IsBackground = True
        thread.Start()
        bytes = Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(Polecenie)
        Client.Send(bytes, bytes.Length, AdresSterownika)
        Call Sleep(500)

        If Len(Przyszlo_LAN) > 24 Then
            If Hex(Asc(Mid(Przyszlo_LAN, 1, 1))) = "EB" Then
                Od1A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 1, 1)))
                Od2A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 2, 1)))
                Od3A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 3, 1)))
                Od4A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 4, 1)))
                Od5A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 5, 1)))
                Od6A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 6, 1)))
                Od7A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 7, 1)))
                Od8A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 8, 1)))
                Od9A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 9, 1)))
                Od10A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 10, 1)))
                Od11A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 11, 1)))
                Od12A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 12, 1)))
                Od13A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 13, 1)))
                Od14A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 14, 1)))
                Od15A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 15, 1)))
                Od16A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 16, 1)))
                Od17A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 17, 1)))
                Od18A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 18, 1)))
                Od19A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 19, 1)))
                Od20A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 20, 1)))
                Od21A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 21, 1)))
                Od22A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 22, 1)))
                Od23A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 23, 1)))
                Od24A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 24, 1)))
                Od25A = Dec_Hex(Asc(Mid(Przyszlo_LAN, 25, 1)))
                Od1 = Hex_Dec(Od1A)
                Od2 = Hex_Dec(Od2A)
                Od3 = Hex_Dec(Od3A)
                Od4 = Hex_Dec(Od4A)
                Od5 = Hex_Dec(Od5A)
                Od6 = Hex_Dec(Od6A)
                Od7 = Hex_Dec(Od7A)
                Od8 = Hex_Dec(Od8A)
                Od9 = Hex_Dec(Od9A)
                Od10 = Hex_Dec(Od10A)
                Od11 = Hex_Dec(Od11A)
                Od12 = Hex_Dec(Od12A)
                Od13 = Hex_Dec(Od13A)
                Od14 = Hex_Dec(Od14A)
                Od15 = Hex_Dec(Od15A)
                Od16 = Hex_Dec(Od16A)
                Od17 = Hex_Dec(Od17A)
                Od18 = Hex_Dec(Od18A)
                Od19 = Hex_Dec(Od19A)
                Od20 = Hex_Dec(Od20A)
                Od21 = Hex_Dec(Od21A)
                Od22 = Hex_Dec(Od22A)
                Od23 = Hex_Dec(Od23A)
                Od24 = Hex_Dec(Od24A)
                Od25 = Hex_Dec(Od25A)

                LiczbaCCITTdoPoliczenia = Od1A & Od2A & Od3A & Od4A & Od5A & Od6A & Od7A & Od8A & Od9A & Od10A & Od11A & Od12A & Od13A & Od14A & Od15A & Od16A & Od17A & Od18A & Od19A & Od20A & Od21A & Od22A & Od23A & "0000"

                Call LICZENIE_CCITT_ZALVANIX()
            End If
        End If

        ' Rebinding ends a receiver thread that is still waiting because no reply came, and frees
        ' the port for the next click.
        Client.Close()
        Client = New UdpClient(1007)

        ' With no reply, or one not starting with EB, Od1A is still "" and the error is shown.
        If Od1A = "EB" Then
            ' In the reply, bytes 2 to 5 hold the IP octets and bytes 6 and 7 the port, high byte
            ' first. For example 03 and EF give 3*256+239 = 1007.
            MsgBox("adres IP: " & Od2 & "." & Od3 & "." & Od4 & "." & Od5 & "  Port: " & Od6 * 256 + Od7)
        Else
            MsgBox("Adres IP nie został odczytany ze sterownika", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Zalvanix")
        End If

    End Sub
End Class
