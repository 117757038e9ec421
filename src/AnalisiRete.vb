' Collects the machine's network setup and the ed2k client's port settings into two outputs: the
' Risultati text box for display, and the single-line output string that is lowercased and put on
' the clipboard. Each action (load, refresh, copy, open config folder) first runs LeggiFileConfig,
' which finds preferences.ini through RicercaPercorsoPreferences and fills porte. It then runs
' IPConfig, which rebuilds Risultati and output and appends porte last, so that order is required.
' The fields percorso, output and porte are the state shared between these steps. Separate
' handlers save the text of "ipconfig /all" to a file on the user's desktop.
Imports System.Net.NetworkInformation
Imports System.Security.Principal

Public Class AnalisiRete
    Dim nomePC As String = My.Computer.Name
    Dim sistemaoperativo As String = My.Computer.Info.OSFullName
    Dim user_home As String = Environment.GetEnvironmentVariable("USERPROFILE")
    ''' <summary>
    ''' Runs during field initialization, before the form loads; the result is used only to build
    ''' the Documents and Settings fallback path in RicercaPercorsoPreferences.
    ''' </summary>
    Dim user_name As String = GetUserName()
    ''' <summary>
    ''' Holds either the full path of preferences.ini or the sentinel "non_trovato", which
    ''' LeggiFileConfig and apri_cartella_config_Click both test.
    ''' </summary>
    Dim percorso As String = ""
    ''' <summary>
    ''' Rebuilt from scratch by each IPConfig call, starting from the current time, so the clipboard
    ''' always gets the latest scan.
    ''' </summary>
    Dim output As String = ""
    ''' <summary>
    ''' Written by LeggiFileConfig and read by IPConfig; if reading the file throws, it keeps the
    ''' value from the previous call.
    ''' </summary>
    Dim porte As String = ""

    Private Sub AnalisiRete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        ' Mono's TextBox brings its own ContextMenu, which would show instead of ContextMenu_TextArea.
        Risultati.ContextMenu = Nothing
        ' Ports are read first because IPConfig ends by appending porte.
        LeggiFileConfig()
        IPConfig()

    End Sub

    ''' <summary>
    ''' Scans preferences.ini line by line. The text after the first "=" on a line containing
    ''' "Port=" becomes tcp, and the first line containing "UDPPort=" becomes udp and stops the
    ''' scan. The UDPPort test comes first because "UDPPort=" also contains "Port=". Example:
    ''' "Port=4662" followed by "UDPPort=4672" gives "Porte: TCP= 4662 , UDP= 4672".
    ''' </summary>
    Private Sub LeggiFileConfig()
        percorso = RicercaPercorsoPreferences()
        If percorso = "non_trovato" Then
            porte = "Leggere i valori delle porte in eMule->Opzioni->Connessione->Porte del Client TCP/UDP"
            ' With no file found, the folder button is disabled and porte tells the user where to
            ' read the ports by hand.
            apri_cartella_config.Enabled = False
            apri_cartella_config.Text = "Cartella /Config di eMule non trovata"
        Else
            Dim split() As String
            Dim tcp As String = ""
            Dim udp As String = ""
            Try
                apri_cartella_config.Enabled = True
                apri_cartella_config.Text = "Apri cartella /Config di eMule"
                Dim fstream As System.IO.StreamReader = System.IO.File.OpenText(percorso)
                Dim line As String
                Dim trovato As Boolean = False
                ' Lines after the UDP match are never read, so tcp holds the last Port= line seen
                ' before it.
                While fstream.Peek() <> -1 And Not trovato
                    line = fstream.ReadLine()
                    If (line.IndexOf("UDPPort=") <> -1) Then
                        split = Strings.Split(line, "=")
                        udp = split(1)
                        trovato = True
                    ElseIf (line.IndexOf("Port=") <> -1) Then
                        split = Strings.Split(line, "=")
                        tcp = split(1)
                    End If
                End While
                fstream.Close()
                ' Reached only if reading completes; the empty Catch leaves porte and the button
                ' state as they were.
                porte = "Porte: TCP= " + tcp + " , UDP= " + udp
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Overwrites Risultati with a header, then appends one block per adapter whose first gateway
    ''' is an IPv4 address other than 0.0.0.0. output gets the same data on one line, with fields
    ''' separated by " - " for pasting. Adapters without such a gateway appear in neither output.
    ''' </summary>
    Private Sub IPConfig()
        Dim descrizioneINTERFACCIA As String = ""
        Dim macaddress As String = ""
        Dim gateway As String = ""
        Dim indirizzo_ip As String = ""
        Dim app As String
        output = Now.ToString

        ' Recupera una matrice di oggetti NetworkInterface che seleziona
        ' la configurazione IP di rete corrente e intende rappresentare questo computer.
        Dim adapters As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

        Risultati.Text = "Analisi Rete - Team Supporto." + vbCrLf + vbCrLf + "Sistema operativo: " + sistemaoperativo + vbCrLf + "Nome PC: " + nomePC + vbCrLf + vbCrLf
        ' Shortens the OS name for the clipboard line, e.g. "Microsoft Windows 10 Pro" becomes "
        ' 10 Pro".
        output = output + " - O.S.:" + Replace(sistemaoperativo, "Microsoft Windows", "") + " - Nome PC: " + nomePC + " - "

        ' Per l'adattatore corrente, ottiene e visualizza il nome, il tipo e lo stato dell'interfaccia nonchè
        ' i un insieme di  indirizzi unicast assegnati ad esso.
        For Each n As NetworkInterface In adapters

            ' Example: "Adapter #2" becomes "Adapter n.2".
            descrizioneINTERFACCIA = Replace(n.Description, "#", "n.")
            ' The leading space separates the address from its label; the trailing ":" left by the
            ' loop is removed below.
            macaddress = " "

            app = n.GetPhysicalAddress().ToString()

            '' Inserisce ":" ogni due caratteri dell'indirizzo fisico,
            '' ad esempio 001FC65AEE60 lo trasforma in 00:1F:C6:5A:EE:60

            For i = 0 To Len(app) - 1 Step 2
                macaddress = macaddress + app.Substring(i, 2) + ":"
            Next

            ' Drops the final ":"; for an empty physical address the string is just " ", and
            ' Substring(0, 0) yields an empty string.
            macaddress = macaddress.Substring(0, Len(macaddress) - 1)

            Dim Host As IPInterfaceProperties = n.GetIPProperties()
            With Host
                ' Visualizza l'indirizzo IP unicast dell'adattatore, se presente.
                indirizzo_ip = "non pervenuto"
                If .UnicastAddresses.Count > 0 Then
                    ' Each IPv4 match overwrites the previous one, so the last IPv4 address in the
                    ' list is the one reported.
                    For i = 0 To .UnicastAddresses.Count - 1
                        ' An address containing "." is taken as IPv4; an adapter without one keeps
                        ' "non pervenuto".
                        If (.UnicastAddresses(i).Address.ToString.IndexOf(".") <> -1) Then
                            indirizzo_ip = .UnicastAddresses(i).Address.ToString
                        End If

                    Next
                Else
                End If

                ' Visualizza l'indirizzo IP gateway predefinito più importante e
                ' l'indirizzo MAC dell'adattatore, se presente.
                If .GatewayAddresses.Count > 0 Then
                    If .GatewayAddresses(0).Address.ToString.IndexOf(".") <> -1 And .GatewayAddresses(0).Address.ToString <> "0.0.0.0" Then
                        gateway = .GatewayAddresses(0).Address.ToString()

                        'Scriviamo sulla TextArea
                        Risultati.AppendText("Scheda: " & descrizioneINTERFACCIA + vbCrLf + vbCrLf + "Indirizzo IP/IPv4: " + indirizzo_ip + vbCrLf + "Indirizzo fisico(MAC Address): " + macaddress + vbCrLf + "Gateway predefinito: " + gateway + vbCrLf)
                        Risultati.AppendText("---------" & vbCrLf)

                        'Scriviamo la stringa nel clipboard temporaneo
                        'con informazioni per il supporto e un separatore -(trattino) a
                        'delimitare il campo se l'utente deve incollarlo sul browser internet.
                        output = output + "Scheda: " + descrizioneINTERFACCIA + " - IP/IPv4: " + indirizzo_ip + " - MAC: " + macaddress + " - Gateway: " + gateway + " - "
                    Else
                    End If
                End If

            End With
        Next

        ' Runs after every adapter, so the ports are always the last block in both outputs.
        Risultati.AppendText(porte)
        output = output + porte

    End Sub

    ''' <summary>
    ''' Repeats the load sequence so the text box and output reflect the current state.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tasto_Refresh.Click
        LeggiFileConfig()
        IPConfig()
    End Sub

    ''' <summary>
    ''' Looks up the ed2k DefaultIcon value in three registry locations in turn (HKCR, per-user
    ''' Classes, machine Classes), then tries fixed folders. It returns the first preferences.ini
    ''' that exists, or "non_trovato". Each registry attempt has its own Try, so an exception on one
    ''' location moves on to the next.
    ''' </summary>
    Public Function RicercaPercorsoPreferences() As String
        '' Questo path può contenere le cartelle di emule
        '' Comprese eventuali cartelle addizionali
        '' La stringa viene ricavata da Left("string", x) leggendone i primi x caratteri
        Dim path_string_OK As String
        Dim path_string_read As String

        'Try perché da errore su virtualbox di MS/Win senza ADMIN:
        '(An unhandeled exceptione of type 'System.Security.SecurityException' occurred in
        'Microsoft.VisualBasic.dll) 
        Try
            'Bisogna cercare all'interno il percorso del programma EMULE.exe il resto sono informazioni reduntanti
            path_string_read = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\ed2k\DefaultIcon", _
                                       "", Nothing)

            Dim pos1 As Integer

            ' In VB a String compared with Nothing is treated as "", so both a missing value and
            ' an empty value skip the parse.
            If path_string_read <> Nothing Then
                ' The search ignores case because of LCase and CompareMethod.Text, and InStr
                ' returns 0 when there is no match. Example: if the executable name starts at
                ' position 11, after "C:\Apps\X\", Left keeps 10 characters, giving
                ' "C:\Apps\X\config\preferences.ini".
                pos1 = InStr(LCase(path_string_read), "emule.exe", CompareMethod.Text)
                If pos1 <> 0 Then
                    path_string_OK = (Strings.Left(path_string_read, pos1 - 1)) & "config\preferences.ini"
                    If System.IO.File.Exists(path_string_OK) Then
                        Return path_string_OK

                    End If
                End If

            End If

        Catch ex As Exception
        End Try
        ' Same parse, against the per-user class registration.
        Try
            '-----------------------------------------------------------------------

            path_string_read = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\ed2k\DefaultIcon", _
                                       "", Nothing)

            Dim pos2 As Integer

            If path_string_read <> Nothing Then
                pos2 = InStr(LCase(path_string_read), "emule.exe", CompareMethod.Text)
                If pos2 <> 0 Then
                    path_string_OK = (Strings.Left(path_string_read, pos2 - 1)) & "config\preferences.ini"
                    If System.IO.File.Exists(path_string_OK) Then
                        Return path_string_OK


                    End If
                End If

            End If
            '----------------------------------------------------------------------
        Catch ex As Exception
        End Try
        Try

            ' Same parse, against the machine-wide class registration.
            path_string_read = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\ed2k\DefaultIcon", _
                                       "", Nothing)

            Dim pos3 As Integer

            If path_string_read <> Nothing Then
                pos3 = InStr(LCase(path_string_read), "emule.exe", CompareMethod.Text)
                If pos3 <> 0 Then
                    path_string_OK = (Strings.Left(path_string_read, pos3 - 1)) & "config\preferences.ini"
                    If System.IO.File.Exists(path_string_OK) Then
                        Return path_string_OK

                    End If
                End If

            End If



        Catch ex As Exception

        End Try

        ' Fixed locations are tried in this order, and the first existing file wins.
        path_string_OK = user_home + "\AppData\Local\eMule\config\preferences.ini"
        If System.IO.File.Exists(path_string_OK) Then
            Return path_string_OK

        Else
            path_string_OK = ("C:\Program Files (x86)\eMule\config\preferences.ini")
            If System.IO.File.Exists(path_string_OK) Then
                Return path_string_OK

            Else
                path_string_OK = ("C:\ProgramData\eMule\config\preferences.ini")
                If System.IO.File.Exists(path_string_OK) Then
                    Return path_string_OK

                Else
                    path_string_OK = ("C:\Programmi\eMule\config\preferences.ini")

                    If System.IO.File.Exists(path_string_OK) Then
                        Return path_string_OK

                    Else
                        '' Per Win XP -- C:\Documents and Settings\user\Dati applicazioni\
                        path_string_OK = ("C:\Documents and Settings\" + user_name + "\Dati applicazioni\eMule\config\preferences.ini")
                        If System.IO.File.Exists(path_string_OK) Then
                            Return path_string_OK

                        Else
                            ' This sentinel is what LeggiFileConfig and apri_cartella_config_Click
                            ' compare against.
                            Return "non_trovato"
                        End If
                    End If

                End If

            End If
        End If


    End Function
    Public Function GetUserName() As String
        If TypeOf My.User.CurrentPrincipal Is WindowsPrincipal Then
            Dim parts() As String = Split(My.User.Name, _
                "\")
            Return parts(1)
        Else
            Return My.User.Name
        End If
    End Function


    ''' <summary>
    ''' Rescans before copying so the clipboard holds fresh data; Clear empties the clipboard first,
    ''' and the whole string is lowercased.
    ''' </summary>
    Private Sub Copia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copia.Click
        LeggiFileConfig()
        IPConfig()
        Clipboard.Clear()
        'Copiamo la stringa nel clipboard temporaneo
        'e invitiamo l'utente con la MessageBox a incollarla su un campo di testo in alcune pagine web
        Clipboard.SetText(LCase(output))
        MessageBox.Show("Configurazione di rete copiata. Premere CTRL+V per incollare i dati ad un operatore")

    End Sub

    ''' <summary>
    ''' Runs "ipconfig /all" with no window and its standard output redirected. ReadToEnd waits
    ''' until the process closes that stream, and WriteAllText replaces any existing ipconfig.txt on
    ''' the desktop.
    ''' </summary>
    Private Sub Crea_ipConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Crea_ipConfig.Click
        '' Scrive il file ipconfig.txt su desktop
        Dim startInfo As New ProcessStartInfo("ipconfig.exe", "/all")
        startInfo.UseShellExecute = False
        startInfo.RedirectStandardOutput = True
        startInfo.CreateNoWindow = True
        Using processo As Process = Process.Start(startInfo)
            System.IO.File.WriteAllText(user_home + "\Desktop\ipconfig.txt", processo.StandardOutput.ReadToEnd())
        End Using
        MessageBox.Show("Il file ipconfig.txt è stato salvato sul Desktop.")

    End Sub

    ''' <summary>
    ''' Opens the support page through the shell's default handler for web addresses.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("http://www.supporto.example/index.php/supporto-on-line")
    End Sub

    Private Sub Risultati_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Risultati.TextChanged

    End Sub

    ''' <summary>
    ''' The rescan also refreshes percorso before it is tested. Removing "\preferences.ini" leaves
    ''' the config folder, and Chr(34) quotes it so paths with spaces reach Explorer whole.
    ''' </summary>
    Private Sub apri_cartella_config_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles apri_cartella_config.Click
        LeggiFileConfig()
        IPConfig()

        If percorso <> "non_trovato" Then
            Dim app As String = Replace(percorso, "\preferences.ini", "")
            Shell("explorer.exe  " + Chr(34) + app + Chr(34), AppWinStyle.NormalFocus)


        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Context-menu counterpart of Copia_Click, with the same rescan, lowercase and clipboard
    ''' steps.
    ''' </summary>
    Private Sub Copia_TextArea_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copia_TextArea_MenuItem.Click
        LeggiFileConfig()
        IPConfig()
        Clipboard.Clear()
        'Copiamo la stringa nel clipboard temporaneo
        'e invitiamo l'utente con la MessageBox a incollarla su un campo di testo in alcune pagine web
        Clipboard.SetText(LCase(output))
        MessageBox.Show("Configurazione di rete copiata. Premere CTRL+V per incollare i dati ad un operatore")

    End Sub

    ''' <summary>
    ''' Context-menu counterpart of Crea_ipConfig_Click, writing the same desktop file.
    ''' </summary>
    Private Sub SalvaIpconfigtxt_TextArea_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaIpconfigtxt_TextArea_MenuItem.Click
        '' Scrive il file ipconfig.txt su desktop
        Dim startInfo As New ProcessStartInfo("ipconfig.exe", "/all")
        startInfo.UseShellExecute = False
        startInfo.RedirectStandardOutput = True
        startInfo.CreateNoWindow = True
        Using processo As Process = Process.Start(startInfo)
            System.IO.File.WriteAllText(user_home + "\Desktop\ipconfig.txt", processo.StandardOutput.ReadToEnd())
        End Using
        MessageBox.Show("Il file ipconfig.txt è stato salvato sul Desktop.")


    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
