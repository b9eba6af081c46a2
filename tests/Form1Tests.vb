<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds a fresh temporary config folder and a new, shown Form1; the assembly disables
''' parallel runs because tests share the environment variable, Application.OpenForms and the
''' program folder.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own random folder, deleted again
    ''' in Dispose.
    ''' </summary>
    Private ReadOnly xdg As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly ablage As String = Path.Combine(xdg, "ablage")
    Private ReadOnly ini_dir As String = xdg & "\toolsite.example MELVIFEN-Backup-Tool"
    Private ReadOnly ini As String = ini_dir & "\MELVIFEN-Backup-Tool_settings.ini"
    ''' <summary>
    ''' The folder holding the Form1 assembly is what backups pack and what restores write into.
    ''' </summary>
    Private ReadOnly prg_dir As String = Path.GetDirectoryName(New Uri(GetType(Form1).Assembly.CodeBase).LocalPath)
    Private ReadOnly meldungen As New List(Of String)
    Private ReadOnly form As Form1

    Public Sub New()
        Directory.CreateDirectory(ablage)
        ' Set before New Form1(), since the tests expect the form's settings folder (ini_dir)
        ' under this path.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", xdg)
        form = New Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the collection first, because closing a form removes it from OpenForms
        ' during the loop.
        For Each offen As Form In Application.OpenForms.Cast(Of Form).ToList()
            offen.Close()
        Next
        Directory.Delete(xdg, True)
    End Sub

    ' Clicks the button while a timer answers each dialog in turn: OK clicks a file dialog's
    ' accept button, other answers close it; message boxes beyond the answers get OK.
    Private Sub Klicke(knopf As Button, ParamArray antworten() As DialogResult)
        Dim offen As New Queue(Of DialogResult)(antworten)
        ' A dialog stays open across several ticks, so this set makes sure each one is answered
        ' only once.
        Dim beantwortet As New HashSet(Of Form)
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick,
            Sub()
                ' Takes the last visible form opened besides the main form and the help window,
                ' i.e. the dialog currently on top.
                Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f IsNot form AndAlso Not TypeOf f Is Hilfe AndAlso f.Visible)
                If dialog Is Nothing OrElse Not beantwortet.Add(dialog) Then Return
                ' Only dialog types with a private msgbox_text field yield a message for
                ' meldungen; for others the field lookup gives Nothing.
                Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If text IsNot Nothing Then meldungen.Add(CStr(text.GetValue(dialog)))
                Dim antwort = If(offen.Count > 0, offen.Dequeue(), DialogResult.OK)
                ' BeginInvoke defers the accept click until the tick handler returns; setting
                ' DialogResult closes a modal form with that answer.
                If antwort = DialogResult.OK AndAlso dialog.AcceptButton IsNot Nothing Then dialog.BeginInvoke(New Action(AddressOf dialog.AcceptButton.PerformClick)) Else dialog.DialogResult = antwort
            End Sub
        uhr.Start()
        ' PerformClick returns only after all dialogs close; their modal loops keep the timer
        ' ticking meanwhile.
        knopf.PerformClick()
        uhr.Stop()
    End Sub

    Private Function Backup() As String
        form.dateiauswahldialog.InitialDirectory = ablage
        Klicke(form.makebackupbutton)
        ' Single throws unless exactly one zip landed in the folder.
        Return Directory.GetFiles(ablage, "*.zip").Single()
    End Function

    Private Sub Wiederherstellen(archiv As String, antwort As DialogResult)
        form.dateiauswahldialog1.FileName = archiv
        ' The first OK accepts the open-file dialog; the second answer goes to the question that
        ' follows it.
        Klicke(form.importbackupbutton, DialogResult.OK, antwort)
    End Sub

    <Fact>
    Public Sub StartLegtEinstellungsordnerAn()
        Assert.True(Directory.Exists(ini_dir & "\temp"))
        Assert.Contains("5.0.0.0", form.Text)
    End Sub

    <Fact>
    Public Sub HilfeZeigtFenster()
        form.helpbutton.PerformClick()
        Dim hilfe = Application.OpenForms.OfType(Of Hilfe).Single()
        Assert.Contains("Backup erstellen", hilfe.hilfetext.Text)
    End Sub

    <Fact>
    Public Sub EinstellungenSchreibenUndFruehereBehalten()
        Klicke(form.myfhleditingbutton)
        ' A freshly written settings file has exactly these two lines.
        Assert.Equal({"prg_dir=" & prg_dir, "ini_dir=" & ini_dir}, File.ReadAllLines(ini))
        File.WriteAllText(ini, "alt")
        Klicke(form.myfhleditingbutton)
        ' The previous settings file is kept as a copy in temp before being rewritten.
        Assert.Equal("alt", File.ReadAllText(ini_dir & "\temp\MELVIFEN-Backup-Tool_settings.ini"))
        Assert.Equal(2, File.ReadAllLines(ini).Length)
    End Sub

    <Fact>
    Public Sub BackupPacktProgrammordnerOhneTemp()
        Directory.CreateDirectory(prg_dir & "/temp")
        File.WriteAllText(prg_dir & "/temp/x", "x")
        ' Waits out the last seconds of a minute so the backup and the name check below fall in
        ' the same minute.
        Do While DateTime.Now.Second > 55
            Threading.Thread.Sleep(1000)
        Loop
        Dim archiv = Backup()
        ' Day and month are unpadded, e.g. 5 March gives "Backup5.3.".
        Assert.StartsWith("Backup" & DateTime.Now.Day & "." & DateTime.Now.Month & ".", Path.GetFileName(archiv))
        Using zip = ZipFile.OpenRead(archiv)
            Assert.Contains("MELVIFEN-Backup-Tool_settings.ini", zip.Entries.Select(Function(z) z.FullName))
            Assert.DoesNotContain(zip.Entries, Function(z) z.FullName.StartsWith("temp"))
        End Using
        Klicke(form.makebackupbutton)
        ' Each successful backup reports "Backup erstellt" once, so two clicks give two messages.
        Assert.Equal({"Backup erstellt", "Backup erstellt"}, meldungen.Where(Function(m) m = "Backup erstellt"))
    End Sub

    <Fact>
    Public Sub BackupAbbrechenSchreibtNichts()
        form.dateiauswahldialog.InitialDirectory = ablage
        ' Cancelling the save dialog must leave no file and show no message.
        Klicke(form.makebackupbutton, DialogResult.Cancel)
        Assert.Empty(Directory.GetFiles(ablage))
        Assert.Empty(meldungen)
    End Sub

    <Fact>
    Public Sub WiederherstellenMitJaBehaeltEinstellungen()
        Dim archiv = Backup()
        Dim zeilen = File.ReadAllLines(ini)
        File.Delete(ini)
        Wiederherstellen(archiv, DialogResult.Yes)
        Assert.Equal(zeilen, File.ReadAllLines(ini))
        Dim wurzel = form.TreeView.Nodes.Cast(Of TreeNode).Single()
        ' After a Yes restore, the tree has one root with exactly two checked folder nodes.
        Assert.Equal(2, wurzel.Nodes.Cast(Of TreeNode).Count(Function(n) n.Checked))
        Assert.DoesNotContain(meldungen, Function(m) m.ToLower().Contains("abgebrochen"))
    End Sub

    <Fact>
    Public Sub WiederherstellenMitNeinBrichtAb()
        Wiederherstellen(Backup(), DialogResult.No)
        ' With No, neither the program folder nor temp receives the settings file.
        Assert.False(File.Exists(prg_dir & "/MELVIFEN-Backup-Tool_settings.ini"))
        Assert.False(File.Exists(ini_dir & "\temp\MELVIFEN-Backup-Tool_settings.ini"))
        Assert.False(form.TreeView.Visible)
        Assert.Contains("Wiederherstellung wurde Abgebrochen", meldungen)
    End Sub

    <Fact>
    Public Sub WiederherstellenOhneZipMeldetFehler()
        Klicke(form.myfhleditingbutton)
        ' A file named .zip whose content is plain text, so extracting it fails.
        File.WriteAllText(ablage & "/kaputt.zip", "kein zip")
        Wiederherstellen(ablage & "/kaputt.zip", DialogResult.OK)
        Assert.Contains("Restore der .ini Datei ist Fehlgeschlagen", meldungen)
    End Sub

End Class
