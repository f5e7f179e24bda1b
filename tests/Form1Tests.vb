<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the main window does, through the default instance Form1 as the program uses it.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own fresh folder, which serves as the protocol folder through
    ''' TextBox1 and is deleted with its contents in Dispose.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(tmp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' With the default instance set to Nothing, the next access to My.MyProject.Forms.Form1
        ' builds a new window, so grid rows and keys from one test don't reach the next.
        WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>
    ''' Saves the folder list file as the program does, then opens a new default instance Form1.
    ''' </summary>
    Private Shared Function startForm1(ByVal pfade As String) As Form1
        WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
        Using rd As New class_save_read
            ' Lines have the form "folder|subfolder flag|filter" joined by vbNewLine. The file is
            ' written before f.Show(), because Show raises Load, whose loadPfade fills the grid
            ' from it.
            rd.schreibeIniKomplett("ixriroFWPfade.ini", pfade)
        End Using
        Dim f As Form1 = WindowsApplication1.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    Private Shared Function gespeichert() As String
        Using rd As New class_save_read
            Return rd.leseIniKomplett("ixriroFWPfade.ini")
        End Using
    End Function

    ''' <summary>
    ''' Fills the three input controls and clicks Button2, as a user would; the test below expects
    ''' addRows to take its values from them and save the list.
    ''' </summary>
    Private Shared Sub hinzufuegen(ByVal f As Form1, ByVal pfad As String, ByVal uvz As Boolean, ByVal filter As String)
        f.TextBox4.Text = pfad
        f.CheckBox1.Checked = uvz
        f.TextBox5.Text = filter
        f.Button2.PerformClick()
    End Sub

    Private Function protokoll() As String
        Dim text As String = ""
        ' Only .txt files directly in tmp are read, the protocol files; the error file lies in the
        ' "error" subfolder and is left out.
        For Each datei As String In Directory.GetFiles(tmp, "*.txt")
            ' Shared for writing, so a watcher thread can still append meanwhile.
            Using r As New StreamReader(New FileStream(datei, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                text &= r.ReadToEnd()
            End Using
        Next
        Return text
    End Function

    ''' <summary>
    ''' Waits up to five seconds for the watcher thread to write what is looked for.
    ''' </summary>
    Private Function warteAufProtokoll(ByVal gesucht As String) As String
        Dim ende As Date = Now.AddSeconds(5)
        ' Polls every 50 ms. The text after the loop is returned whether or not the sought line
        ' appeared, so a timeout shows up in the caller's assertion.
        Do Until protokoll().Contains(gesucht) Or Now > ende
            Threading.Thread.Sleep(50)
        Loop
        Return protokoll()
    End Function

    <Fact>
    Public Sub Start_ShowsGridAndSavedFolder()
        Dim f = startForm1("/tmp/eins|False|*.*")
        ' Index 3 is "freigeben", the column dgv1_CellContentClick reacts to.
        Assert.Equal({"Verzeichnis", "UVZ", "Datei-Filter", "freigeben"}, (From c As DataGridViewColumn In f.dgv1.Columns Select c.Name).ToArray())
        Assert.Equal(1, f.dgv1.RowCount)
        Assert.Equal("/tmp/eins", f.dgv1.Item(0, 0).Value)
    End Sub

    <Fact>
    Public Sub ChooseFolder_PutsPickedPathIntoTextBox4()
        Dim f = startForm1("")
        f.TextBox4.Text = "vorher"
        ' Button1's click does not return while the folder dialog is open, so the choice must come
        ' from a timer tick on the UI thread; the timer stops itself first, so it acts only once.
        Using ok As New Timer With {.Interval = 500, .Enabled = True}
            AddHandler ok.Tick, Sub()
                                    ok.Stop()
                                    ' Picks "Personal" under "Desktop" in the open dialog, then OK.
                                    Dim dialog = Application.OpenForms.Cast(Of Form).Last()
                                    Dim baum = dialog.Controls.OfType(Of TreeView).Single()
                                    baum.SelectedNode = baum.Nodes(0).Nodes(0)
                                    dialog.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                End Sub
            f.Button1.PerformClick()
        End Using
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), f.TextBox4.Text)
    End Sub

    <Fact>
    Public Sub AddDeleteAndAddAgain_KeepGridKeysAndFileInStep()
        Dim f = startForm1("")
        hinzufuegen(f, "/tmp/eins", True, "*.*")
        hinzufuegen(f, "/tmp/zwei", False, "*.txt")
        Assert.Equal("/tmp/eins|True|*.*" & vbNewLine & "/tmp/zwei|False|*.txt", gespeichert())
        ' Column 3 of each new row carries "löschen", the cell a delete click hits.
        Assert.Equal("löschen", f.dgv1.Item(3, 1).Value)

        ' Calls the handler directly for column 3, row 0. The second folder moves down to key 0,
        ' and the saved file keeps only its line.
        f.dgv1_CellContentClick(f.dgv1, New DataGridViewCellEventArgs(3, 0))
        Assert.Equal(1, f.dgv1.RowCount)
        Assert.Equal("/tmp/zwei", f.dgv1.Item(0, 0).Value)
        ' The keys are {0} after the delete, not {1}, so the add below can use key 1 again without
        ' a clash.
        Assert.Equal({0}, f.anzahlTh.Keys.Cast(Of Integer).ToArray())
        Assert.Equal("/tmp/zwei|False|*.txt", gespeichert())

        hinzufuegen(f, "/tmp/drei", False, "*.log")
        Assert.Equal({0, 1}, f.anzahlTh.Keys.Cast(Of Integer).ToArray())
        Assert.Equal("/tmp/zwei|False|*.txt" & vbNewLine & "/tmp/drei|False|*.log", gespeichert())
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(3)>
    Public Sub Restart_ShowsSavedFoldersAndWatchesThem(ByVal anzahl As Integer)
        ' Every row watches the same existing tmp folder; the check below reads the last loaded
        ' row, anzahl - 1.
        Dim pfade = Enumerable.Range(0, anzahl).Select(Function(i) tmp & "|False|*.txt").ToArray()
        Dim f = startForm1(String.Join(vbNewLine, pfade))
        Assert.Equal(anzahl, f.dgv1.RowCount)
        Assert.Equal(tmp, f.dgv1.Item(0, anzahl - 1).Value)

        f.TextBox1.Text = tmp
        ' Button3 starts a watcher thread for each key not yet started, so checkStart must be True
        ' for every key afterwards.
        f.Button3.PerformClick()
        Assert.All(Enumerable.Range(0, anzahl), Sub(k) Assert.True(f.checkStart(k)))
        f.Button4.PerformClick()
        ' The watcher threads end before the folder is deleted.
        For k As Integer = 0 To anzahl - 1
            f.newThread(k).Join()
        Next
    End Sub

    <Fact>
    Public Sub Watching_LogsMatchingFilesUntilStopped()
        Dim ordner = Directory.CreateDirectory(Path.Combine(tmp, "ordner")).FullName
        Dim f = startForm1("")
        f.TextBox1.Text = tmp
        hinzufuegen(f, ordner, False, "*.log")
        f.Button3.PerformClick()
        ' The pause gives the watcher thread time to begin watching before files appear, so early
        ' events aren't missed.
        Threading.Thread.Sleep(500)

        File.WriteAllText(Path.Combine(ordner, "a.txt"), "a")
        File.WriteAllText(Path.Combine(ordner, "b.log"), "b")
        Dim text = warteAufProtokoll("Created: " & Path.Combine(ordner, "b.log"))
        Assert.Contains("Created: " & Path.Combine(ordner, "b.log"), text)
        ' With the filter "*.log", b.log is logged as "Created: " plus its full path, and a.txt
        ' leaves no line.
        Assert.DoesNotContain("a.txt", text)

        f.Button4.PerformClick()
        f.newThread(0).Join()
        File.WriteAllText(Path.Combine(ordner, "c.log"), "c")
        ' The watcher has already been joined; the one-second wait gives a late event time to
        ' appear, so the absence of c.log means something.
        Threading.Thread.Sleep(1000)
        Assert.DoesNotContain("c.log", protokoll())
    End Sub

    <Fact>
    Public Sub ShowProtocol_NewestLineFirst_OrNoFileYet()
        Dim f = startForm1("")
        f.TextBox1.Text = Path.Combine(tmp, "fehlt")
        f.Button5.PerformClick()
        ' A protocol folder that doesn't exist gives one line, "noch keine Datei vorhanden.", in
        ' place of file contents.
        Assert.Equal({"noch keine Datei vorhanden."}, f.ListBox1.Items.Cast(Of String).ToArray())

        f.TextBox1.Text = tmp
        ' Earlier days' files, made before and after today's: the newest by name is shown.
        File.WriteAllText(Path.Combine(tmp, "ixriroFileWatcher_protokoll2000_01_01.txt"), "alt")
        For Each zeile In {"erste", "zweite"}
            Using fr As New class_write_protokoll(tmp)
                fr.schreibeProtokoll(zeile)
            End Using
        Next
        File.WriteAllText(Path.Combine(tmp, "ixriroFileWatcher_protokoll2000_01_02.txt"), "alt")
        f.Button5.PerformClick()
        ' Two items means today's file is shown: its name sorts after both older files, even
        ' though one of them was written later. The newest line comes first, so "_zweite" is at
        ' index 0.
        Assert.Equal(2, f.ListBox1.Items.Count)
        Assert.EndsWith("_zweite", f.ListBox1.Items(0))

        ' After writing, the same instance still shows the protocol folder.
        Using fr As New class_write_protokoll(tmp)
            fr.schreibeProtokoll("dritte")
            ' The writer fills ListBox1 of the default Form1 instance, which is the same object as
            ' f.
            fr.zeigeProtokoll()
        End Using
        Assert.EndsWith("_dritte", f.ListBox1.Items(0))
    End Sub

    <Fact>
    Public Sub ProtocolLines_FromSeveralThreadsAtOnce_AllLand()
        ' Four background threads each write 250 lines through their own writer object, 1000 lines
        ' in all; IsBackground lets the test process end if one of them hangs.
        Dim schreiber = Enumerable.Range(0, 4).Select(Function(n) New Threading.Thread(
            Sub()
                For j As Integer = 1 To 250
                    Using fr As New class_write_protokoll(tmp)
                        fr.schreibeProtokoll("gleichzeitig")
                    End Using
                Next
            End Sub) With {.IsBackground = True}).ToArray()
        For Each t In schreiber
            t.Start()
        Next
        ' A line that can't be written ends in a message box, which holds its thread.
        For Each t In schreiber
            ' A thread not done within ten seconds fails the test rather than waiting forever.
            Assert.True(t.Join(10000))
        Next
        ' Exactly 1000 lines ending in "_gleichzeitig" must appear, so no line is lost or merged
        ' by the concurrent appends.
        Assert.Equal(1000, protokoll().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Count(Function(z) z.EndsWith("_gleichzeitig")))
    End Sub

    <Fact>
    Public Sub ErrorLog_WritesLineUnderError()
        Dim f = startForm1("")
        f.TextBox1.Text = tmp
        Using fr As New class_write_protokoll(tmp)
            fr.schreibeProtokoll("vorher")
        End Using
        Using fr As New class_write_protokoll(tmp)
            fr.schreibeError("kaputt")
            ' The same instance still shows the protocol, not the error file.
            fr.zeigeProtokoll()
        End Using
        ' schreibeError writes into an "error" subfolder of the protocol folder, and only one file
        ' is there.
        Assert.Contains("_kaputt", File.ReadAllText(Directory.GetFiles(Path.Combine(tmp, "error")).Single()))
        Assert.EndsWith("_vorher", f.ListBox1.Items(0))
    End Sub
End Class
