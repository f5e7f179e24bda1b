''' <summary>
''' Keeps only the most recently started instance of this program running; the constructor does all
''' the work, so creating the object is the action. It strips the four-character extension from the
''' executable's file name, stores each matching process's start time as a file time in a SortedList
''' keyed 0, 1, 2 and so on, and finds the largest start time. It then queries the processes again
''' and kills each one whose start time differs. Errors show a message box with the stack trace.
''' </summary>
Public Class class_delOldProcess
    Implements IDisposable
  
    Public Sub New()

        Dim prozessName As String
        Dim dateiname As String
        Dim sortiere As New SortedList()
        Dim ii As Integer
        dateiname = System.IO.Path.GetFileName(Application.ExecutablePath)
        prozessName = dateiname.Substring(0, dateiname.Length - 4)
        ii = 0
        Try
            Dim AnzP() As Process = Process.GetProcessesByName(prozessName)
            For Each P As Process In AnzP
                ii = sortiere.Count
                sortiere.Add(ii, New meinArg(P.StartTime.ToFileTime, P.Id))
            Next
            Dim neuer_prozess As String

            neuer_prozess = ""

            ii = -1
            If sortiere.Count > 0 Then
                neuer_prozess = sortiere(0).zeit
                ii = 0
            End If
            For Each k As Integer In sortiere.Keys
                Dim junge As meinArg = sortiere(k)
                If neuer_prozess < junge.zeit Then
                    ii = k
                    neuer_prozess = junge.zeit
                End If
            Next

            ' With a single matching process, or none, nothing is killed.
            If neuer_prozess = "" Or sortiere.Count = 1 Then Return

            AnzP = Process.GetProcessesByName(prozessName)
            For Each P As Process In AnzP
                If Not (neuer_prozess = P.StartTime.ToFileTime) Then
                    P.Kill()
                End If
            Next

        Catch ex As Exception
            MsgBox("fehler " + ex.StackTrace)
        End Try
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Holds a start time and a process id as untyped values, so comparisons with them are resolved at
''' run time.
''' </summary>
Friend Class meinArg
#Region "Objekte"
    Public zeit As Object
    Public pid As Object
#End Region
    Public Sub New(ByVal zeitI As Object, ByVal pidI As Object)
        zeit = zeitI
        pid = pidI
    End Sub
End Class
