<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hilfe
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.hilfetext = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'hilfetext
        '
        Me.hilfetext.Location = New System.Drawing.Point(12, 12)
        Me.hilfetext.Name = "hilfetext"
        Me.hilfetext.Size = New System.Drawing.Size(456, 150)
        Me.hilfetext.TabIndex = 0
        Me.hilfetext.Text = "Backup erstellen: packt den Programmordner samt Konfigurationsdatei in ein Zip-Archiv." & vbCrLf & vbCrLf & _
            "Backup wieder herstellen: entpackt ein Backup in den Programmordner, stellt die Konfigurationsdatei wieder her und zeigt die gesicherten Ordner." & vbCrLf & vbCrLf & _
            "toolsite.example erstellen: schreibt die Konfigurationsdatei neu." & vbCrLf & vbCrLf & _
            "Hilfe: zeigt dieses Fenster."
        '
        'Hilfe
        '
        Me.ClientSize = New System.Drawing.Size(480, 174)
        Me.Controls.Add(Me.hilfetext)
        Me.MaximizeBox = False
        Me.Name = "Hilfe"
        Me.Text = "Hilfe"
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Holds the whole help text; the tests check it for "Backup erstellen".
    ''' </summary>
    Friend WithEvents hilfetext As System.Windows.Forms.Label

End Class
