Public Class class_write_protokoll
    Implements IDisposable

    Private zeit As DateTime = Nothing
    Private nameProtokoll As String
    ' The watchers' events arrive on several threads at once; the protocol file is opened by one at a time.
    Private Shared ReadOnly sperre As New Object

    Public Sub New(ByVal nameP)
        nameProtokoll = nameP
    End Sub

    Public Sub zeigeProtokoll()
        Try
            Form1.ListBox1.Items.Clear()
            If System.IO.Directory.Exists(Me.nameProtokoll) = False Then
                Form1.ListBox1.Items.Add("noch keine Datei vorhanden.")
                Return
            End If
            ' Get the latest file name the simple way: the names end in the date, so the greatest is the newest.
            Dim latestFile As System.IO.FileInfo
            Dim latestFileName As String = ""
            Dim dirInfo As New System.IO.DirectoryInfo(Me.nameProtokoll)
            For Each latestFile In dirInfo.GetFiles("*.txt")
                If latestFile.FullName > latestFileName Then latestFileName = latestFile.FullName
            Next

            If latestFileName <> "" Then
                Dim fFilInfo As New System.IO.FileInfo(latestFileName)
                If Not fFilInfo.Exists Then
                    Return
                End If
                Dim protokollText As String
                SyncLock sperre
                    Using fs As System.IO.FileStream = New System.IO.FileStream(latestFileName, System.IO.FileMode.Open)
                        '#####################################################################################
                        Using r As System.IO.StreamReader = New System.IO.StreamReader(fs)
                            protokollText = r.ReadToEnd
                        End Using
                    End Using
                End SyncLock
                Dim liste() As String = protokollText.Split(vbCr)

                For i As Integer = liste.Length - 1 To liste.Length - 1 - Math.Min(30, liste.Length - 1) Step -1
                    If liste(i).Length > 1 Then Form1.ListBox1.Items.Add(liste(i).Trim)
                Next
            Else
                Form1.ListBox1.Items.Add("noch keine Datei vorhanden.")
            End If


        Catch ex As Exception
            MsgBox("F classP zeigeProtokoll " & ex.Message)
        End Try
    End Sub

    Public Sub schreibeProtokoll(ByVal inpuText As String)
        If Me.nameProtokoll = "" Or inpuText = "" Then
            Return
        End If
        Dim Pfad As String = Me.nameProtokoll

        Try
            If Pfad.Substring(Pfad.Length - 1) <> "\" Then
                Pfad = Pfad + "\"
            End If

            Dim vData As New System.IO.DirectoryInfo(Pfad)
            If Not vData.Exists Then
                vData.Create()
            End If
            Me.zeit = Now
            '                            ixriroFileWatcher_protokoll2010_02_11.txt
            Dim nameDatei As String = vData.FullName + "ixriroFileWatcher_protokoll" & _
            Me.zeit.Year & "_" & fuelleNull2(Me.zeit.Month) & "_" & fuelleNull2(Me.zeit.Day) & ".txt"
            ' oeffne Datei zum anhängen
            SyncLock sperre
                Using fs2 As New System.IO.FileStream(nameDatei, IO.FileMode.Append)
                    AddText(fs2, Now.ToString & "_" & inpuText & vbCrLf)
                End Using
            End SyncLock
        Catch ex As Exception
            MsgBox("Fehler bei Protokoll" & ex.Message)
        End Try

    End Sub

    Public Sub schreibeError(ByVal inpuText As String)
        If Form1.TextBox1.Text = "" Or inpuText = "" Then
            Return
        End If
        Dim Pfad As String = Form1.TextBox1.Text

        Try
            If Pfad.Substring(Pfad.Length - 1) <> "\" Then
                Pfad = Pfad + "\"
            End If
            Pfad = Pfad & "error\"
            Dim vData As New System.IO.DirectoryInfo(Pfad)
            If Not vData.Exists Then
                vData.Create()
            End If
            Me.zeit = Now
            Dim nameDatei As String = vData.FullName + "webcam_error" & _
            Me.zeit.Year & "_" & fuelleNull2(Me.zeit.Month) & "_" & fuelleNull2(Me.zeit.Day) & ".txt"
            ' oeffne Datei zum anhängen
            Using fs2 As New System.IO.FileStream(nameDatei, IO.FileMode.Append)
                AddText(fs2, Now.ToString & "_" & inpuText & vbCrLf)
            End Using
        Catch ex As Exception
            MsgBox("Fehler bei Protokoll" & ex.Message)
        End Try

    End Sub

    Private Shared Sub AddText(ByVal fs As System.IO.FileStream, ByVal value As String)
        ' In Bytes umwandeln und in fs speichern
        Dim Text As Byte() = New System.Text.UTF8Encoding(True).GetBytes(value)
        fs.Write(Text, 0, Text.Length)
    End Sub
    Private Function fuelleNull2(ByVal wert As String)
        Try
            While wert.Length < 2
                wert = "0" & wert
            End While
        Catch ex As Exception
        End Try
        Return wert
    End Function

#Region "IDisposable Support"

    Private ThisPropertyValue As Integer

    Property ThisProperty() As Integer
        Get
            CheckIfDisposed()
            Return ThisPropertyValue
        End Get
        Set(ByVal value As Integer)
            CheckIfDisposed()
            ThisPropertyValue = value
        End Set
    End Property


    Private disposed As Boolean = False ' To detect redundant calls


#Region "disposal"

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
    Public Sub CheckIfDisposed()
        If Me.disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), _
                "This object has been disposed.")
        End If
    End Sub

    ' Dispose(disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals true, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals false, the method has been called by the 
    ' runtime from inside the finalizer and you should not reference 
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called. 
        If Not Me.disposed Then
            ' If disposing equals true, dispose all managed 
            ' and unmanaged resources. 
            If disposing Then
                ' Dispose managed resources.
            End If

            MyBase.Finalize()
        End If
        Me.disposed = True
    End Sub

#End Region

#End Region

End Class
