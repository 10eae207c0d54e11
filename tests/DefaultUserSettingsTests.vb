' Drives the settings restorer's real Form1 against throwaway files. xUnit builds a new instance
' for each test, so the constructor lays out a fresh folder with a broken user.config and an icon
' cache file and points XDG_CONFIG_HOME at it, and Dispose deletes that folder. Each test opens
' the form with Started, clicks a button through Press, then checks the form and the files.
' Parallel runs are off because the environment variable and Application.OpenForms are shared by
' the whole process.
Imports System.Globalization
Imports System.Threading
Imports Default_User_Settings

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The restorer's jobs, through the real Form1 and its buttons, each in its own
' application-data folder (XDG_CONFIG_HOME under Mono).
Public Class DefaultUserSettingsTests
    Implements IDisposable

    Private ReadOnly appData As String = Path.Combine(Path.GetTempPath(), "ice-settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly userConfig As String = Path.Combine(appData, "WeldeRio", "ICE_-_Ideal_Clipboard_Exp_Url_x1", "2.0.0.0", "user.config")
    ''' <summary>
    ''' Its folder is an ancestor of userConfig's, so the constructor's single CreateDirectory call
    ''' also creates the folder this file is written to.
    ''' </summary>
    Private ReadOnly iconCache As String = Path.Combine(appData, "WeldeRio", "ICE-Icon Cache.dat")

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(userConfig))
        File.WriteAllText(userConfig, "<configuration>broken</configuration>")
        File.WriteAllText(iconCache, "cache")
        ' Under Mono this redirects the application-data folder, so Form1 finds the files written
        ' above and not the real user's.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", appData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(appData, True)
    End Sub

    ' Shows the form, presses a button and answers every message box it opens; returns how many.
    Private Shared Function Press(form As Form1, button As String) As Integer
        Dim answered As Integer = 0
        ' PerformClick runs the click handler synchronously, and a message box it shows blocks in
        ' a modal loop. That loop still dispatches this timer's Tick, which closes and counts
        ' every form other than the one under test, so the click can return.
        Using answer As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler answer.Tick, Sub()
                                        ' ToList takes a snapshot because closing a form removes
                                        ' it from Application.OpenForms during the loop.
                                        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToList()
                                            box.Close()
                                            answered += 1
                                        Next
                                    End Sub
            answer.Start()
            form.Controls(button).Select()
            CType(form.Controls(button), Button).PerformClick()
        End Using
        Return answered
    End Function

    Private Shared Function Started() As Form1
        Dim form As New Form1()
        ' Show, not ShowDialog, so the form loads and its controls exist while control comes back
        ' to the test.
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub RestoreReplacesUserConfigAndDeletesIconCache()
        ' The form takes the shipped default from beside the running exe, here the test host.
        Dim name As String = "ICE - Ideal Clipboard Expander - Default_User.config"
        ' The default is copied into the test output folder, but Application.ExecutablePath names
        ' the test host, which can sit elsewhere. So it is copied there only when missing, and
        ' removed afterwards only if this test placed it.
        Dim shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
        Dim beside As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), name)
        Dim placed As Boolean = Not File.Exists(beside)
        If placed Then File.Copy(shipped, beside)
        Try
            Dim form As Form1 = Started()
            Assert.Equal(1, Press(form, "btn_OK"))
            Assert.True(form.IsDisposed)
            Assert.Equal(File.ReadAllText(shipped), File.ReadAllText(userConfig))
            Assert.False(File.Exists(iconCache))
        Finally
            If placed Then File.Delete(beside)
        End Try
    End Sub

    <Fact>
    Public Sub RestoreWithoutUserConfigShowsErrorAndChangesNothing()
        ' With no user.config the restore must fail. One box is still expected, the cache must
        ' stay, and no .config file may appear anywhere under the folder.
        File.Delete(userConfig)
        Dim form As Form1 = Started()
        Assert.Equal(1, Press(form, "btn_OK"))
        Assert.True(form.IsDisposed)
        Assert.True(File.Exists(iconCache))
        Assert.Empty(Directory.GetFiles(appData, "*.config", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutChangingAFile()
        Dim form As Form1 = Started()
        Assert.Equal(0, Press(form, "btn_Abbrechen"))
        Assert.True(form.IsDisposed)
        Assert.Equal("<configuration>broken</configuration>", File.ReadAllText(userConfig))
        Assert.True(File.Exists(iconCache))
    End Sub

    <Fact>
    Public Sub GermanAndEnglishTextsNameTheFoundPaths()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            For Each language In {("de-DE", "Wiederherstellen"), ("en-US", "Restore")}
                Thread.CurrentThread.CurrentCulture = New CultureInfo(language.Item1)
                Using form As Form1 = Started()
                    Dim info As String = form.Controls("txb_Info").Text
                    Assert.Contains("""" & userConfig & """", info)
                    Assert.Contains("""" & iconCache & """", info)
                    Assert.Equal(language.Item2, form.Controls("btn_OK").Text)
                End Using
            Next
        Finally
            ' Restored in Finally so that later tests on this thread keep the original culture
            ' even when an assertion fails.
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
