' Tests of the window's jobs (../shared/JOBS.md), run with stubs/ first on PATH, MONO_IOMAP=all
' and an X display, as the README's test command does.
Public Class AnalisiReteTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary home folder, made unique by a GUID, because xUnit builds a
    ''' new instance of the class for every test and no test should see another's files.
    ''' </summary>
    ReadOnly home As String = Path.Combine(Path.GetTempPath(), "analisirete-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is the user-level eMule folder where the window is expected to find
    ''' config/preferences.ini when no registry entry points elsewhere.
    ''' </summary>
    ReadOnly cartellaEmuleUtente As String = Path.Combine(home, "AppData", "Local", "eMule")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(home, "Desktop"))
        ' USERPROFILE is set so that the Desktop and AppData paths the tests check fall inside the
        ' temporary home. Desktop must already exist, because ipconfig.txt is written there.
        Environment.SetEnvironmentVariable("USERPROFILE", home)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the Desktop, eMule and config folders that the tests
        ' created.
        Directory.Delete(home, True)
    End Sub

    ' Writes <cartella>/config/preferences.ini as eMule keeps it.
    Private Shared Sub ScriviPreferences(cartella As String, tcp As String, udp As String)
        Directory.CreateDirectory(Path.Combine(cartella, "config"))
        ' The port values are written verbatim on CRLF lines, so the tests can expect the same
        ' strings back in the window's "Porte:" line.
        File.WriteAllText(Path.Combine(cartella, "config", "preferences.ini"),
                          "[eMule]" & vbCrLf & "Port=" & tcp & vbCrLf & "UDPPort=" & udp & vbCrLf)
    End Sub

    ' Makes and shows the window, so that its Load runs.
    Private Shared Function ApriFinestra() As Global.AnalisiRete.AnalisiRete
        Dim finestra As New Global.AnalisiRete.AnalisiRete()
        finestra.Show()
        ' DoEvents pumps the pending messages, so Load has finished and Risultati is filled before
        ' the caller asserts.
        Application.DoEvents()
        Return finestra
    End Function

    ' Clicks, and closes the message box that the click opens.
    Private Shared Sub CliccaEChiudiMessaggio(clic As Action)
        ' The click opens a modal message box whose own loop still runs this timer. Every 300 ms
        ' it closes each open form except the window, which ends the modal loop and lets clic
        ' return. The list is copied first because closing a form changes OpenForms while it is
        ' being walked.
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If Not TypeOf f Is Global.AnalisiRete.AnalisiRete Then f.Close()
                                       Next
                                   End Sub
            timer.Start()
            clic()
        End Using
    End Sub

    ' Each adapter with an IPv4 gateway: description, IPv4 address and MAC as the window lists them.
    Private Shared Function SchedeConGateway() As List(Of String())
        Dim schede As New List(Of String())
        For Each n As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            Dim proprieta = n.GetIPProperties()
            ' Only the first gateway is examined, and the adapter is skipped when it has none,
            ' when that gateway is not IPv4, or when it is 0.0.0.0.
            If proprieta.GatewayAddresses.Count = 0 OrElse proprieta.GatewayAddresses(0).Address.AddressFamily <> Net.Sockets.AddressFamily.InterNetwork _
                OrElse proprieta.GatewayAddresses(0).Address.ToString() = "0.0.0.0" Then Continue For
            ' The last IPv4 unicast address is taken. "non pervenuto" stands in when the adapter
            ' has no IPv4 address.
            Dim ipv4 = proprieta.UnicastAddresses.LastOrDefault(Function(a) a.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
            ' Each "#" in the description becomes "n.". The regex puts a colon after every pair of
            ' characters except the last, so 001A2B3C4D5E becomes 00:1A:2B:3C:4D:5E.
            schede.Add({n.Description.Replace("#", "n."),
                        If(ipv4 Is Nothing, "non pervenuto", ipv4.Address.ToString()),
                        Text.RegularExpressions.Regex.Replace(n.GetPhysicalAddress().ToString(), "(..)(?!$)", "$1:")})
        Next
        Return schede
    End Function

    <Fact>
    Public Sub Avvio_MostraFinestraSistemaENomePC()
        ' The program's own start makes this default instance the main form.
        Using finestra = Global.AnalisiRete.My.MyProject.Forms.AnalisiRete
            finestra.Show()
            Assert.Equal("Analisi Rete", finestra.Text)
            Assert.StartsWith("Analisi Rete - Team Supporto." & vbCrLf & vbCrLf & "Sistema operativo: ", finestra.Risultati.Text)
            Assert.Contains(vbCrLf & "Nome PC: " & Environment.MachineName & vbCrLf, finestra.Risultati.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnalisiRete_ElencaSchedeConIPv4EMac()
        Using finestra = ApriFinestra()
            ' On a machine with no adapter that passes these checks, the loop asserts nothing.
            For Each scheda In SchedeConGateway()
                Assert.Contains("Scheda: " & scheda(0) & vbCrLf & vbCrLf & "Indirizzo IP/IPv4: " & scheda(1) & vbCrLf &
                                "Indirizzo fisico(MAC Address):  " & scheda(2) & vbCrLf, finestra.Risultati.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Porte_DaRegistroDaCartellaUtenteONessunFile()
        Using finestra = ApriFinestra()
            ' With no preferences.ini in any location, the text ends with the hint for reading the
            ' ports, and the config button is disabled with its not-found label.
            Assert.EndsWith(vbCrLf & "Leggere i valori delle porte in eMule->Opzioni->Connessione->Porte del Client TCP/UDP", finestra.Risultati.Text)
            Assert.False(finestra.apri_cartella_config.Enabled)
            Assert.Equal("Cartella /Config di eMule non trovata", finestra.apri_cartella_config.Text)
        End Using

        ScriviPreferences(cartellaEmuleUtente, "4662", "4672")
        Using finestra = ApriFinestra()
            Assert.EndsWith(vbCrLf & "Porte: TCP= 4662 , UDP= 4672", finestra.Risultati.Text)
            Assert.True(finestra.apri_cartella_config.Enabled)
        End Using

        ' The registry comes before the user's folder.
        Dim cartellaInstallazione = Path.Combine(home, "eMule") & Path.DirectorySeparatorChar
        ScriviPreferences(cartellaInstallazione, "5662", "5672")
        ' The default value of ed2k's DefaultIcon key holds the exe path plus ",1". The Finally
        ' block deletes the key so that later tests fall back to the user folder.
        Registry.CurrentUser.CreateSubKey("Software\Classes\ed2k\DefaultIcon").SetValue("", cartellaInstallazione & "emule.exe,1")
        Try
            Using finestra = ApriFinestra()
                Assert.EndsWith(vbCrLf & "Porte: TCP= 5662 , UDP= 5672", finestra.Risultati.Text)
            End Using
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\ed2k")
        End Try
    End Sub

    <Fact>
    Public Sub Refresh_RileggePorteSenzaRipetere()
        ScriviPreferences(cartellaEmuleUtente, "4662", "4672")
        Using finestra = ApriFinestra()
            ' The ports are changed after Load, so only a reread during Refresh can show 1111 and
            ' 2222.
            ScriviPreferences(cartellaEmuleUtente, "1111", "2222")
            finestra.Tasto_Refresh.PerformClick()
            Assert.EndsWith(vbCrLf & "Porte: TCP= 1111 , UDP= 2222", finestra.Risultati.Text)
            Assert.DoesNotContain("4662", finestra.Risultati.Text)
            ' Splitting on the header gives one more part than its occurrences, so exactly one
            ' header yields 2 parts. This shows that Refresh replaces the text rather than
            ' appending to it.
            Assert.Equal(1, Split(finestra.Risultati.Text, "Team Supporto.").Length - 1)
        End Using
    End Sub

    <Fact>
    Public Sub CopiaEMenuCopia_RiepilogoNegliAppunti()
        ScriviPreferences(cartellaEmuleUtente, "4662", "4672")
        Using finestra = ApriFinestra()
            ' Under Mono a right-click shows the TextBox's ContextMenu, when one is set, instead of its ContextMenuStrip.
            Assert.Null(finestra.Risultati.ContextMenu)
            For Each clic As Action In New Action() {AddressOf finestra.Copia.PerformClick, AddressOf finestra.Copia_TextArea_MenuItem.PerformClick}
                ' Seeding the clipboard with "vuoto" means a click that copies nothing leaves a
                ' value that fails the asserts below.
                Clipboard.SetText("vuoto")
                CliccaEChiudiMessaggio(clic)
                Dim riepilogo = Clipboard.GetText()
                Assert.Contains(" - o.s.:", riepilogo)
                Assert.Contains(" - nome pc: " & LCase(Environment.MachineName) & " - ", riepilogo)
                For Each scheda In SchedeConGateway()
                    ' The summary is lowercase and joins its fields with " - ". The MAC keeps the
                    ' double space that follows the colon in the window text.
                    Assert.Contains("scheda: " & LCase(scheda(0)) & " - ip/ipv4: " & scheda(1) & " - mac:  " & LCase(scheda(2)) & " - ", riepilogo)
                Next
                Assert.EndsWith(" - porte: tcp= 4662 , udp= 4672", riepilogo)
                ' The line breaks of the window text must not survive into the single-line
                ' summary.
                Assert.DoesNotContain(vbLf, riepilogo)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub IPConfigEMenuSalva_ScrivonoIpconfigSulDesktop()
        Dim file = Path.Combine(home, "Desktop", "ipconfig.txt")
        Using finestra = ApriFinestra()
            For Each clic As Action In New Action() {AddressOf finestra.Crea_ipConfig.PerformClick, AddressOf finestra.SalvaIpconfigtxt_TextArea_MenuItem.PerformClick}
                ' Deleting the file first proves that this click, not the previous one, wrote it.
                IO.File.Delete(file)
                CliccaEChiudiMessaggio(clic)
                Assert.Contains("Nome host . . . . . . . . . . . . . . : " & Environment.MachineName, IO.File.ReadAllText(file))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ApriCartellaConfig_ApreLaCartellaInExplorer()
        ScriviPreferences(cartellaEmuleUtente, "4662", "4672")
        ' The explorer.exe found first on PATH is expected to append a line naming each opened
        ' folder to this log in the temp folder.
        Dim registro = Path.Combine(Path.GetTempPath(), "explorer.log")
        Dim riga = "Aperta la cartella: " & Path.Combine(cartellaEmuleUtente, "config")
        Using finestra = ApriFinestra()
            finestra.apri_cartella_config.PerformClick()
        End Using
        ' Shell does not wait for explorer.exe.
        Dim attesa = Stopwatch.StartNew()
        ' The loop polls every 100 ms for up to 10 seconds. If the line never appears, the Assert
        ' that follows reports the failure.
        While Not (IO.File.Exists(registro) AndAlso IO.File.ReadAllText(registro).Contains(riga)) AndAlso attesa.Elapsed.TotalSeconds < 10
            Threading.Thread.Sleep(100)
        End While
        Assert.Contains(riga, IO.File.ReadAllText(registro))
    End Sub
End Class
