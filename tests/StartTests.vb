' The Start form's jobs, run through the form itself against the controller stand-in in stubs/.
Public Class StartTests
    ''' <summary>
    ''' The form under test; Otworz creates and shows it, and Zamknij closes it after every test.
    ''' </summary>
    Dim Okno As Start
    ''' <summary>
    ''' The controller process that Otworz starts; it loops until killed, so Zamknij kills it.
    ''' </summary>
    Dim Sterownik As Process

    ' Starts a fresh stand-in at 127.0.0.2, points the form at it and shows the form.
    Sub Otworz()
        Sterownik = Uruchom(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "Sterownik.exe"), "127.0.0.2")
        ' Reading the first output line waits for "listening on", so the controller's socket is
        ' bound before the form sends its first frame.
        Sterownik.StandardOutput.ReadLine()
        Environment.SetEnvironmentVariable("AdresBR", "127.0.0.2")
        Okno = New Start()
        Okno.Show()
    End Sub

    Function Uruchom(Plik As String, Argumenty As String) As Process
        ' Runs the executable under mono with its path quoted, so a test directory with spaces
        ' stays one argument; output is redirected so the ready line can be read.
        Return Process.Start(New ProcessStartInfo("mono", """" & Plik & """ " & Argumenty) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    ' Clicks the button and returns the text of the MsgBox it opens, then closes the box.
    Function Kliknij(Nazwa As String) As String
        Dim Tekst As String = Nothing
        ' This is a WinForms timer, so Tick runs on the UI thread inside the modal box's message
        ' loop while PerformClick is still blocked.
        Dim Zegar As New Timer With {.Interval = 100}
        AddHandler Zegar.Tick, Sub()
                                   For Each Forma As Form In Application.OpenForms
                                       ' Looked up by reflection; the first open form that has a
                                       ' private instance msgbox_text field is taken as the box,
                                       ' and forms without it, such as Okno, are skipped.
                                       Dim Pole = Forma.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If Pole IsNot Nothing Then
                                           Tekst = Pole.GetValue(Forma)
                                           Zegar.Stop()
                                           Forma.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Zegar.Start()
        ' Returns only after the box is closed, so Tekst is set by then; if no box opens, this
        ' waits and Tekst stays Nothing.
        DirectCast(Okno.Controls(Nazwa), Button).PerformClick()
        ' Disposing stops the timer, so it cannot close a box from a later click.
        Zegar.Dispose()
        Return Tekst
    End Function

    ''' <summary>
    ''' Passing an empty string leaves that field blank.
    ''' </summary>
    Sub Wpisz(IP1 As String, IP2 As String, IP3 As String, IP4 As String, Port As String)
        Okno.Controls("txt_IP_1").Text = IP1
        Okno.Controls("txt_IP_2").Text = IP2
        Okno.Controls("txt_IP_3").Text = IP3
        Okno.Controls("txt_IP_4").Text = IP4
        Okno.Controls("txt_Port").Text = Port
    End Sub

    <TearDown> Public Sub Zamknij()
        If Okno IsNot Nothing Then
            Okno.Client.Close()
            Okno.Close()
            Okno = Nothing
        End If
        If Sterownik IsNot Nothing Then
            Sterownik.Kill()
            Sterownik.WaitForExit()
            Sterownik = Nothing
        End If
    End Sub

    <Test> Public Sub Start_pokazuje_okno()
        Otworz()
        Assert.IsTrue(Okno.Visible)
        Assert.AreEqual("zmiana adresu IP", Okno.Text)
        For Each Pole In {"txt_IP_1", "txt_IP_2", "txt_IP_3", "txt_IP_4"}
            Assert.IsInstanceOf(Of TextBox)(Okno.Controls(Pole))
        Next
        Assert.AreEqual({"1007", "1008", "1009", "1010"}, DirectCast(Okno.Controls("txt_Port"), ComboBox).Items)
        Assert.AreEqual("Zmień IP", Okno.Controls("Klawisz_zmien_IP").Text)
        Assert.AreEqual("Sprawdź IP", Okno.Controls("Klawisz_sprawdz_IP").Text)
        Assert.AreEqual("Koniec", Okno.Controls("Klawisz_koniec").Text)
    End Sub

    <Test> Public Sub Koniec_konczy_program()
        ' The whole application runs in its own process, so the test can observe its exit and exit
        ' code.
        Dim Program = Uruchom(GetType(Start).Assembly.Location, "")
        ' timeout caps each xdotool call at 10 seconds; the output read back is the window id from
        ' the search.
        Dim Xdotool = Function(Argumenty As String) Process.Start(New ProcessStartInfo("timeout", "10 xdotool " & Argumenty) With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
        Dim Id = Xdotool("search --sync --onlyvisible --name ""zmiana adresu IP""").Trim()
        ' The coordinates are relative to the found window; after the 1.5 s pause, Return is
        ' pressed.
        Xdotool("mousemove --window " & Id & " 281 23 click 1")
        Threading.Thread.Sleep(1500)
        Xdotool("key Return")
        ' On a 5-second timeout the process is killed first, so no instance outlives a failed
        ' assertion.
        Dim Skonczyl = Program.WaitForExit(5000)
        If Not Skonczyl Then Program.Kill()
        Assert.IsTrue(Skonczyl, "the program did not end")
        Assert.AreEqual(0, Program.ExitCode)
    End Sub

    <Test> Public Sub ZmienIP_zapisuje_a_SprawdzIP_odczytuje()
        Otworz()
        ' Port 1009 travels as bytes 03 F1 (3*256+241), and the later read must bring back the
        ' same octets and port.
        Wpisz("10", "1", "2", "200", "1009")
        Assert.AreEqual("Polecenie zostało wykonane", Kliknij("Klawisz_zmien_IP"))
        Assert.AreEqual("adres IP: 10.1.2.200  Port: 1009", Kliknij("Klawisz_sprawdz_IP"))
    End Sub

    <Test> Public Sub SprawdzIP_na_nowym_sterowniku()
        Otworz()
        ' A controller that has not been written to reports its own bind address and port 1007.
        Assert.AreEqual("adres IP: 127.0.0.2  Port: 1007", Kliknij("Klawisz_sprawdz_IP"))
        ' A controller at 127.0.0.3 that does not answer.
        Using Milczy As New UdpClient()
            Milczy.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Milczy.Client.Bind(New IPEndPoint(IPAddress.Parse("127.0.0.3"), 1007))
            Environment.SetEnvironmentVariable("AdresBR", "127.0.0.3")
            Assert.AreEqual("Adres IP nie został odczytany ze sterownika", Kliknij("Klawisz_sprawdz_IP"))
        End Using
    End Sub

    <Test> Public Sub ZmienIP_z_pustym_polem_nie_zapisuje()
        Otworz()
        Wpisz("10", "1", "", "200", "1009")
        Assert.AreEqual("Adres IP nie został wpisany do sterownika", Kliknij("Klawisz_zmien_IP"))
    End Sub

    <Test> Public Sub Dec_Hex_i_Hex_Dec()
        Otworz()
        ' The output is padded to at least two digits, so 5 gives "05", while 1007 gives "3EF"
        ' (3*256+14*16+15); Hex_Dec("") gives 0.
        Assert.AreEqual("05", Okno.Dec_Hex(5))
        Assert.AreEqual("C0", Okno.Dec_Hex(192))
        Assert.AreEqual("3EF", Okno.Dec_Hex(1007))
        Assert.AreEqual(192, Okno.Hex_Dec("C0"))
        Assert.AreEqual(11, Okno.Hex_Dec("B"))
        Assert.AreEqual(0, Okno.Hex_Dec(""))
    End Sub
End Class
