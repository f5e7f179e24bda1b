Option Explicit On

''' <summary>
''' Wraps MessageBox with an empty caption.
''' </summary>
Public Class class_message_dialog
    Implements IDisposable

    Private ThisPropertyValue As Integer
    Private disposed As Boolean = False

    Public Function frage_ja_nein(ByVal anfrage As String) As Integer

        ' An empty question shows nothing and returns 0, which equals neither vbYes (6) nor vbNo
        ' (7).
        If anfrage = "" Then Return 0
        Dim ret As DialogResult

        ret = MessageBox.Show(anfrage, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' DialogResult.Yes is 6 and No is 7, the same values as vbYes and vbNo, so callers can
        ' compare with either.
        Return CType(ret, Integer)

    End Function

    Public Sub info(ByVal info)
        MessageBox.Show(info, "", MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub

    Public Sub achtung(info)
        MessageBox.Show(info, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Public Property ThisProperty() As Integer
        Get
            ' Make sure the object hasn't been disposed yet.
            CheckIfDisposed()
            Return ThisPropertyValue
        End Get
        Set(ByVal Value As Integer)
            ' Make sure the object hasn't been disposed yet.
            CheckIfDisposed()
            ThisPropertyValue = Value
        End Set
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' This method checks to see if the object has been disposed.
    ' If Yes, then throw an ObjectDisposedException. 
    Sub CheckIfDisposed()

        ' After Dispose, ThisProperty throws instead of returning its value.
        If Me.disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString, _
                "This object has been disposed.")
        End If

    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ' Since Dispose was call and not garbage collection for this
                ' object, it is valid to free both managed and unmanaged resources.

            End If
            MyBase.Finalize()
        End If
        disposed = True
    End Sub

End Class
