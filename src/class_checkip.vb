Imports System.Threading.Thread
Imports System.Net.WebClient

''' <summary>
''' Looks up how many trial days remain for this machine from a web service and ends the program
''' when that count is negative.
''' </summary>
Public Class class_checkip
    Implements IDisposable
    ''' <summary>
    ''' Created with each instance and released inside checkip after one completed lookup.
    ''' </summary>
    Public myWebClient As New System.Net.WebClient
    Dim meineip As String
    ''' <summary>
    ''' Second |-separated field of the server reply, kept as text; it is compared and subtracted as
    ''' a number.
    ''' </summary>
    Public tageBisher As String
    Public Function checkip() As String
        Dim p As String = ""
        Try
            Dim meineip() As String
            Dim homo As Object
            Dim st, i As Integer
            Dim mac As String
            Using phy As New class_physical_addres(2)
                mac = phy.getAddress
            End Using
            homo = myWebClient.DownloadData("http://www.vendor.example/FileWatcher/php/incom_user.php?mac=" & mac)

            ' Each byte becomes one character through Chr, so a reply of N bytes gives a string of
            ' N characters.
            st = homo.length - 1
            For i = 0 To st
                p += Chr(homo(i))
            Next
            ' For a reply "x|5" the meineip field gets "x" and tageBisher gets "5"; a reply
            ' without "|" makes index 1 throw and lands in the Catch.
            meineip = p.Split("|")
            Me.meineip = meineip(0)
            tageBisher = meineip(1)

            ' The text is converted to a number here; with "-2" the dialog reports 33 - (-2) = 35
            ' days, and End then stops the whole application.
            If tageBisher < 0 Then
                Form1.checkIP.Enabled = False
                Using Message_dialog As New class_message_dialog
                    Message_dialog.achtung("Sie haben das Programm jetzt " + (33 - tageBisher).ToString + " Tage getestet. 33 Tage ist der Testzeitraum. Bitte zahlen Sie an pay@shop.example die Freischaltungsgebühr von 30 Euro unter Angabe Ihrer Emailadresse. Dann werden Sie als regulärer Nutzer eingetragen und können das Programm ohne Zeitbeschränkung nutzen." + vbNewLine + vbNewLine + "You have used the program over 33 days. You pay to pay@shop.example 30 Euro, plaese. Then you can use the program without any restriction. Thank you")

                End Using
                End
            End If
            myWebClient.Dispose()
            myWebClient = Nothing

        Catch ex As Exception
            ' Any failure returns whatever tageBisher already holds, which is Nothing if no lookup
            ' has completed.
            Return tageBisher
        End Try
        Return tageBisher
    End Function
#Region "Einige IDisposable Properties"
    Private disposed As Boolean = False

    Private ThisPropertyValue As Integer

    Public Sub New(ByVal SomeValue As Integer)
        ThisPropertyValue = SomeValue
    End Sub

    Public Property ThisProperty() As Integer
        Get
            CheckIfDisposed()
            Return ThisPropertyValue
        End Get
        Set(ByVal value As Integer)
            CheckIfDisposed()
            ThisPropertyValue = value
        End Set
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub CheckIfDisposed()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "This object has been disposed.")
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ' Dispose other objects that implement IDisposable.
            End If
            MyBase.Finalize()
        End If
        disposed = True
    End Sub
#End Region
End Class
