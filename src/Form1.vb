''' <summary>
''' The main window: the folder grid, the per-folder watcher threads and the protocol list.
''' </summary>
Public Class Form1
    ' Keyed 0 .. Count-1; the per-folder arrays are indexed by the same keys.
    Public anzahlTh As New SortedList
    Public newThread() As System.Threading.Thread
    Public WatchClass() As class_FileWatcher
    Public checkStart() As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using delOld As New class_delOldProcess
        End Using
        Using dgv As New class_dgv
            dgv.createDGV()
            dgv.loadPfade()
        End Using
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using fd As New class_FolderDialog
            fd.holePfad(TextBox4)
        End Using
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Using dgv As New class_dgv
            dgv.addRows()
        End Using
    End Sub

    ''' <summary>
    ''' A click on "löschen" removes that folder; the later ones move down one key, so the keys stay
    ''' 0 .. Count-1, and the free slot above the last key stays empty for addRows.
    ''' </summary>
    Friend Sub dgv1_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv1.CellContentClick
        If e.ColumnIndex <> 3 Or e.RowIndex < 0 Then Return
        Dim k As Integer = e.RowIndex
        If checkStart(k) Then WatchClass(k).beenden()
        For i As Integer = k To anzahlTh.Count - 1
            If i + 1 < anzahlTh.Count Then anzahlTh(i) = anzahlTh(i + 1)
            newThread(i) = newThread(i + 1)
            WatchClass(i) = WatchClass(i + 1)
            checkStart(i) = checkStart(i + 1)
        Next
        anzahlTh.Remove(anzahlTh.Count - 1)
        dgv1.Rows.RemoveAt(k)
        Using dgv As New class_dgv
            dgv.savePfade()
        End Using
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For Each k As Integer In anzahlTh.Keys
            If Not checkStart(k) Then
                WatchClass(k) = New class_FileWatcher(anzahlTh(k), TextBox1.Text)
                newThread(k) = New System.Threading.Thread(AddressOf WatchClass(k).startCFW)
                newThread(k).Start()
                checkStart(k) = True
            End If
        Next
    End Sub

    ' Closing the window ends the watcher threads too, so the process can end.
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click, MyBase.FormClosing
        For Each k As Integer In anzahlTh.Keys
            If checkStart(k) Then
                WatchClass(k).beenden()
                checkStart(k) = False
            End If
        Next
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Using fr As New class_write_protokoll(TextBox1.Text)
            fr.zeigeProtokoll()
        End Using
    End Sub

    Private Sub checkIP_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkIP.Tick
        Using ci As New class_checkip(1)
            ci.checkip()
        End Using
    End Sub
End Class
