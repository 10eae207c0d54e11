<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Updater
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Updater))
        Me.grb_Aufgaben = New System.Windows.Forms.GroupBox()
        Me.txb_Aufgaben = New System.Windows.Forms.RichTextBox()
        Me.grb_Information = New System.Windows.Forms.GroupBox()
        Me.txb_Information = New System.Windows.Forms.RichTextBox()
        Me.grb_Aufgaben.SuspendLayout()
        Me.grb_Information.SuspendLayout()
        Me.SuspendLayout()
        '
        'grb_Aufgaben
        '
        resources.ApplyResources(Me.grb_Aufgaben, "grb_Aufgaben")
        Me.grb_Aufgaben.Controls.Add(Me.txb_Aufgaben)
        Me.grb_Aufgaben.Name = "grb_Aufgaben"
        Me.grb_Aufgaben.TabStop = False
        '
        'txb_Aufgaben
        '
        resources.ApplyResources(Me.txb_Aufgaben, "txb_Aufgaben")
        Me.txb_Aufgaben.DetectUrls = False
        Me.txb_Aufgaben.Name = "txb_Aufgaben"
        Me.txb_Aufgaben.ReadOnly = True
        Me.txb_Aufgaben.ShortcutsEnabled = False
        '
        'grb_Information
        '
        Me.grb_Information.Controls.Add(Me.txb_Information)
        resources.ApplyResources(Me.grb_Information, "grb_Information")
        Me.grb_Information.Name = "grb_Information"
        Me.grb_Information.TabStop = False
        '
        'txb_Information
        '
        resources.ApplyResources(Me.txb_Information, "txb_Information")
        Me.txb_Information.DetectUrls = False
        Me.txb_Information.Name = "txb_Information"
        Me.txb_Information.ReadOnly = True
        Me.txb_Information.ShortcutsEnabled = False
        '
        'Updater
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Controls.Add(Me.grb_Information)
        Me.Controls.Add(Me.grb_Aufgaben)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "Updater"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.grb_Aufgaben.ResumeLayout(False)
        Me.grb_Information.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grb_Aufgaben As GroupBox
    Friend WithEvents txb_Aufgaben As RichTextBox
    Friend WithEvents grb_Information As GroupBox
    Friend WithEvents txb_Information As RichTextBox
End Class
