Option Strict On
Option Explicit On


Namespace My

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Resources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '<summary>
        '  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ICE_Ideal_Clipboard_Expander_Updater.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Anwendung() As String
            Get
                Return ResourceManager.GetString("Anwendung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Anwendungsdateien() As String
            Get
                Return ResourceManager.GetString("Anwendungsdateien", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Anwendungspfad() As String
            Get
                Return ResourceManager.GetString("Anwendungspfad", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Auf() As String
            Get
                Return ResourceManager.GetString("Auf", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Auftrag() As String
            Get
                Return ResourceManager.GetString("Auftrag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ausführen() As String
            Get
                Return ResourceManager.GetString("Ausführen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AusgabeWartezeit() As String
            Get
                Return ResourceManager.GetString("AusgabeWartezeit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BitteWarten() As String
            Get
                Return ResourceManager.GetString("BitteWarten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DasUpdateVon() As String
            Get
                Return ResourceManager.GetString("DasUpdateVon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DateiVon() As String
            Get
                Return ResourceManager.GetString("DateiVon", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Download() As String
            Get
                Return ResourceManager.GetString("Download", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Entpacken() As String
            Get
                Return ResourceManager.GetString("Entpacken", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Erfolgreich() As String
            Get
                Return ResourceManager.GetString("Erfolgreich", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErfolgreichAbgeschlossen() As String
            Get
                Return ResourceManager.GetString("ErfolgreichAbgeschlossen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErstellenTempVerzeichnis() As String
            Get
                Return ResourceManager.GetString("ErstellenTempVerzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErstelleTempVerzeichnis() As String
            Get
                Return ResourceManager.GetString("ErstelleTempVerzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FehlerBeim() As String
            Get
                Return ResourceManager.GetString("FehlerBeim", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FehlerBeimOnlineExistenzPrüfen() As String
            Get
                Return ResourceManager.GetString("FehlerBeimOnlineExistenzPrüfen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FehlerBeimSpeichern() As String
            Get
                Return ResourceManager.GetString("FehlerBeimSpeichern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Fehlgeschlagen() As String
            Get
                Return ResourceManager.GetString("Fehlgeschlagen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrageNeustart() As String
            Get
                Return ResourceManager.GetString("FrageNeustart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Grund() As String
            Get
                Return ResourceManager.GetString("Grund", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gruppe_Aufgaben() As String
            Get
                Return ResourceManager.GetString("Gruppe_Aufgaben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Gruppe_Information() As String
            Get
                Return ResourceManager.GetString("Gruppe_Information", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HilfeArchivDateien() As String
            Get
                Return ResourceManager.GetString("HilfeArchivDateien", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HintergrundbilderDateien() As String
            Get
                Return ResourceManager.GetString("HintergrundbilderDateien", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Homepage() As String
            Get
                Return ResourceManager.GetString("Homepage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property KeineUpdateInfoVerfügbar() As String
            Get
                Return ResourceManager.GetString("KeineUpdateInfoVerfügbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property KeinProgrammstartErwünscht() As String
            Get
                Return ResourceManager.GetString("KeinProgrammstartErwünscht", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Kopieren() As String
            Get
                Return ResourceManager.GetString("Kopieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Löschen() As String
            Get
                Return ResourceManager.GetString("Löschen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MitFehlernAbgeschlossen() As String
            Get
                Return ResourceManager.GetString("MitFehlernAbgeschlossen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Nach() As String
            Get
                Return ResourceManager.GetString("Nach", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NichtErforderlichOrdnerAktualisieren() As String
            Get
                Return ResourceManager.GetString("NichtErforderlichOrdnerAktualisieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NichtGefunden() As String
            Get
                Return ResourceManager.GetString("NichtGefunden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Noch() As String
            Get
                Return ResourceManager.GetString("Noch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ÖffentlicheDokumentePfad() As String
            Get
                Return ResourceManager.GetString("ÖffentlicheDokumentePfad", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlineNichtVerfügbar() As String
            Get
                Return ResourceManager.GetString("OnlineNichtVerfügbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlineNichtVorhanden() As String
            Get
                Return ResourceManager.GetString("OnlineNichtVorhanden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlinePrüfung() As String
            Get
                Return ResourceManager.GetString("OnlinePrüfung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OnlineVerfügbar() As String
            Get
                Return ResourceManager.GetString("OnlineVerfügbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PartiellesUpdate() As String
            Get
                Return ResourceManager.GetString("PartiellesUpdate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PartiellesUpdatePaket() As String
            Get
                Return ResourceManager.GetString("PartiellesUpdatePaket", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProgrammGestartet() As String
            Get
                Return ResourceManager.GetString("ProgrammGestartet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProgrammInstallationsverzeichnis() As String
            Get
                Return ResourceManager.GetString("ProgrammInstallationsverzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Programmstart() As String
            Get
                Return ResourceManager.GetString("Programmstart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Prüfen() As String
            Get
                Return ResourceManager.GetString("Prüfen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrüfungsErgebnis() As String
            Get
                Return ResourceManager.GetString("PrüfungsErgebnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Sekunden() As String
            Get
                Return ResourceManager.GetString("Sekunden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Speichern() As String
            Get
                Return ResourceManager.GetString("Speichern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StarteAuftrag() As String
            Get
                Return ResourceManager.GetString("StarteAuftrag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Suchen() As String
            Get
                Return ResourceManager.GetString("Suchen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TemporäresArchivVerzeichnis() As String
            Get
                Return ResourceManager.GetString("TemporäresArchivVerzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TemporäresHilfeArchivVerzeichnis() As String
            Get
                Return ResourceManager.GetString("TemporäresHilfeArchivVerzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TemporäresHintergrundbilderVerzeichnis() As String
            Get
                Return ResourceManager.GetString("TemporäresHintergrundbilderVerzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateAbgebrochen() As String
            Get
                Return ResourceManager.GetString("UpdateAbgebrochen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateAppSchliessen() As String
            Get
                Return ResourceManager.GetString("UpdateAppSchliessen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateArt() As String
            Get
                Return ResourceManager.GetString("UpdateArt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateArtString1() As String
            Get
                Return ResourceManager.GetString("UpdateArtString1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateArtString2() As String
            Get
                Return ResourceManager.GetString("UpdateArtString2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateICE() As String
            Get
                Return ResourceManager.GetString("UpdateICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateLogSpeichernIn() As String
            Get
                Return ResourceManager.GetString("UpdateLogSpeichernIn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateSeite() As String
            Get
                Return ResourceManager.GetString("UpdateSeite", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Von() As String
            Get
                Return ResourceManager.GetString("Von", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WartenAufSchliessen() As String
            Get
                Return ResourceManager.GetString("WartenAufSchliessen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Weder() As String
            Get
                Return ResourceManager.GetString("Weder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WeiterNachWarten() As String
            Get
                Return ResourceManager.GetString("WeiterNachWarten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WirdInstalliert() As String
            Get
                Return ResourceManager.GetString("WirdInstalliert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WollenSieICENeuStarten() As String
            Get
                Return ResourceManager.GetString("WollenSieICENeuStarten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Wurde() As String
            Get
                Return ResourceManager.GetString("Wurde", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
