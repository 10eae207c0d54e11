' Runs as a Windows Forms updater that reads its settings from the command line, fetches version
' information over HTTP, and then installs either a zip package of program files or a full setup
' executable. Load parses the arguments, picks German or English, builds the download URLs and
' calls LadeVersionsAngaben. Shown displays that information, waits, and calls DownloadAndExecute,
' which checks with HEAD requests which of the two files exist and hands off to
' DownloadPartialUpdate or DownloadSetupEXE. The steps share the class fields, above all the
' sticky fehler flag, which makes each later step skip once an earlier one has failed, plus the
' tmpText and content scratch fields. Progress goes through Ausgabe into txb_Aufgaben, whose text
' is finally saved as the log file, and all network and file work runs synchronously on the UI
' thread.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Shell32

Public Class Updater
    ' Deklaration einiger benötigter Objekte und Variablen
    Private currentCulture As CultureInfo = CultureInfo.CurrentCulture
    ''' <summary>
    ''' Stays empty until Load fills it, so every URL built from it is assembled in Load and not in
    ''' these initializers.
    ''' </summary>
    Private homepage As String = ""
    Private setupURLP As String = ""
    Private setupURLS As String = ""
    Private updateSeite As String = ""
    Private AlteInfoSeite As String = ""
    ''' <summary>
    ''' The log sits next to the updater executable and is named after the product;
    ''' DownloadAndExecute overwrites it with the whole text of txb_Aufgaben at the end of a run.
    ''' </summary>
    Private filePath As String = Path.Combine(Application.StartupPath, Application.ProductName & " - Updater.log")
    ''' <summary>
    ''' Working folder for downloads and extraction; DownloadAndExecute deletes and recreates it on
    ''' each run, and the partial package is unpacked straight into it.
    ''' </summary>
    Private tmpDir As String = Path.Combine(Path.GetTempPath, "ICE-Update")
    Private setupFileNameP As String = "Programm.zip"
    ''' <summary>
    ''' Field initializers run in declaration order, so tmpDir and setupFileNameP must stay declared
    ''' above the lines that combine them.
    ''' </summary>
    Private setupFileP As String = Path.Combine(tmpDir, setupFileNameP)
    Private setupFileNameS As String = "ICE - Ideal Clipboard Expander_Setup.exe"
    Private setupFileS As String = Path.Combine(tmpDir, setupFileNameS)
    ''' <summary>
    ''' This is the updater's own folder, not the folder of progFile; the partial update checks that
    ''' it exists and copies the program files into it, so the updater has to sit in the program
    ''' directory.
    ''' </summary>
    Private progPath As String = Path.GetDirectoryName(Application.ExecutablePath)
    ''' <summary>
    ''' Default program to restart afterwards, replaced by the first command-line argument.
    ''' </summary>
    Private progFile As String = Path.Combine(progPath, "ICE - Ideal Clipboard Expander.exe")
    ''' <summary>
    ''' Shared documents folder that receives the help archives and background images from the
    ''' partial package; replaced by the second argument.
    ''' </summary>
    Private ICECommonDocuments As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ICE - Ideal Clipboard Expander")
    Private updateart As Integer = 2
    ''' <summary>
    ''' Seconds that Shown blocks before any network work starts; 10 becomes Thread.Sleep(10000).
    ''' </summary>
    Private warten As Integer = 10
    ''' <summary>
    ''' When False the user is not asked, and dialogResult in DownloadPartialUpdate keeps its
    ''' default Yes, so the program is restarted without a prompt.
    ''' </summary>
    Private fragenObStarten As Boolean = True
    Private autoSchliessen As Boolean = False
    ''' <summary>
    ''' Sticky failure flag: any step that fails sets it and nothing resets it. Every later stage
    ''' tests it and skips, and it decides the closing message and whether the form closes itself.
    ''' </summary>
    Private fehler As Boolean = False
    Private extractPath As String = ""
    ''' <summary>
    ''' Shared download buffer, filled by GetByteArrayAsync in either download method and then
    ''' written to disk; it starts as a one-element array.
    ''' </summary>
    Private content(0) As Byte
    ''' <summary>
    ''' Scratch text reused by all methods to build the next log entry before passing it to Ausgabe.
    ''' </summary>
    Private tmpText As String = ""
    ''' <summary>
    ''' HttpClient timeout in seconds, applied per client: 600 gives ten minutes before a request
    ''' fails.
    ''' </summary>
    Private timeOutWeb As Integer = 600

    ' Daten aus Online-Datei herunterladen - Version und ob nur Programmdateien ersetzt werden sollen
    Private versionsnummer As String = "0.0.0.0"
    Private PartiellesUpdate As Boolean = False
    Private FeaturesBugFixes As String = My.Resources.KeineUpdateInfoVerfügbar

    ''' <summary>
    ''' Settings are positional: each case fills the first n-1 values after the executable path, so
    ''' a later setting can only be given if all earlier ones are given too. For example, four
    ''' arguments set progFile, ICECommonDocuments and updateart, while warten stays 10.
    ''' </summary>
    Private Sub Update_Installieren_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lese Kommandozeilenargumente und setzte die Variablen entsprechen
        Dim arguments() As String = Environment.GetCommandLineArgs
        ' The language defaults to the name of the current culture, such as "de-DE", unless an
        ' eighth argument overrides it.
        Dim currentUICulture As String = currentCulture.ToString
        ' Ein Argument ist immer der Pfad und Dateiname der Updater.exe, daher müssen beginnend ab zwei Argumenten deren Werte in die benötigten Variablen übertragen werden
        Select Case arguments.Length
            Case 1
                ' Programmstart ohne Kommadozeilenargumente
            Case 2
                progFile = arguments(1)
            Case 3
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
            Case 4
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
                ' These assignments convert text to Integer and Boolean implicitly, so warten
                ' needs numeric text such as "5" and the two flags need text such as "True" or
                ' "False"; other text throws an InvalidCastException inside Load.
                updateart = arguments(3)
            Case 5
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
                updateart = arguments(3)
                warten = arguments(4)
            Case 6
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
                updateart = arguments(3)
                warten = arguments(4)
                fragenObStarten = arguments(5)
            Case 7
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
                updateart = arguments(3)
                warten = arguments(4)
                fragenObStarten = arguments(5)
                autoSchliessen = arguments(6)
            ' Eight or more arguments: the eighth selects the UI language and any further ones are
            ' ignored.
            Case Else
                progFile = arguments(1)
                ICECommonDocuments = arguments(2)
                updateart = arguments(3)
                warten = arguments(4)
                fragenObStarten = arguments(5)
                autoSchliessen = arguments(6)
                currentUICulture = arguments(7)
        End Select

        ' Grundeinstellung des Updaters mit Blick auf eine Updatesituation auf die aktuelle Version 2.0 des ICE

        homepage = If(Environment.GetEnvironmentVariable("ICE_UPDATER_HOMEPAGE"), My.Resources.Homepage)
        updateSeite = homepage & My.Resources.UpdateSeite
        ' The package URL is the homepage followed by "/Download/V 2/PartialUpdate/Programm.zip";
        ' the setup URL below differs only in folder and file name.
        setupURLP = homepage & "/Download/V 2/PartialUpdate/" & setupFileNameP
        setupURLS = homepage & "/Download/V 2/" & setupFileNameS

        ' Only the exact names listed match, so for example "de-BE" or "fr-FR" falls into Case
        ' Else, which shows a notice and uses English. Setting both thread cultures makes every
        ' later My.Resources lookup return the strings of that language.
        Select Case currentUICulture
            Case "de-DE", "de-AT", "de-CH", "de-LI", "de-LU", "de"
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
                Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
                ' AlteInfoSeite is the plain-text info page that LadeVersionsAngaben reads only
                ' when the version file uses the comma format.
                AlteInfoSeite = "https://www.vendor-site-de.example/Download/V 2/UpdateInfo_DE.txt"
            Case "en-US", "en-UK", "en-GB", "en-CA", "en-AU", "en-NZ", "en"
                ' Englische (USA, Großbritannien, Kanada, Australien und Neuseeland) Lokalisierung
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
                AlteInfoSeite = "https://www.vendor-site.example/Download/V 2/UpdateInfo_EN.txt"
            Case Else
                Dim LangMessage = "The language region: " & vbCrLf & vbCrLf & """" & currentUICulture & """" & vbCrLf & vbCrLf & " used on this computer is not supported by the ICE-Update-App." & vbCrLf & vbCrLf & "Therefore the English language is used."
                Dim LangMessageTitle As String = "ICE-Updater Information"
                MessageBox.Show(LangMessage, LangMessageTitle, MessageBoxButtons.OK)
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
                AlteInfoSeite = "https://www.vendor-site.example/Download/V 2/UpdateInfo_EN.txt"
        End Select

        ' Lade aktuelle Versionsangaben aus dem Internet
        LadeVersionsAngaben(versionsnummer, PartiellesUpdate, FeaturesBugFixes)

        ' Anzeige des Updaters
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Order matters here: the fetched information is displayed, the settings are logged, the wait
    ''' runs, and only then does the update start. The handler does not return until the whole
    ''' update is finished, so the explicit Refresh calls are what make the controls repaint in the
    ''' meantime.
    ''' </summary>
    Private Sub Updater_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Update-Informationen im Updater anzeigen
        grb_Information.Text = My.Resources.Gruppe_Information & " " & versionsnummer
        grb_Information.Refresh()
        txb_Information.Text = FeaturesBugFixes
        txb_Information.Refresh()

        grb_Aufgaben.Text = My.Resources.Gruppe_Aufgaben
        grb_Aufgaben.Refresh()
        txb_Aufgaben.Clear()

        ' lesen der Kommandozeilenargumente in Klatext-repräsentanz
        Dim updateartText As String = ""
        ' The text reflects the method the version file asked for; which download actually runs
        ' also depends on the HEAD checks in DownloadAndExecute.
        If (PartiellesUpdate) Then
            updateartText = My.Resources.UpdateArtString1
        Else
            updateartText = My.Resources.UpdateArtString2
        End If
        ' The settings are echoed into the log so that a saved log shows the exact arguments the
        ' run used.
        Ausgabe(My.Resources.ProgrammGestartet & ":" & vbCrLf &
                My.Resources.Anwendungspfad & ": """ & progFile & """" & vbCrLf &
                My.Resources.ÖffentlicheDokumentePfad & ": """ & ICECommonDocuments & """" & vbCrLf &
                My.Resources.UpdateArt & ": """ & updateartText & """" & vbCrLf &
                My.Resources.WartenAufSchliessen & ": """ & warten & """" & vbCrLf &
                My.Resources.FrageNeustart & ": """ & fragenObStarten & """" & vbCrLf &
                My.Resources.UpdateAppSchliessen & ": """ & autoSchliessen & """", True, True)
        Ausgabe("------------------------------------" & vbCrLf &
                "Update-Information:" & vbCrLf & vbCrLf &
                "Download Version: " & versionsnummer & vbCrLf & vbCrLf & FeaturesBugFixes & vbCrLf & "------------------------------------", True, True)

        ' Wartezeit einbauen
        Ausgabe(My.Resources.AusgabeWartezeit & ": """ & warten & " " & My.Resources.Sekunden & """" & vbCrLf & My.Resources.BitteWarten, True, True)
        ' Blocks the UI thread, so the window is frozen for the whole wait; a negative warten
        ' gives a negative timeout, which Thread.Sleep rejects with an exception.
        Threading.Thread.Sleep(warten * 1000)
        Ausgabe(My.Resources.WeiterNachWarten, True, True)

        ' Rufe DownloadAndExecute-Funktion auf
        DownloadAndExecute()
    End Sub

    Private Function LadeVersionsAngaben(ByRef OnlineVersion As String, ByRef PartiellesUpdate As Boolean, ByRef FeaturesBugFixes As String) As String
        Try
            ' The response is read in full before parsing; a failing request throws here, and the
            ' Catch below leaves all three defaults untouched.
            Dim sr As Stream = CType(CType(WebRequest.Create(updateSeite), HttpWebRequest).GetResponse, HttpWebResponse).GetResponseStream
            Dim reader As StreamReader = New StreamReader(sr)
            Dim datei As String
            Using reader
                datei = reader.ReadToEnd
            End Using
            reader = Nothing
            sr = Nothing
            Dim VersionsInfos() As String
            ' The presence of "|" selects the format; a file that holds only a version with no
            ' separator takes the comma branch, yields one element and still triggers the second
            ' request.
            If datei.Contains("|") Then
                VersionsInfos = datei.Split("|")
                ' More than three parts, for example when the info text itself contains "|",
                ' matches no case, so all values keep their defaults.
                Select Case VersionsInfos.Count
                    Case 1
                        OnlineVersion = VersionsInfos(0)
                    Case 2
                        OnlineVersion = VersionsInfos(0)
                        ' Implicit conversion to Boolean needs text such as "True" or "False";
                        ' other text throws, and the Catch then skips the remaining fields.
                        PartiellesUpdate = VersionsInfos(1)
                    Case 3
                        OnlineVersion = VersionsInfos(0)
                        PartiellesUpdate = VersionsInfos(1)
                        FeaturesBugFixes = VersionsInfos(2)
                End Select
            Else
                VersionsInfos = datei.Split(",")
                Select Case VersionsInfos.Count
                    Case 1
                        OnlineVersion = VersionsInfos(0)
                    Case 2
                        OnlineVersion = VersionsInfos(0)
                        PartiellesUpdate = VersionsInfos(1)
                End Select
                ' Second request, made only in the comma format; if it fails, the version and flag
                ' already set are kept and only the info text stays at its default.
                sr = CType(CType(WebRequest.Create(AlteInfoSeite), HttpWebRequest).GetResponse, HttpWebResponse).GetResponseStream
                reader = New StreamReader(sr)
                Using reader
                    FeaturesBugFixes = reader.ReadToEnd
                End Using
                reader = Nothing
                sr = Nothing
            End If
        Catch ex As Exception

        End Try
        Return OnlineVersion
    End Function

    ''' <summary>
    ''' Runs the update in stages: HEAD checks of both files, abort if neither exists, fresh temp
    ''' folder, the chosen download method, saving the log, the final status line, a second save and
    ''' the optional close. Each stage after the checks runs only while fehler is still False.
    ''' </summary>
    Public Sub DownloadAndExecute()
        Dim FileExistsP As Boolean = False
        Dim FileExistsS As Boolean = False
        Ausgabe(My.Resources.OnlinePrüfung & ":" & vbCrLf & My.Resources.BitteWarten, True, True)

        tmpText = My.Resources.PrüfungsErgebnis & ":"
        Ausgabe(tmpText, True, True)

        ' One client serves both HEAD checks, and .Result blocks the UI thread until each request
        ' answers or reaches timeOutWeb.
        Using client As HttpClient = New HttpClient()
            client.Timeout = TimeSpan.FromSeconds(timeOutWeb)
            client.DefaultRequestHeaders.AcceptCharset.Add(New StringWithQualityHeaderValue("utf-8"))
            Try
                ' HEAD fetches only headers, so existence is checked without downloading the file;
                ' a non-success status such as 404 and any exception both count as not available.
                Dim resultP As HttpResponseMessage = client.SendAsync(New HttpRequestMessage(HttpMethod.Head, setupURLP)).Result
                If resultP.IsSuccessStatusCode Then
                    FileExistsP = True
                    tmpText = My.Resources.UpdateArtString1 & " """ & setupURLP & """ - " & My.Resources.OnlineVerfügbar
                Else
                    FileExistsP = False

                    tmpText = My.Resources.UpdateArtString1 & " """ & setupURLP & """ - " & My.Resources.OnlineNichtVerfügbar
                End If
            Catch ex As Exception
                FileExistsP = False
                tmpText = String.Format(My.Resources.FehlerBeimOnlineExistenzPrüfen, setupURLP & " - " & ex.Message)
            End Try
            Ausgabe(tmpText, True, True)
            Try
                Dim resultS As HttpResponseMessage = client.SendAsync(New HttpRequestMessage(HttpMethod.Head, setupURLS)).Result
                If resultS.IsSuccessStatusCode Then
                    FileExistsS = True
                    tmpText = My.Resources.UpdateArtString2 & " """ & setupURLS & """ - " & My.Resources.OnlineVerfügbar
                Else
                    FileExistsS = False
                    tmpText = My.Resources.UpdateArtString2 & " """ & setupURLS & """ - " & My.Resources.OnlineNichtVerfügbar
                End If
            Catch ex As Exception
                FileExistsS = False
                tmpText = String.Format(My.Resources.FehlerBeimOnlineExistenzPrüfen, setupURLS & " - " & ex.Message)
            End Try
            Ausgabe(tmpText, True, True)
        End Using

        ' The update is aborted only when both checks failed; one available file is enough to
        ' continue.
        If Not (FileExistsP = True OrElse FileExistsS = True) Then
            fehler = True
            tmpText = vbCrLf & My.Resources.Weder & " """ & setupFileNameP & """ " & My.Resources.Noch & " """ & setupFileNameS & """ " & My.Resources.OnlineVerfügbar
            tmpText &= vbCrLf & My.Resources.UpdateAbgebrochen
            Ausgabe(tmpText, True, True)
        End If
        If Not (fehler) Then
            Ausgabe(My.Resources.ErstelleTempVerzeichnis & ":" & vbCrLf & """" & tmpDir & """", True, False)
            Try
                ' Deleting recursively before recreating keeps leftovers from an earlier run out
                ' of the folder, because the partial update later copies every top-level file
                ' found there into the program folder.
                If Directory.Exists(tmpDir) Then
                    Directory.Delete(tmpDir, True)
                End If
                Directory.CreateDirectory(tmpDir)
                tmpText = My.Resources.ErstellenTempVerzeichnis & ": " & My.Resources.Erfolgreich
            Catch ex As Exception
                tmpText = My.Resources.ErstellenTempVerzeichnis & ":" & My.Resources.Fehlgeschlagen & "!" & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
            If Not (fehler) Then
                tmpText = My.Resources.StarteAuftrag & ": "
                ' With the partial flag set, the zip is used if it exists, otherwise the setup
                ' file; without the flag the setup file is always used, even when its HEAD check
                ' failed, in which case the failure shows up as a download error.
                If (PartiellesUpdate) Then
                    If FileExistsP Then
                        tmpText &= My.Resources.PartiellesUpdate & ": """ & setupFileNameP & """ " & My.Resources.WirdInstalliert & "!"
                        Ausgabe(tmpText, True, True)
                        DownloadPartialUpdate()
                    ElseIf FileExistsS Then
                        tmpText &= My.Resources.PartiellesUpdate & ": """ & setupFileNameP & """ " & My.Resources.OnlineNichtVorhanden & "!"
                        Ausgabe(tmpText, True, True)
                        DownloadSetupEXE()
                    End If
                Else
                    tmpText &= My.Resources.UpdateArtString2 & ": """ & setupFileNameS & """ " & My.Resources.WirdInstalliert
                    Ausgabe(tmpText, True, True)
                    DownloadSetupEXE()
                End If
            End If
        End If
        ' The log is saved here and again further down: this save covers everything logged so far,
        ' and a failure here sets fehler so that the closing message reports errors.
        tmpText = My.Resources.UpdateLogSpeichernIn & ":" & vbCrLf & """" & filePath & """"
        Try
            ' Update-Log speichern
            File.WriteAllText(filePath, txb_Aufgaben.Text)
            tmpText &= vbCrLf & My.Resources.Speichern & ": " & My.Resources.Erfolgreich
        Catch ex As Exception
            tmpText &= My.Resources.FehlerBeimSpeichern & "!" & vbCrLf &
                       My.Resources.Grund & ":" & vbCrLf &
                       """" & ex.Message & """"
            fehler = True
        End Try
        Ausgabe(tmpText, True, True)

        ' This final status line is appended after the first save, which is why the log has to be
        ' written a second time.
        If Not (fehler) Then
            ' Rückmeldung über den erfolgreichen Abschluss des Updates
            Ausgabe(My.Resources.UpdateICE & " " & My.Resources.ErfolgreichAbgeschlossen & ".", True)
        Else
            ' Rückmeldung über einen Abschluss des Updates mit Fehlern
            Ausgabe(My.Resources.UpdateICE & " " & My.Resources.MitFehlernAbgeschlossen & "!", True)
        End If

        Try
            ' The second save overwrites the first and adds the closing status line, this time
            ' with Encoding.UTF8 explicitly.
            File.WriteAllText(filePath, txb_Aufgaben.Text, Encoding.UTF8)
        Catch ex As Exception
            Ausgabe(My.Resources.FehlerBeimSpeichern & "!" & vbCrLf &
                    My.Resources.Grund & ":" & vbCrLf &
                    """" & ex.Message & """", True, True)
            fehler = True
        End Try

        ' Updater schliessen
        If autoSchliessen AndAlso Not (fehler) Then
            ' Closes only when the sixth argument asked for it and no step failed, so any error
            ' stays visible in the window.
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Works in order: download the zip into tmpDir, extract it into the same folder, delete the
    ''' zip, move three known subfolders into ICECommonDocuments, copy the remaining top-level files
    ''' into progPath, delete the temp folder and optionally restart the program. Each step runs
    ''' only while fehler is still False.
    ''' </summary>
    Private Sub DownloadPartialUpdate()
        ' setupFileP lies inside tmpDir, so this is tmpDir itself and the extracted files land
        ' beside the zip.
        Dim tmpDirExtract As String = Path.GetDirectoryName(setupFileP)
        ' The default Yes means that without a prompt (fragenObStarten False) the program is
        ' started anyway.
        Dim dialogResult As DialogResult = System.Windows.Forms.DialogResult.Yes

        Dim sourcePath As String = ""
        Dim targetPath As String = ""

        Using client As HttpClient = New HttpClient()
            client.Timeout = TimeSpan.FromSeconds(timeOutWeb)
            client.DefaultRequestHeaders.AcceptCharset.Add(New StringWithQualityHeaderValue("utf-8"))

            Ausgabe(My.Resources.Download & " " & My.Resources.PartiellesUpdatePaket & " " & My.Resources.Von & ": " & vbCrLf & """" & setupURLP & """", True)

            Try
                ' The whole package is held in memory in content before being written to disk.
                content = client.GetByteArrayAsync(setupURLP).Result
                tmpText = My.Resources.Download & ": " & My.Resources.Erfolgreich
            Catch ex As Exception
                tmpText = My.Resources.NichtGefunden & "!" & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
            Ausgabe(My.Resources.Speichern & " " & My.Resources.PartiellesUpdatePaket & ":" & vbCrLf &
                    """" & setupFileNameP & """" & vbCrLf &
                    My.Resources.Nach & ":" & vbCrLf &
                    """" & setupFileP & """", True)

            Try
                File.WriteAllBytes(setupFileP, content)
                tmpText = My.Resources.Speichern & ": " & My.Resources.Erfolgreich
            Catch ex As Exception
                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Speichern & "!" & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
        End Using

        ' Extraction and every later step run only if both the download and the save succeeded.
        If Not (fehler) Then
            Ausgabe(My.Resources.Entpacken & " " & My.Resources.PartiellesUpdatePaket & ": " & vbCrLf &
                    """" & setupFileP & """" & vbCrLf &
                    My.Resources.Nach & ":" & vbCrLf &
                    """" & tmpDirExtract & """" & vbCrLf &
                    My.Resources.BitteWarten, True, True)

            Try

                ' Extraction goes through the Windows Shell COM objects: NameSpace opens the zip
                ' as a folder and CopyHere copies its items into the target folder. Any exception
                ' from these calls is caught below and sets fehler.
                Dim shell As New Shell32.Shell()
                Dim zipFolder As Shell32.Folder = shell.NameSpace(setupFileP)
                Dim targetFolder As Shell32.Folder = shell.NameSpace(tmpDirExtract)
                targetFolder.CopyHere(zipFolder.Items(), 4)
                ' COM-Objekte freigeben
                If System.Runtime.InteropServices.Marshal.IsComObject(targetFolder) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(targetFolder)
                ' The COM objects are released explicitly after a successful copy.
                If System.Runtime.InteropServices.Marshal.IsComObject(zipFolder) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(zipFolder)
                If System.Runtime.InteropServices.Marshal.IsComObject(shell) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(shell)
                Ausgabe(My.Resources.Entpacken & " " & My.Resources.Erfolgreich, True, True)
            Catch ex As Exception
                Ausgabe(My.Resources.FehlerBeim & " " & My.Resources.Entpacken & " " & My.Resources.PartiellesUpdatePaket & "!" & vbCrLf &
                        My.Resources.Grund & ":" & vbCrLf &
                        """" & ex.Message & """", True, True)
                fehler = True
            End Try
            If Not (fehler) Then
                Ausgabe(My.Resources.Löschen & " " & My.Resources.PartiellesUpdatePaket & ": " & vbCrLf &
                        """" & setupFileP & """", True)
                Try
                    ' The zip is deleted before the top-level copy further down; otherwise the
                    ' loop over Directory.GetFiles would copy Programm.zip into the program folder
                    ' as well.
                    File.Delete(setupFileP)
                    tmpText = My.Resources.Löschen & ": " & My.Resources.Erfolgreich
                Catch ex As Exception
                    tmpText = My.Resources.FehlerBeim & " " & My.Resources.Löschen & " " & My.Resources.PartiellesUpdatePaket & "!" & vbCrLf &
                            setupFileP & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                    fehler = True
                End Try
                Ausgabe(tmpText, False, True)

                If Not fehler Then
                    ' Move the Help Archiv of Deutsch
                    Dim subpath As String = "ICE-Archiv Hilfe de-DE"
                    sourcePath = Path.Combine(tmpDirExtract, subpath)
                    targetPath = Path.Combine(ICECommonDocuments, subpath)
                    If Directory.Exists(sourcePath) Then
                        Ausgabe(My.Resources.Kopieren & " " & My.Resources.HilfeArchivDateien & " de-DE: " & vbCrLf &
                                """" & sourcePath & """" & vbCrLf &
                                " " & My.Resources.Nach & ": " & vbCrLf &
                                """" & targetPath & """" & vbCrLf &
                                My.Resources.BitteWarten, True, True)
                        tmpText = ""
                        ' CopyDirectory reports its own per-file failures by setting fehler, so
                        ' the success line is written only when fehler is still clear.
                        CopyDirectory(sourcePath, targetPath)
                        If Not fehler Then
                            Ausgabe(My.Resources.Kopieren & ": " & My.Resources.Erfolgreich, True, True)
                        End If
                        If Directory.Exists(sourcePath) Then
                            Ausgabe(My.Resources.Löschen & " " & My.Resources.TemporäresHilfeArchivVerzeichnis & " de-DE: " & vbCrLf &
                                    """" & sourcePath & """", True)
                            Try
                                Directory.Delete(sourcePath, True)
                                tmpText = My.Resources.Löschen & ": " & My.Resources.Erfolgreich
                            Catch ex As Exception
                                tmpText = My.Resources.FehlerBeim & My.Resources.Löschen & " " & My.Resources.TemporäresHilfeArchivVerzeichnis & " de-DE!" & vbCrLf &
                                            My.Resources.Grund & ":" & vbCrLf &
                                            """" & ex.Message & """"
                                fehler = True
                            End Try
                        End If
                        Ausgabe(tmpText, False, True)
                    Else
                        Ausgabe(My.Resources.NichtErforderlichOrdnerAktualisieren & ":" & vbCrLf & targetPath, True, True)
                    End If

                    ' Move the Help Archiv of en
                    subpath = "ICE-Archive Help en-US"
                    sourcePath = Path.Combine(tmpDirExtract, subpath)
                    targetPath = Path.Combine(ICECommonDocuments, subpath)
                    If Directory.Exists(sourcePath) Then
                        Ausgabe(My.Resources.Kopieren & " " & My.Resources.HilfeArchivDateien & " en-US: " & vbCrLf &
                                """" & sourcePath & """" & vbCrLf &
                                " " & My.Resources.Nach & ": " & vbCrLf &
                                """" & targetPath & """" & vbCrLf &
                                My.Resources.BitteWarten, True, True)
                        ' Same pattern as the German archive, for the English help archive.
                        CopyDirectory(sourcePath, targetPath)
                        If Not fehler Then
                            Ausgabe(My.Resources.Kopieren & ": " & My.Resources.Erfolgreich, True, True)
                        End If
                        Ausgabe(My.Resources.Löschen & " " & My.Resources.TemporäresHilfeArchivVerzeichnis & " en-US: " & vbCrLf &
                                """" & sourcePath & """", True)
                        If Directory.Exists(sourcePath) Then
                            Try
                                Directory.Delete(sourcePath, True)
                                tmpText = My.Resources.Löschen & ": " & My.Resources.Erfolgreich
                            Catch ex As Exception
                                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Löschen & " " & My.Resources.TemporäresHilfeArchivVerzeichnis & " en-US!" & vbCrLf &
                                            My.Resources.Grund & ":" & vbCrLf &
                                            """" & ex.Message & """"
                                fehler = True
                            End Try
                        End If
                        Ausgabe(tmpText, False, True)
                    Else
                        Ausgabe(My.Resources.NichtErforderlichOrdnerAktualisieren & ":" & vbCrLf & targetPath, True, True)
                    End If

                    ' Move the Background as .JPG
                    subpath = "ICE-Hintergrundbilder"
                    sourcePath = Path.Combine(tmpDirExtract, subpath)
                    targetPath = Path.Combine(ICECommonDocuments, subpath)
                    If Directory.Exists(sourcePath) Then
                        Ausgabe(My.Resources.Kopieren & " " & My.Resources.HintergrundbilderDateien & ": " & vbCrLf &
                                """" & sourcePath & """" & vbCrLf &
                                " " & My.Resources.Nach & ": " & vbCrLf &
                                """" & targetPath & """" & vbCrLf &
                                My.Resources.BitteWarten, True, True)
                        ' Same pattern again, for the background images.
                        CopyDirectory(sourcePath, targetPath)
                        If Not fehler Then
                            Ausgabe(My.Resources.Kopieren & ": " & My.Resources.Erfolgreich, True, True)
                        End If
                        Ausgabe(My.Resources.Löschen & " " & My.Resources.TemporäresHintergrundbilderVerzeichnis & ": " & vbCrLf &
                                """" & sourcePath & """", True)
                        If Directory.Exists(sourcePath) Then
                            Try
                                Directory.Delete(sourcePath, True)
                                tmpText = My.Resources.Löschen & ": " & My.Resources.Erfolgreich
                            Catch ex As Exception
                                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Löschen & " " & My.Resources.TemporäresHintergrundbilderVerzeichnis & "!" & vbCrLf &
                                            My.Resources.Grund & ":" & vbCrLf &
                                            """" & ex.Message & """"
                                fehler = True
                            End Try
                        End If
                        Ausgabe(tmpText, False, True)
                    Else
                        Ausgabe(My.Resources.NichtErforderlichOrdnerAktualisieren & ":" & vbCrLf & targetPath, True, False)
                    End If

                    If Not fehler Then
                        ' Prüfen ob der ICE installiert ist
                        Ausgabe(My.Resources.Prüfen & " " & My.Resources.ProgrammInstallationsverzeichnis & ": " & vbCrLf &
                                """" & progPath & """", True, False)
                        ' This checks the updater's own folder, since progPath comes from
                        ' Application.ExecutablePath.
                        If Directory.Exists(progPath) Then
                            tmpText = My.Resources.Prüfen & ": " & My.Resources.Erfolgreich
                        Else
                            tmpText = My.Resources.ProgrammInstallationsverzeichnis & " " & My.Resources.NichtGefunden & "!"
                            fehler = True
                        End If
                        Ausgabe(tmpText, False, True)
                        ' Dateien direkt in das Programmverzeichnis kopieren, sind ja nur .dll
                        If Not fehler Then
                            Ausgabe(My.Resources.Kopieren & " " & My.Resources.Anwendungsdateien & " " & My.Resources.Von & ":" & vbCrLf &
                                    tmpDirExtract & vbCrLf &
                                    " " & My.Resources.Nach & ": " & vbCrLf &
                                    progPath & vbCrLf &
                                    My.Resources.BitteWarten, True, True)

                            tmpText = ""

                            ' Only top-level files are copied; any subfolder other than the three
                            ' handled above is not copied and is removed together with the temp
                            ' folder. Overwrite is on, so existing files are replaced, and a
                            ' failure on one file is added to tmpText while the loop goes on with
                            ' the rest.
                            For Each datei As String In Directory.GetFiles(tmpDirExtract)
                                Dim targetFile As String = Path.Combine(progPath, Path.GetFileName(datei))
                                Try
                                    File.Copy(datei, targetFile, True)
                                Catch ex As Exception
                                    tmpText &= vbCrLf & My.Resources.FehlerBeim & " " & My.Resources.Kopieren & "!" & vbCrLf &
                                        """" & datei & """" & vbCrLf &
                                        " " & My.Resources.Nach & ": " & vbCrLf &
                                        """" & targetFile & """" & vbCrLf &
                                       My.Resources.Grund & ":" & vbCrLf &
                                       """" & ex.Message & """"
                                    fehler = True
                                End Try
                            Next
                            ' When any copy failed, tmpText keeps the collected error texts and
                            ' they are logged together.
                            If Not fehler Then
                                tmpText = My.Resources.Kopieren & ": " & My.Resources.Erfolgreich
                            End If
                            Ausgabe(tmpText, True, True)
                            Ausgabe(My.Resources.Löschen & " " & My.Resources.TemporäresArchivVerzeichnis & ": " & vbCrLf &
                                    """" & tmpDirExtract & """", True)
                            Try
                                ' A failure to remove the temp folder is logged but does not set
                                ' fehler, so on its own it does not mark the update as failed.
                                Directory.Delete(tmpDirExtract, True)
                                tmpText = My.Resources.Löschen & ": " & My.Resources.Erfolgreich
                            Catch ex As Exception
                                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Löschen & " " & My.Resources.TemporäresArchivVerzeichnis & "!" & vbCrLf &
                                         My.Resources.Grund & ":" & vbCrLf &
                                         """" & ex.Message & """"
                            End Try
                            Ausgabe(tmpText, False, True)
                            ' Rückmeldung über den Abschluss und Abfrage, ob das ICE-Programm gestartet werden soll.
                            If fragenObStarten Then dialogResult = MessageBox.Show(My.Resources.DasUpdateVon & vbCrLf & vbCrLf &
                                                                                   "ICE - Ideal Clipboard Expander" & vbCrLf & vbCrLf &
                                                                                   My.Resources.Wurde & " " & My.Resources.ErfolgreichAbgeschlossen & vbCrLf & vbCrLf &
                                                                                My.Resources.WollenSieICENeuStarten & "?", "ICE-Updater Information!", MessageBoxButtons.YesNo)
                            Ausgabe(My.Resources.Anwendung & "ICE - Ideal Clipboard Expander: " & vbCrLf &
                                    """" & progFile & """", True, False)
                            tmpText = ""

                            ' Programm starten(2. Instanz dadurch möglich)
                            If dialogResult = System.Windows.Forms.DialogResult.Yes Then
                                Try
                                    If File.Exists(progFile) Then
                                        ' Disposing the Process object only frees its handle; the
                                        ' started program keeps running.
                                        Using proc As New System.Diagnostics.Process
                                            proc.StartInfo.FileName = progFile
                                            proc.Start()
                                        End Using
                                        tmpText = My.Resources.Programmstart & ": " & My.Resources.Erfolgreich
                                    Else
                                        tmpText = My.Resources.FehlerBeim & " " & My.Resources.Programmstart & vbCrLf &
                                                My.Resources.Grund & ":" & vbCrLf &
                                                My.Resources.Anwendung & My.Resources.NichtGefunden & "!"
                                    End If
                                Catch ex As Exception
                                    tmpText = My.Resources.FehlerBeim & " " & My.Resources.Programmstart & vbCrLf &
                                            My.Resources.Grund & ":" & vbCrLf &
                                            """" & ex.Message & """"
                                    fehler = True
                                End Try
                            Else
                                tmpText = My.Resources.KeinProgrammstartErwünscht
                            End If
                            Ausgabe(tmpText, False, True)

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads the full setup into memory, saves it to tmpDir and starts it without waiting for
    ''' it, so DownloadAndExecute goes on to save the log and may close the updater while the setup
    ''' is still running.
    ''' </summary>
    Private Sub DownloadSetupEXE()
        Using client As HttpClient = New HttpClient()
            client.Timeout = TimeSpan.FromSeconds(timeOutWeb)
            client.DefaultRequestHeaders.AcceptCharset.Add(New StringWithQualityHeaderValue("utf-8"))
            Ausgabe(My.Resources.Download & " " & My.Resources.UpdateArtString2 & " " & My.Resources.Von & ": " & vbCrLf & """" & setupURLS & """", True)

            Try
                content = client.GetByteArrayAsync(setupURLS).Result
                tmpText = My.Resources.Download & ": " & My.Resources.Erfolgreich
            Catch ex As Exception
                tmpText = My.Resources.NichtGefunden & "!" & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
        End Using
        If Not (fehler) Then
            Ausgabe(My.Resources.Speichern & " " & My.Resources.UpdateArtString2 & " " & My.Resources.Nach & ": " & vbCrLf & """" & setupFileS & """", True)
            Try
                ' Skipped when the download failed, because fehler is already set.
                File.WriteAllBytes(setupFileS, content)
                tmpText = My.Resources.Speichern & ": " & My.Resources.Erfolgreich
            Catch ex As Exception
                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Speichern & "!" & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
        End If
        If Not (fehler) Then
            Ausgabe(My.Resources.Ausführen & "  " & My.Resources.UpdateArtString2 & ": " & vbCrLf &
                        """" & setupFileS & """" & vbCrLf &
                        My.Resources.BitteWarten, True, False)
            Try
                ' Checked again right before the start, so a file removed after saving is logged
                ' as not found instead of being started.
                If File.Exists(setupFileS) Then
                    Using proc As New System.Diagnostics.Process
                        proc.StartInfo.FileName = setupFileS
                        proc.Start()
                    End Using
                    tmpText = My.Resources.Programmstart & ": " & My.Resources.Erfolgreich
                Else
                    tmpText = My.Resources.FehlerBeim & " " & My.Resources.Programmstart & vbCrLf &
                               My.Resources.Grund & ":" & vbCrLf &
                               My.Resources.Anwendung & My.Resources.NichtGefunden & "!"
                End If
            Catch ex As Exception
                tmpText = My.Resources.FehlerBeim & " " & My.Resources.Programmstart & vbCrLf &
                            My.Resources.Grund & ":" & vbCrLf &
                            """" & ex.Message & """"
                fehler = True
            End Try
            Ausgabe(tmpText, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Copies a folder tree depth-first, creating missing target folders and overwriting existing
    ''' files. For example, source\a.txt and source\sub\b.txt become target\a.txt and
    ''' target\sub\b.txt, with target\sub created by the recursive call. Per-file copy failures are
    ''' logged and set fehler while the loop continues; exceptions from CreateDirectory, GetFiles or
    ''' GetDirectories are not caught here and pass to the caller.
    ''' </summary>
    Public Sub CopyDirectory(sourcePath As String, targetPath As String)
        If Not Directory.Exists(targetPath) Then
            Directory.CreateDirectory(targetPath)
        End If

        For Each datei As String In Directory.GetFiles(sourcePath)
            Dim fileName As String = Path.GetFileName(datei)
            Dim targetFile As String = Path.Combine(targetPath, fileName)
            Try
                File.Copy(datei, targetFile, True)
            Catch ex As Exception
                Ausgabe(My.Resources.FehlerBeim & " " & My.Resources.Kopieren & " " & My.Resources.DateiVon & ":" & vbCrLf & vbCrLf &
                    """" & sourcePath & """" & vbCrLf &
                        " " & My.Resources.Nach & ": " & vbCrLf &
                        """" & targetPath & """" & vbCrLf &
                       My.Resources.Grund & ":" & vbCrLf &
                       """" & ex.Message & """", False, False)
                fehler = True
            End Try
        Next

        ' The recursion has no depth limit; each subfolder gets its own call, which creates its
        ' matching target folder first.
        For Each subdirectory As String In Directory.GetDirectories(sourcePath)
            Dim subDirectoryName As String = Path.GetFileName(subdirectory)
            Dim targetSubDirectory As String = Path.Combine(targetPath, subDirectoryName)
            CopyDirectory(subdirectory, targetSubDirectory)
        Next
    End Sub

    ''' <summary>
    ''' Appends one log entry to txb_Aufgaben: a timestamp line when datum is True (format "G",
    ''' meaning short date plus long time in the culture captured at start), then the text, then a
    ''' blank line when Leerzeile is True. The log lives only in this box until DownloadAndExecute
    ''' saves it.
    ''' </summary>
    Private Sub Ausgabe(ausgabeString As String, Optional datum As Boolean = True, Optional Leerzeile As Boolean = False)
        If (datum) Then
            Dim jetzt As String = Now.ToString("G", currentCulture)
            txb_Aufgaben.AppendText(jetzt & vbCrLf)
        End If
        txb_Aufgaben.AppendText(ausgabeString & vbCrLf)
        If (Leerzeile) Then
            txb_Aufgaben.AppendText(vbCrLf)
        End If
        ' The UI thread is busy with the update and does not repaint on its own, so the box is
        ' refreshed after every entry.
        txb_Aufgaben.Refresh()
    End Sub

End Class
