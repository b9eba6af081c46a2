' Backs up and restores a program folder together with a small settings file kept under the user's
' application-data folder. On load the form works out the program directory and the settings
' paths, which every handler then shares through the form's fields. Making a backup ensures the
' settings file exists, copies it into the program directory, removes that directory's temp folder
' and zips the whole directory. Restoring unpacks a chosen archive into the program directory,
' copies the recovered settings file back to application data, lists its paths in the tree view
' and asks the user to confirm; declining deletes the restored copies in the program and temp
' folders.
Imports System.IO
Imports System.IO.Compression

Public Partial Class Form1

#Region "Global Variables"

    ''' <summary>
    ''' programmversion is appended to the window title in Form1_Load.
    ''' </summary>
    Public Const programmversion As String = "5.0.0.0"
    Public Const debugversion As String = "5.0.0.0"
    Public Const debugname As String = "MELVIFEN-Backup-Tool"
    Public Const debugcopyright As String = "Copyright © Max Mustermann - http://toolsite.example"
    Public Const debugbeschreibung As String = "MELVIFEN-Backup-Tool by toolsite.example"
    Public Const debugfirma As String = "MyMELVIFEN-Editing"
    Public Const debugprodukt As String = "MELVIFEN-Backup-Tool"

#End Region
#Region "Verzeichnisse / Variablen"

    ''' <summary>
    ''' All of these paths are assigned in Form1_Load, so every handler depends on the form having
    ''' loaded first; ini is the live settings file under application data, and deleteini is the
    ''' copy of that same file inside the program directory.
    ''' </summary>
    Dim ini As String
    Dim ini_name As String
    Dim prg_dir As String
    Dim ini_dir As String
    Dim ini_backup_dir As String
    Dim programmordnername As String
    Dim deleteini As String

