Imports System.Security.Cryptography
Imports System.Text

Public Class class_save_read
    Implements IDisposable
    ''' <summary>
    ''' Fixed key passed to every VernamCode call in this class, so files written by the crypt
    ''' writers are read back with the same key.
    ''' </summary>
    Dim vorgabe_password As String = "hallo"


    ''' <summary>
    ''' Writes the VernamCode form of inpuText to a file named nameIni in the executable's folder,
    ''' replacing any existing file; returns False and shows the stack trace if encoding or writing
    ''' throws.
    ''' </summary>
    Public Function schreibeIniKomplett(ByVal nameIni As String, ByVal inpuText As String) As Boolean
        ' The name is joined to the program directory, so nameIni is meant as a bare file name and
        ' not a full path.
        Dim neuPfad As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath()) + "\" + nameIni
        Try
            Dim Textinhalt As String = ""
            Using class_crypt As New class_crypt
                Textinhalt = class_crypt.VernamCode(inpuText, vorgabe_password)
            End Using
            Using fss As System.IO.FileStream = System.IO.File.Create(neuPfad)
                AddText(fss, Textinhalt)
            End Using
        Catch ex As Exception
            MsgBox("Fehler schreibe schreibeIniKomplett " & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes inpuText unchanged to the path given by nameIni; exceptions are not caught here.
    ''' </summary>
    Public Sub schreibeIniK(ByVal nameIni As String, ByVal inpuText As String)
        Using fss As System.IO.FileStream = System.IO.File.Create(nameIni)
            AddText(fss, inpuText)
        End Using
    End Sub
    ''' <summary>
    ''' Same as schreibeIniKomplett but for a caller-supplied path, and it lets exceptions propagate
    ''' instead of returning a flag.
    ''' </summary>
    Public Sub schreibeIniK_Crypt(ByVal nameIni As String, ByVal inpuText As String)
        Dim Textinhalt As String = ""
        Using class_crypt As New class_crypt
            Textinhalt = class_crypt.VernamCode(inpuText, vorgabe_password)
        End Using
        Using fss As System.IO.FileStream = System.IO.File.Create(nameIni)
            AddText(fss, Textinhalt)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the UTF-8 bytes of value and then disposes the stream, so a caller cannot write
    ''' further to fs after this call.
    ''' </summary>
    Private Shared Sub AddText(ByVal fs As System.IO.FileStream, ByVal value As String)
        'In Bytes umwandeln und in fs schreiben
        Dim Text As Byte() = New System.Text.UTF8Encoding(True).GetBytes(value)
        fs.Write(Text, 0, Text.Length)
        fs.Dispose()

    End Sub
    ' #####################################################################################
    Public Function leseIniKomplett(ByVal nameIni As String) As String
        Dim Text As String = ""
        Try
            ' Resolved the same way as in schreibeIniKomplett, so the two methods read and write
            ' the same file.
            Dim neuPfad As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath()) + "\" + nameIni
            Dim fFilInfo As New System.IO.FileInfo(neuPfad)
            ' A missing file yields an empty string, as does any exception, because the Catch
            ' below is empty and Text stays "".
            If Not fFilInfo.Exists Then
                Return ""
            End If
            Using fs As New System.IO.FileStream(neuPfad, System.IO.FileMode.Open)
                Using r As New System.IO.StreamReader(fs)
                    Dim h As String = r.ReadToEnd
                    Using class_crypt As New class_crypt
                        Text = class_crypt.VernamCode(h, vorgabe_password)
                    End Using
                End Using
            End Using
        Catch EE As Exception
        End Try
        Return Text
    End Function
    ''' <summary>
    ''' Reads the whole file at nameIni and passes it through VernamCode with the same key the crypt
    ''' writers use; a missing file or any error returns "".
    ''' </summary>
    Public Function leseIniK_Crypt(ByVal nameIni As String) As String
        Dim Text As String = ""
        Try
            Dim fFilInfo As New System.IO.FileInfo(nameIni)
            If Not fFilInfo.Exists Then
                Return ""
            End If
            Using fs As New System.IO.FileStream(nameIni, System.IO.FileMode.Open)
                Using r As New System.IO.StreamReader(fs)
                    Dim h As String = r.ReadToEnd

                    Using class_crypt As New class_crypt
                        Text = class_crypt.VernamCode(h, vorgabe_password)
                    End Using
                End Using
            End Using
        Catch EE As Exception
        End Try
        Return Text
    End Function

    ''' <summary>
    ''' Reads a plain file; OpenOrCreate means a missing file is created empty and "" is returned.
    ''' </summary>
    Public Function leseIniK(ByVal nameIni As String)
        Dim Text As String = ""
        Using fs As New System.IO.FileStream(nameIni, System.IO.FileMode.OpenOrCreate)
            Using r As New System.IO.StreamReader(fs)
                Text = r.ReadToEnd
            End Using
        End Using
        Return Text
    End Function
    ''' <summary>
    ''' Compares the decoded stored password with a plain-text input.
    ''' </summary>
    Public Function checkPerPASS(ByVal inputPfad, ByVal inputPassKlartext) As Boolean
        Dim gespassword As String = leseIniK_Crypt(inputPfad)
        If gespassword = "" Then
            Return False
        End If
        ' Only the stored value is trimmed, so surrounding spaces in inputPassKlartext make the
        ' check fail.
        If gespassword.Trim = inputPassKlartext Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Checks a digest: the caller sends the MD5 of timestamp followed by password, and the same
    ''' digest is built here from the stored password.
    ''' </summary>
    Public Function checkPerAPOP(ByVal zeitStempel, ByVal inputPfad, ByVal inputPassMD5) As Boolean
        Dim gespassword As String = leseIniK_Crypt(inputPfad)
        If gespassword = "" Then
            Return False
        End If
        ' Example: timestamp "123" and stored "abc" give the hashed text "123abc".
        Dim pwdMD5text As String = zeitStempel & gespassword
        ' StringToHash returns uppercase hex, so it is lowercased and then compared exactly;
        ' inputPassMD5 must therefore be lowercase hex to match.
        If StringToHash(pwdMD5text).ToLower = inputPassMD5 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function StringToHash(ByVal sSourcedata) As String

        ' ASCII encoding turns each non-ASCII character into "?", so such passwords hash as if
        ' they contained question marks.
        Dim arrSourceData() As Byte = System.Text.Encoding.ASCII.GetBytes(sSourcedata)
        Dim arrHashedData() As Byte = (New MD5CryptoServiceProvider).ComputeHash(arrSourceData)
        Return ByteArrayToString(arrHashedData)
    End Function

    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, so a 16-byte MD5 result gives a 32-character
    ''' string, e.g. 0x0A becomes "0A".
    ''' </summary>
    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Dim sbOutput As New System.Text.StringBuilder(arrInput.Length)
        For i As Integer = 0 To arrInput.Length - 1
            sbOutput.Append(arrInput(i).ToString("X2"))
        Next
        Return sbOutput.ToString()
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Only records that Dispose ran; the class holds no resources to release.
    ''' </summary>
    Private disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose()-Objekt richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht.  Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
