<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.makebackupbutton = New System.Windows.Forms.Button()
        Me.dateiauswahldialog = New System.Windows.Forms.SaveFileDialog()
        Me.helpbutton = New System.Windows.Forms.Button()
        Me.myfhleditingbutton = New System.Windows.Forms.Button()
        Me.importbackupbutton = New System.Windows.Forms.Button()
        Me.panneloverall = New System.Windows.Forms.Panel()
        Me.statuslabel = New System.Windows.Forms.Label()
        Me.dateiauswahldialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.panneloverall.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView
        '
        Me.TreeView.CheckBoxes = True
        Me.TreeView.Location = New System.Drawing.Point(6, 6)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(574, 249)
        Me.TreeView.TabIndex = 6
        '
        'makebackupbutton
        '
        Me.makebackupbutton.Location = New System.Drawing.Point(3, 0)
        Me.makebackupbutton.Name = "makebackupbutton"
        Me.makebackupbutton.Size = New System.Drawing.Size(140, 51)
        Me.makebackupbutton.TabIndex = 7
        Me.makebackupbutton.Text = "Backup erstellen"
        Me.makebackupbutton.UseVisualStyleBackColor = True
        '
        'dateiauswahldialog
        '
        Me.dateiauswahldialog.Filter = "allefiles|*.*|allefiles|*.Backup.zip|allefiles|*.zip"
        Me.dateiauswahldialog.SupportMultiDottedExtensions = True
        Me.dateiauswahldialog.Title = "toolsite.example MELVIFEN-Backup-Tool"
        '
        'helpbutton
        '
        Me.helpbutton.Location = New System.Drawing.Point(433, 0)
        Me.helpbutton.Name = "helpbutton"
        Me.helpbutton.Size = New System.Drawing.Size(140, 51)
        Me.helpbutton.TabIndex = 10
        Me.helpbutton.Text = "Hilfe"
        Me.helpbutton.UseVisualStyleBackColor = True
        '
        'myfhleditingbutton
        '
        Me.myfhleditingbutton.Location = New System.Drawing.Point(296, 0)
        Me.myfhleditingbutton.Name = "myfhleditingbutton"
        Me.myfhleditingbutton.Size = New System.Drawing.Size(140, 51)
        Me.myfhleditingbutton.TabIndex = 9
        Me.myfhleditingbutton.Text = "toolsite.example erstellen"
        Me.myfhleditingbutton.UseVisualStyleBackColor = True
        '
        'importbackupbutton
        '
        Me.importbackupbutton.Location = New System.Drawing.Point(149, 0)
        Me.importbackupbutton.Name = "importbackupbutton"
        Me.importbackupbutton.Size = New System.Drawing.Size(141, 51)
        Me.importbackupbutton.TabIndex = 8
        Me.importbackupbutton.Text = "Backup wieder herstellen"
        Me.importbackupbutton.UseVisualStyleBackColor = True
        '
        'panneloverall
        '
        Me.panneloverall.Controls.Add(Me.statuslabel)
        Me.panneloverall.Controls.Add(Me.helpbutton)
        Me.panneloverall.Controls.Add(Me.myfhleditingbutton)
        Me.panneloverall.Controls.Add(Me.importbackupbutton)
        Me.panneloverall.Controls.Add(Me.makebackupbutton)
        Me.panneloverall.Location = New System.Drawing.Point(6, 261)
        Me.panneloverall.Name = "panneloverall"
        Me.panneloverall.Size = New System.Drawing.Size(574, 59)
        Me.panneloverall.TabIndex = 11
        '
        'statuslabel
        '
        Me.statuslabel.ForeColor = System.Drawing.Color.Red
        Me.statuslabel.Location = New System.Drawing.Point(143, 35)
        Me.statuslabel.Name = "statuslabel"
        Me.statuslabel.Size = New System.Drawing.Size(431, 23)
        Me.statuslabel.TabIndex = 11
        '
        'dateiauswahldialog1
        '
        Me.dateiauswahldialog1.FileName = "*Backup*.zip"
        Me.dateiauswahldialog1.Filter = "allefiles|*.Backup.zip|allefiles|*.zip"
        Me.dateiauswahldialog1.SupportMultiDottedExtensions = True
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(586, 324)
        Me.Controls.Add(Me.panneloverall)
        Me.Controls.Add(Me.TreeView)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 355)
        Me.MinimumSize = New System.Drawing.Size(600, 355)
        Me.Name = "Form1"
        Me.Text = "MELVIFEN-Backup-Tool by toolsite.example (Version: SVN-Version)"
        Me.panneloverall.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents makebackupbutton As System.Windows.Forms.Button
    Friend WithEvents dateiauswahldialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents helpbutton As System.Windows.Forms.Button
    Friend WithEvents myfhleditingbutton As System.Windows.Forms.Button
    Friend WithEvents importbackupbutton As System.Windows.Forms.Button
    Friend WithEvents panneloverall As System.Windows.Forms.Panel
    Friend WithEvents statuslabel As System.Windows.Forms.Label
    Friend WithEvents dateiauswahldialog1 As System.Windows.Forms.OpenFileDialog

End Class
