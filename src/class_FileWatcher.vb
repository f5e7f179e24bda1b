Option Explicit On

Imports System.IO
Imports System.Threading

''' <summary>
''' One instance watches one folder and logs its events to pfadP.
''' </summary>
Public Class class_FileWatcher
    Dim obj As argPfade
    Dim pfadP As String = ""
    Dim checkRun As Boolean = False
    Public name As String = ""
    Dim slwrite As New SortedList

    ''' <summary>
    ''' With an empty log path, obj stays unset, so startCFW ends in its Catch.
    ''' </summary>
    Public Sub New(ByVal objI As argPfade, ByVal pfadProtokoll As String)
        If pfadProtokoll = "" Then

        Else
            obj = objI
            pfadP = pfadProtokoll
        End If
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until beenden is called.
    ''' </summary>
    Public Sub startCFW()
        Try
            Using fswChanged As New FileSystemWatcher
                fswChanged.Path = obj.pfad.trim
                fswChanged.Filter = obj.filter.trim
                fswChanged.IncludeSubdirectories = obj.uvz

                AddHandler fswChanged.Changed, AddressOf OnChangedCh
                AddHandler fswChanged.Created, AddressOf OnChangedCr
                AddHandler fswChanged.Deleted, AddressOf OnChangedDel
                AddHandler fswChanged.Renamed, AddressOf OnRenamed

                fswChanged.EnableRaisingEvents = True

                ' The watcher is only held locally; this loop keeps the method running while events
                ' are raised, and once beenden sets checkRun (or an error ends it) the watcher is disposed
                ' so no event follows.
                Do
                    Thread.Sleep(1)
                Loop Until checkRun = True
            End Using
        Catch err As Exception
            MsgBox("class_FileWatcher " & err.StackTrace)
        End Try
    End Sub

    Public Sub beenden()
        checkRun = True
    End Sub

    ''' <summary>
    ''' Watcher events arrive on thread-pool threads, not the UI thread.
    ''' </summary>
    Private Sub OnChangedCh(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Using fr As New class_write_protokoll(pfadP)
            Try
                Dim tmp As Date = Date.Now
                ' Minute and second joined without padding, e.g. 14:05:07 gives "57".
                Dim zeit = tmp.Minute & tmp.Second
                ' Skips a Changed event for the same path within the same zeit value, as one save
                ' often raises several Changed events. Events can arrive on several threads at once,
                ' so one at a time looks at slwrite.
                SyncLock slwrite
                    For Each strK As String In slwrite.Values
                        If strK = zeit & e.FullPath Then
                            Return
                        End If
                    Next

                    ' Only the latest entry is kept, so its key is always 0.
                    slwrite.Clear()
                    slwrite.Add(slwrite.Count, zeit & e.FullPath)
                End SyncLock
                fr.schreibeProtokoll("Changed: " & e.FullPath)
            Catch err As Exception

                MsgBox("created " & err.StackTrace)
            End Try
        End Using
    End Sub

    Private Sub OnChangedCr(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Using fr As New class_write_protokoll(pfadP)
            Try
                fr.schreibeProtokoll("Created: " & e.FullPath)
            Catch err As Exception
                MsgBox("created " & err.StackTrace)
            End Try
        End Using
    End Sub

    Private Sub OnChangedDel(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Using fr As New class_write_protokoll(pfadP)
            Try
                fr.schreibeProtokoll("Delete: " & e.FullPath)
            Catch err As Exception
                MsgBox("created " & err.StackTrace)
            End Try
        End Using

    End Sub

    Private Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Using fr As New class_write_protokoll(pfadP)
            Try
                fr.schreibeProtokoll("File: " & e.OldFullPath & " renamed to " & e.FullPath)
            Catch err As Exception
                MsgBox("deleted " & err.StackTrace)
            End Try
        End Using

    End Sub

End Class
