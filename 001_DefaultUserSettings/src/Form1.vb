' Restores a user's settings for the ICE application by finding its roaming user.config under
' AppData\Roaming\WeldeRio and overwriting it with a default config that sits beside this
' executable; the icon cache file is deleted at the same time. The field initializers work out
' every path once, when the form is created. The Load handler must run before an OK click, because
' it sets userConfigFile and builds the success and error texts that the click handler uses.
Imports System.Configuration
Imports System.IO
Public Class Form1
    Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
    Dim UserConfig As String = config.FilePath.Replace("Local", "Roaming")
    ''' <summary>
    ''' Load replaces this placeholder with the found path, with Nothing when the search finds no
    ''' match, or with a "Path not found" message. An OK click then uses whichever value is held as
    ''' the copy destination.
    ''' </summary>
    Dim userConfigFile As String = "File Not found"
    Dim ProgrammPfad As String = Path.GetDirectoryName(Application.ExecutablePath)
    ''' <summary>
    ''' The restore source is expected in the same folder as this program's executable.
    ''' </summary>
    Dim defaultUserConfigPath As String = Path.Combine(ProgrammPfad, "ICE - Ideal Clipboard Expander - Default_User.config")
    ''' <summary>
    ''' This and the next field stay empty until Load fills them in the chosen UI language.
    ''' </summary>
    Dim kopierfehler As String = ""
    Dim kopierenErfolgreich As String = ""

    Dim UnternehmenName As String = "WeldeRio"
    Dim anwendungsName As String = "ICE_-_Ideal_Clipboard_Exp"
    ' Pfad zum 'AppData\Roaming' Verzeichnis des aktuellen Benutzers
    Dim appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    ' Pfad innerhalb des 'AppData\Roaming' Verzeichnisses
    Dim settingsPath As String = Path.Combine(appDataPath, UnternehmenName)

    Dim iconCacheDateiPfad As String = Path.Combine(settingsPath, "ICE-Icon Cache.dat")


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The search is skipped when the company folder does not exist, so the dialog shows the
        ' missing path instead.
        If Directory.Exists(settingsPath) Then
            userConfigFile = FindUserConfigFile(settingsPath, anwendungsName)
        Else
            userConfigFile = "Path not found: " & settingsPath
        End If

        Dim cultureName As String = System.Globalization.CultureInfo.CurrentCulture.ToString()

        ' Culture names such as "de-DE" or "de-CH" select German; any other culture gets English.
        If cultureName.ToLower.StartsWith("de") Then
            Me.Text = "Default Einstellungen für ICE-Ideal Clipboard Expander wiederherstellen"
            txb_Info.Text = "Wenn die Anwendung ""ICE - Ideal Clipboard Expander"" nicht mehr korrekt startet, ist wahrscheinlich die Benutzereinstellungen-Datei korrupt." & vbCrLf & vbCrLf &
            "Der Pfad zu der ""user.config""-Datei der Anwendung befindet sich hier:" & vbCrLf & vbCrLf &
            """" & userConfigFile & """" & vbCrLf & vbCrLf &
            "Wollen Sie die Standard-Benutzer-Einstellungen für diese Anwendung wiederherstellen und die ggf. von ICE erstellte Icon-Cache-Datei:" & vbCrLf & vbCrLf &
            """" & iconCacheDateiPfad & """" & vbCrLf & vbCrLf &
            "löschen?" & vbCrLf & vbCrLf &
            "Dabei gehen alle bisherigen Einstellungen verloren und Sie müssen diese im ICE-Einstellungen-Fenster erneut auswählen/eingeben." & vbCrLf & vbCrLf &
            "Wenn Sie in den ICE-Einstellungen im Tab""Backup/Restore"" ein Backup Ihrer Benutzer-Einstellungen-Datei erstellt und dieses verfügbar haben, können Sie dieses Backup anschliessend in den ICE-Einstellungen wiederherstellen."

            btn_Abbrechen.Text = "Abbrechen"
            btn_OK.Text = "Wiederherstellen"
            ' The text ends with "Grund: " so the click handler can append the exception message.
            kopierfehler = "Fehler beim Kopieren der Datei " & vbCrLf & vbCrLf & """" & defaultUserConfigPath & """" & vbCrLf & vbCrLf & "nach" & vbCrLf & vbCrLf & userConfigFile & vbCrLf & vbCrLf & "Grund: "
            kopierenErfolgreich = "Die User.config von ICE wurde erfolgreich auf Default-Werte zurückgesetzt"
        Else
            Me.Text = "Restore default settings for ICE-Ideal Clipboard Expander"
            txb_Info.Text = "If the application ""ICE - Ideal Clipboard Expander"" no longer starts correctly, the user settings file is probably corrupt." & vbCrLf & vbCrLf &
            "The path to the application's ""user.config"" file is located here:" & vbCrLf & vbCrLf &
            """" & userConfigFile & """" & vbCrLf & vbCrLf &
            "Do you want to restore the default user settings for this application and delete the icon cache file created by ICE:" & vbCrLf & vbCrLf &
            """" & iconCacheDateiPfad & """" & vbCrLf & vbCrLf &
            "All previous settings will be lost and you will have to select/enter them again in the ICE settings window." & vbCrLf & vbCrLf &
            "If you have created a backup of your user settings file in the ICE settings on the""Backup/Restore"" tab and have it available, you can then restore this backup in the ICE settings."
            btn_Abbrechen.Text = "Cancel"
            btn_OK.Text = "Restore"
            kopierfehler = "Error copying file " & vbCrLf & vbCrLf & """" & defaultUserConfigPath & """" & vbCrLf & vbCrLf & "to" & vbCrLf & vbCrLf & userConfigFile & vbCrLf & vbCrLf & "Reason: "
            kopierenErfolgreich = "ICE's user.config was successfully reset to default values"
        End If
        btn_Abbrechen.Select()

    End Sub
    Private Function FindUserConfigFile(ByVal startVerzeichnis As String, ByVal anwendungsName As String) As String
        ' An exception here, such as denied access to a folder, ends the search at this level and
        ' returns Nothing. The caller then treats that as no match and goes on with the sibling
        ' folders.
        Try
            ' Durchsuche alle Unterverzeichnisse im gegebenen Verzeichnis 
            For Each subDir As String In Directory.GetDirectories(startVerzeichnis)
                Debug.Print(subDir)
                If subDir.Contains(anwendungsName) Then
                    ' Konstruiere den Pfad zur user.config Datei in diesem Verzeichnis
                    Dim filePath As String = Path.Combine(subDir, "user.config")

                    ' Überprüfe, ob die Datei existiert
                    If File.Exists(filePath) Then
                        Return filePath
                    End If
                End If

                ' Rekursiv in den Unterverzeichnissen suchen
                Dim result As String = FindUserConfigFile(subDir, anwendungsName)

                ' Nothing means this subtree held no match, so the loop moves on to the next
                ' sibling.
                If result IsNot Nothing Then
                    Return result
                End If
            Next
        Catch ex As Exception
            ' Fehler werden ignoriert
        End Try

        ' Falls keine Datei gefunden wurde, gib Nothing zurück
        Return Nothing
    End Function

    Private Sub Btn_Abbrechen_Click(sender As Object, e As EventArgs) Handles btn_Abbrechen.Click
        Me.Close()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        Try
            ' Overwrite is True so that the corrupt file is replaced. If userConfigFile is
            ' Nothing, File.Copy throws, and the error message is shown instead.
            File.Copy(defaultUserConfigPath, userConfigFile, True)
            ' This runs only after a successful copy. File.Delete does not throw when the cache
            ' file is missing, so a missing cache still reports success.
            File.Delete(iconCacheDateiPfad)
            MsgBox(kopierenErfolgreich)
        Catch ex As Exception
            MsgBox(kopierfehler & ex.Message)
        End Try
        ' The dialog closes whether the restore succeeded or failed.
        Me.Close()
    End Sub

End Class