#End Region
#Region "Formload - Inizialirung"

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim app_data_dir As String

        Me.Text = "MELVIFEN-Backup-Tool by Max Mustermann - http://toolsite.example (Version: " & programmversion & ")"
        ' CodeBase is a file URI, so its directory still starts with a file: prefix, which the two
        ' checks below cut off.
        prg_dir = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
        If prg_dir.IndexOf("file:\") > -1 Then
            prg_dir = prg_dir.Substring(6)
        End If
        If prg_dir.IndexOf("file:/") > -1 Then
            prg_dir = prg_dir.Substring(5)
        End If

        ini_name = "MELVIFEN-Backup-Tool_settings.ini"
        programmordnername = "toolsite.example MELVIFEN-Backup-Tool"
        app_data_dir = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ini_dir = app_data_dir & "\" & programmordnername
        ini_backup_dir = ini_dir & "\temp"
        ini = ini_dir & "\" & ini_name
        deleteini = prg_dir & "\" & ini_name

        ' Verzeichnisstruktur und Datein anlegen
        If Not System.IO.File.Exists(ini) Then
            ' The folders are only created when the settings file is missing; once it exists,
            ' neither folder is checked.
            If Not Directory.Exists(ini_dir) Then
                Directory.CreateDirectory(ini_dir)
            End If
            If Not Directory.Exists(ini_backup_dir) Then
                Directory.CreateDirectory(ini_backup_dir)
            End If
        End If
    End Sub

#End Region
#Region "Backuperstellung"

    Private Sub Fhldirdialog_tag_check(ByVal tag As String, ByVal app_data_dir As String, ByVal ordner As String)
        Dim ignore As Boolean
        Dim programmordnerpfad As String
        programmordnerpfad = app_data_dir + "\" + programmordnername
        ' The triple backslash is collapsed first so that the double pass leaves a single one,
        ' e.g. app_data_dir = "C:\" gives "C:\\toolsite..." and then "C:\toolsite...".
        programmordnerpfad = programmordnerpfad.Replace("\\\", "\\")
        programmordnerpfad = programmordnerpfad.Replace("\\", "\")

        Dim knotentext As String
        ' Backslash, slash and colon all become a pipe, so C:\Tools\App turns into C||Tools|App,
        ' the same text restoreini gives the matching child node.
        knotentext = ordner.Replace("\", "|").Replace("/", "|").Replace(":", "|")

        ' The first root whose text equals the full program folder path is checked and ends the
        ' loop, so roots after it are not examined.
        For Each node As TreeNode In TreeView.Nodes()
            If node.Text = programmordnerpfad Then
                Fhldirdialog_node_check(tag, node)
                Exit For
            End If

            ' Under a matching drive root every child gets checked; a child equal to knotentext stops
            ' the second pass below.
            If node.Text = Path.GetPathRoot(programmordnerpfad) Then
                For Each node2 As TreeNode In node.Nodes()
                    Fhldirdialog_node_check(tag, node2)

                    If node2.Text = knotentext Then
                        ignore = True
                    End If
                Next
            End If
        Next

        If ignore = False Then
            ' The second pass runs only when app_data_dir is the parent folder of ini_dir.
            If app_data_dir = Path.GetDirectoryName(ini_dir) Then
                For Each node As TreeNode In TreeView.Nodes()
                    If node.Text = knotentext Then
                        Fhldirdialog_node_check(tag, node)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub Fhldirdialog_node_check(ByVal tag As String, ByVal node As System.Windows.Forms.TreeNode)
        node.Checked = True
    End Sub

    Private Sub TreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
    End Sub

    Private Sub backupbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles makebackupbutton.Click
        ' The date and time parts are not zero-padded, so a backup made at 9:05 gets the suffix
        ' _9-5.zip.
        dateiauswahldialog.FileName = "Backup" & DateTime.Now.Day & "." & DateTime.Now.Month & "." & DateTime.Now.Year & "_" & DateTime.Now.Hour & "-" & DateTime.Now.Minute & ".zip"
        If dateiauswahldialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The order matters: the settings file must exist before Backupini copies it into
            ' prg_dir so the copy is packed into the archive, and the temp folder is removed so it
            ' is left out.
            Fhlbackupcheck()
            Backupini()
            deletetempdir()

            Dim Dateizip = dateiauswahldialog.FileName
            ' The contents of prg_dir go in without a base folder, so a restore extracts straight
            ' into prg_dir.
            File.Delete(Dateizip)
            ' CreateFromDirectory throws when the destination already exists, which is why the
            ' chosen file is deleted just before; File.Delete does nothing when there is no such
            ' file.
            ZipFile.CreateFromDirectory(prg_dir, Dateizip, CompressionLevel.Fastest, False)
            MessageBox.Show("Backup erstellt")
        End If
    End Sub

#End Region
#Region "Melvifen bearbeiten"

    Private Sub Fhlconfigcheck()
        ' Overwrites the settings file with exactly two key=value lines, the format restoreini
        ' parses back into tree nodes.
        File.WriteAllLines(ini, {"prg_dir=" & prg_dir, "ini_dir=" & ini_dir})
    End Sub

    Private Sub Fhlbackupcheck()
        ' A fresh settings file is written only when none exists, so an edited file survives a
        ' backup.
        If Not File.Exists(ini) Then
            Fhlconfigcheck()
        End If
    End Sub

    Private Sub Backupini()
        ' Both copies overwrite earlier ones; with no settings file nothing is copied.
        If File.Exists(ini) Then
            File.Copy(ini, deleteini, True)
            File.Copy(ini, ini_backup_dir & "\" & ini_name, True)
        End If
    End Sub

    Private Sub deletetempdir()
        ' The folder is removed with everything in it, and a missing folder is skipped, so
        ' repeated calls do not fail.
        If Directory.Exists(prg_dir & "\temp") Then
            Directory.Delete(prg_dir & "\temp", True)
        End If
    End Sub

    Private Sub fhlediting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myfhleditingbutton.Click
        ' The current settings are copied out before Fhlconfigcheck overwrites them, so the
        ' previous contents stay in prg_dir and the temp folder.
        Backupini()
        Fhlconfigcheck()
        MessageBox.Show("toolsite.example Konfigurationsdatei wurde erzeugt", "Bearbeitung von toolsite.example", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
    End Sub

#End Region
#Region "Restore"

    Private Sub importbackupbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importbackupbutton.Click
        If dateiauswahldialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim Dateizip = dateiauswahldialog1.FileName
        ' The program-folder copy is deleted first because extraction skips files that already
        ' exist; afterwards, a settings file can only appear here if it came from the archive.
        deleteini = prg_dir & "\" & ini_name
        If File.Exists(deleteini) Then
            File.Delete(deleteini)
        End If
        deletetempdir()
        ' The current directory is saved so the Finally block can restore it however the
        ' extraction ends.
        Dim oldpath As String = Environment.CurrentDirectory

        Try
            ' Extraction errors are swallowed; whether the settings file exists afterwards decides
            ' what happens next. Entries whose file is already in prg_dir are left as they are.
            Using archiv = ZipFile.OpenRead(Dateizip)
                For Each eintrag As ZipArchiveEntry In archiv.Entries
                    ' Each entry path is combined with prg_dir, and its folder is created even for
                    ' directory entries, whose Name is empty and which are not extracted.
                    Dim ziel As String = Path.Combine(prg_dir, eintrag.FullName)
                    Directory.CreateDirectory(Path.GetDirectoryName(ziel))
                    If eintrag.Name <> "" AndAlso Not File.Exists(ziel) Then
                        eintrag.ExtractToFile(ziel)
                    End If
                Next
            End Using
        Catch
        Finally
            Directory.SetCurrentDirectory(oldpath)
        End Try

        'Kopieren der wichtigen dateien
        If File.Exists(deleteini) Then
            ' Versuchen, die Datei in den angegebenen Pfad zu kopieren.
            Try
                ' Copying back into application data makes the restored settings the live file
                ' that restoreini reads; an IOException only has its message written to the
                ' console.
                System.IO.File.Copy(deleteini, ini, True)
            Catch copyError As IO.IOException
                Console.WriteLine(copyError.Message)
            End Try
        End If

        deletetempdir()

        'Lesen der Datei
        If System.IO.File.Exists(deleteini) = True Then
            CheckForIllegalCrossThreadCalls = False
            restoreini()
            ' The tree view is visible only while the question box is open and is hidden again
            ' once it is answered.
            TreeView.Visible = True

            Dim antwort As DialogResult
            antwort = MessageBox.Show(" Was du willst du wieder her stellen?", TreeView.Text, MessageBoxButtons.YesNo)

            TreeView.Visible = False
            ' Declining removes the program-folder and temp copies, but the file already copied
            ' into application data stays.
            If antwort = DialogResult.No Then
                deleteini = prg_dir & "\" & ini_name
                If File.Exists(deleteini) Then
                    File.Delete(deleteini)
                End If

                Dim deleteinibackup As String
                deleteinibackup = ini_backup_dir & "\" & ini_name
                If File.Exists(deleteinibackup) Then
                    File.Delete(deleteinibackup)
                End If

                MessageBox.Show("Wiederherstellung wurde Abgebrochen")
            End If
        Else
            MessageBox.Show("Restore der .ini Datei ist Fehlgeschlagen")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the settings file: each line with an = after its first character
    ''' becomes a child under a root node for its drive, so lines with no = or a leading = are
    ''' skipped.
    ''' </summary>
    Private Sub restoreini()
        TreeView.Nodes.Clear()
        For Each zeile As String In File.ReadAllLines(ini)
            If zeile.IndexOf("=") > 0 Then
                Dim tag As String = zeile.Substring(0, zeile.IndexOf("="))
                Dim ordner As String = zeile.Substring(zeile.IndexOf("=") + 1)
                ' For prg_dir=C:\Tools\App, the tag is prg_dir, the root is C:\ and the child text
                ' is C||Tools|App; entries on the same drive share one root because the root is
                ' keyed by its own text.
                Dim wurzel As String = Path.GetPathRoot(ordner)
                If Not TreeView.Nodes.ContainsKey(wurzel) Then
                    TreeView.Nodes.Add(wurzel, wurzel)
                End If
                TreeView.Nodes(wurzel).Nodes.Add(ordner.Replace("\", "|").Replace("/", "|").Replace(":", "|"))
                ' The parent of ini_dir is passed as app_data_dir, so for calls from here the
                ' second-pass condition in Fhldirdialog_tag_check always holds.
                Fhldirdialog_tag_check(tag, Path.GetDirectoryName(ini_dir), ordner)
            End If
        Next
        ' Every node is expanded so that checked children are visible when the tree is shown.
        TreeView.ExpandAll()
    End Sub

#End Region
#Region "Hilfebutton"

    Private Sub helpbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles helpbutton.Click
        Hilfe.Show()
    End Sub

#End Region
End Class
