' Lets the user pick a folder for a TextBox, starting at the folder already in it, and asks for
' confirmation before accepting a system area.
Option Explicit On
Option Strict On

Imports System.IO

Public Class class_FolderDialog
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls


    Public Sub holePfad(tb As TextBox)
        Dim fd1 As New FolderBrowserDialog
        If Not tb.Text = "" Then
            fd1.SelectedPath = tb.Text
        End If
        ' If the dialog is cancelled, the TextBox is left unchanged.
        Dim Result As DialogResult = fd1.ShowDialog()
        If Result = DialogResult.OK Then
            Dim returnInfo = fd1.SelectedPath
            Try
                ' Matches the root "C:\" exactly or any path containing "C:\Windows", compared
                ' case-sensitively, so "c:\windows" or "D:\" pass without a question.
                If returnInfo = "C:\" Or returnInfo.IndexOf("C:\Windows") > -1 Then
                    Dim zahl As Integer = 0
                    Using msd As New class_message_dialog
                        ' frage_ja_nein returns the DialogResult as an Integer, which equals vbNo
                        ' (7) when the user answers No; in that case the TextBox keeps its old
                        ' text.
                        zahl = msd.frage_ja_nein("Achtung, Sie haben ein Bereich ausgewählt, wo sich Systemdateien befinden. Hier kann es zu häufigen Fehleranzeigen kommen, da dadurch möglicherweise mehrere Programme auf einzelne Dateien zugreifen." & vbNewLine & vbNewLine & "Wollen Sie trotzdem diesen Bereich überwachen?")
                    End Using
                    If zahl = vbNo Then
                        Return
                    End If
                End If
                tb.Text = returnInfo
            Catch Ex As Exception
                MessageBox.Show("An error occurred while attempting to load the file. The error is:" & _
                    Environment.NewLine & Ex.ToString & Environment.NewLine)
            End Try
        End If
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Nothing is released here; the flag only records that Dispose ran.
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
