' Builds the four-column grid on Form1.dgv1 and keeps it in step with Form1.anzahlTh, the keyed
' list of watched paths, which is saved to and loaded from ixriroFWPfade.ini. addRows and
' loadPfade both add an argPfade under a key equal to the list's count before the add. Each then
' adds a matching grid row whose button cell reads "löschen" and resizes Form1.newThread,
' WatchClass and checkStart so that their upper bound equals the new count. createDGV must run
' before any rows are added, because rows fill the columns by position.
Option Explicit On

Public Class class_dgv
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Sub createDGV()
        Dim dgvInt As Integer = 0
        Dim dgvTextColumn1 As New DataGridViewTextBoxColumn

        dgvTextColumn1.Name = "Verzeichnis"
        dgvTextColumn1.DataPropertyName = "Verzeichnis"
        dgvTextColumn1.ReadOnly = True
        dgvTextColumn1.Resizable = DataGridViewTriState.False

        ' Second column holds the subdirectory flag, taken from CheckBox1 in addRows or from the
        ' second field of a saved line in loadPfade.
        Dim dgvCheckBoxColumn As New DataGridViewCheckBoxColumn
        dgvCheckBoxColumn.Name = "UVZ"
        dgvCheckBoxColumn.DataPropertyName = "anzahl"
        dgvCheckBoxColumn.ReadOnly = True
        dgvCheckBoxColumn.Resizable = DataGridViewTriState.False
        dgvCheckBoxColumn.Width = 40
        dgvInt = dgvInt + 40

        Dim dgvTextColumn3 As New DataGridViewTextBoxColumn
        dgvTextColumn3.Name = "Datei-Filter"
        dgvTextColumn3.DataPropertyName = "filter"
        dgvTextColumn3.ReadOnly = True
        dgvTextColumn3.Resizable = DataGridViewTriState.False
        dgvTextColumn3.Width = 150
        dgvInt = dgvInt + 150

        ' The header stays blank, and each row's cell value is later set to "löschen".
        Dim dgvButtonColumn As New DataGridViewButtonColumn()
        dgvButtonColumn.HeaderText = ""
        dgvButtonColumn.Name = "freigeben"
        dgvButtonColumn.Text = "freigeben"
        dgvButtonColumn.Width = 100
        dgvInt = dgvInt + 100

        ' The fixed widths 40, 150 and 100 sum to 290 in dgvInt, so the directory column takes the
        ' rest; a grid 800 wide gives it 800 - 290 - 3 = 507.
        dgvTextColumn1.Width = Form1.dgv1.Width - dgvInt - 3

        Form1.dgv1.Columns.Add(dgvTextColumn1)
        Form1.dgv1.Columns.Add(dgvCheckBoxColumn)
        Form1.dgv1.Columns.Add(dgvTextColumn3)
        Form1.dgv1.Columns.Add(dgvButtonColumn)
    End Sub

    Public Sub addRows()
        Dim iVar As Integer

        ' The new key is the count before the add, so keys run 0, 1, 2 and so on, and they match
        ' the grid row indexes as long as entries are only appended.
        iVar = Form1.anzahlTh.Count()
        Form1.anzahlTh.Add(iVar, New argPfade(Form1.TextBox4.Text.Trim, Form1.CheckBox1.Checked, Form1.TextBox5.Text.Trim))
        ' The arrays are sized to Count, not Count - 1, so each has one slot more than there are
        ' entries; Preserve keeps the slots that already exist.
        ReDim Preserve Form1.newThread(Form1.anzahlTh.Count)
        ReDim Preserve Form1.WatchClass(Form1.anzahlTh.Count)
        ReDim Preserve Form1.checkStart(Form1.anzahlTh.Count)

        ' The row carries the untrimmed text, while the argPfade entry gets trimmed values; the
        ' flag becomes "True" or "False".
        Dim row As String() = New String() {Form1.TextBox4.Text, CStr(Form1.CheckBox1.Checked), Form1.TextBox5.Text}
        Form1.dgv1.Rows.Add(row)
        Form1.dgv1.Item(3, Form1.dgv1.RowCount - 1).Value = "löschen"
        ' The whole ini file is rewritten after every add.
        savePfade()
    End Sub

    Sub savePfade()
        Dim pfadSammel As String = ""
        ' Each entry becomes one line, pfad|uvz|filter; loadPfade splits on the same line break
        ' and '|', so the order of the three fields must stay as written here.
        For Each anzahlInt As Integer In Form1.anzahlTh.Keys
            pfadSammel = pfadSammel & Form1.anzahlTh.Item(anzahlInt).pfad.Trim & "|" & Form1.anzahlTh.Item(anzahlInt).uvz & "|" & Form1.anzahlTh.Item(anzahlInt).filter & vbNewLine
        Next
        ' Drops the trailing vbNewLine (two characters); with no entries the file is written
        ' empty.
        If Not pfadSammel = "" Then
            pfadSammel = pfadSammel.Substring(0, pfadSammel.Length - 2)
        End If
        Using rd As New class_save_read
            rd.schreibeIniKomplett("ixriroFWPfade.ini", pfadSammel)
        End Using
    End Sub

    Sub loadPfade()
        Dim textLesen As String = ""
        Using rd As New class_save_read
            textLesen = rd.leseIniKomplett("ixriroFWPfade.ini")
        End Using

        ' Only the grid rows are cleared, not anzahlTh, and new keys start at its current count,
        ' so they match the grid row indexes used below only if anzahlTh is empty on entry.
        Form1.dgv1.Rows.Clear()
        Dim Pfadsamml = Split(textLesen, vbNewLine)
        ' Split of an empty string still gives one element, so UBound 0 means either one saved
        ' line or an empty file; the textLesen check skips the empty case.
        If UBound(Pfadsamml) = 0 And Not textLesen = "" Then
            'nur einen Pfad aus der Datei eingelesen
            Dim anzahlInt As Integer = Form1.anzahlTh.Count
            Dim infoTeil = textLesen.Split("|")
            Form1.anzahlTh.Add(anzahlInt, New argPfade(infoTeil(0), infoTeil(1), infoTeil(2)))
            Dim row As String() = New String() {infoTeil(0), infoTeil(1), infoTeil(2)}
            Form1.dgv1.Rows.Add(row)
            Form1.dgv1.Item(3, anzahlInt).Value = "löschen"
        End If

        ' With two or more lines, each one is split into its three fields and appended the same
        ' way as in the single-line case.
        If UBound(Pfadsamml) > 0 Then
            'mehrere Pfade aus der Datei eingelesen
            For Each Pfad As String In Pfadsamml
                Dim anzahlInt As Integer = Form1.anzahlTh.Count
                Dim infoTeil = Pfad.Split("|")
                Form1.anzahlTh.Add(anzahlInt, New argPfade(infoTeil(0), infoTeil(1), infoTeil(2)))
                Dim liste As String() = New String(2) {}
                liste(0) = infoTeil(0)
                liste(1) = infoTeil(1)
                liste(2) = infoTeil(2)
                Form1.dgv1.Rows.Add(liste)
                Form1.dgv1.Item(3, anzahlInt).Value = "löschen"
            Next
        End If
        ' Runs even when nothing was read, sizing the arrays to the entry count as addRows does.
        ReDim Preserve Form1.newThread(Form1.anzahlTh.Count)
        ReDim Preserve Form1.WatchClass(Form1.anzahlTh.Count)
        ReDim Preserve Form1.checkStart(Form1.anzahlTh.Count)

    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are held, so disposing only sets the flag.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
