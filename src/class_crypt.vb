''' <summary>
''' Provides three string ciphers: a single-key XOR with a random key stored at the end of the
''' output, DES through streams with an optional ini file, and a repeating-key XOR in VernamCode.
''' crypt_decrypt and crypt_decrypt2 choose by the words "crypt" or "decrypt" and give an empty
''' string for any other word and for failures. Crypt and Decrypt are a matched pair, as are the two
''' branches of crypt_decrypt2. VernamCode run on its own output with the same password restores
''' ordinary text.
''' </summary>
Public Class class_crypt
    Implements IDisposable
    Public Function crypt_decrypt(ByVal check As String, ByVal Wort As String, ByVal check2 As Boolean)
        If check = "crypt" Then
            Return Crypt(Wort)
        ElseIf check = "decrypt" Then
            Return Decrypt(Wort)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Picks one random key from 0 to 255 and XORs every character with it, writing a backslash
    ''' after each; for "AB" with key 1 the result is "@\C\1", the key closing the string in
    ''' decimal.
    ''' </summary>
    Public Function Crypt(ByVal str As String) As String

        If str.Length = 0 Then Return ""

        Try

            Dim strTmp As String = String.Empty
            Dim letters() As Char = str.ToCharArray()
            Dim rand As New Random()
            Dim integer_code As Integer = rand.Next(0, 256)

            For Each letter As Char In letters
                Dim integer_value As Integer = Asc(letter)
                strTmp &= Chr(integer_value Xor integer_code) & "\"
            Next
            strTmp &= integer_code.ToString
            Return strTmp

        Catch
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Reverses Crypt: the number after the last backslash is the key, and the first character of
    ''' each backslash-separated piece is XORed back, so "@\C\1" gives "AB". Input without a
    ''' backslash, or that fails to parse, yields an empty string.
    ''' </summary>
    Public Function Decrypt(ByVal str As String) As String

        If str.IndexOf("\") = -1 Or str.Length = 0 Then Return ""

        Try

            Dim strTmp As String = String.Empty
            Dim integer_code As Integer = Integer.Parse(str.Substring(str.LastIndexOf("\") + 1))

            str = str.Substring(0, (str.LastIndexOf("\")))
            Dim letters() As String = str.Split("\")

            For Each letter_code As Char In letters
                Dim integer_value As Integer = Asc(letter_code)
                Dim letter As Char = Chr(integer_value Xor integer_code)
                strTmp &= letter.ToString()
            Next
            Return strTmp

        Catch
            Return ""
        End Try

    End Function

    Public Function crypt_decrypt2(ByVal check As String, ByVal Wort As String, ByVal check2 As Boolean)
        If check <> "crypt" And check <> "decrypt" Then Return ""

        Try
            Dim des As System.Security.Cryptography.DESCryptoServiceProvider = System.Security.Cryptography.DES.Create()
            Dim desencrypt As System.Security.Cryptography.ICryptoTransform
            des.Key = System.Text.Encoding.Default.GetBytes("Geheim06") ' Verschlüsselungsschlüssel
            des.IV = System.Text.Encoding.Default.GetBytes("Geheim06") ' Initialisierungsvektor (IV)
            desencrypt = des.CreateEncryptor()
            Dim mstream As New System.IO.MemoryStream()
            Dim cstream As New System.Security.Cryptography.CryptoStream(mstream, desencrypt, System.Security.Cryptography.CryptoStreamMode.Write)
            If check = "crypt" Then
                Dim cwstream As New System.IO.StreamWriter(cstream)
                cwstream.WriteLine(Wort)
                ' Closing the writer flushes the final padded DES block into the memory stream;
                ' reading the stream before this would miss that block.
                cwstream.Close()
                ' The cipher bytes become text through the system default code page, and the
                ' decrypt branch uses the same encoding to get them back.
                Dim c2 As String = System.Text.Encoding.Default.GetString(mstream.ToArray())
                If check2 Then
                    ' With check2 the cipher text is also saved as the first line of webcam_ge.ini
                    ' in the current directory, and the decrypt branch then reads its input from
                    ' there instead of Wort.
                    cwstream = New System.IO.StreamWriter("webcam_ge.ini")
                    cwstream.WriteLine(c2)
                    cwstream.Close()
                End If

                'verschlüsseln
                mstream = Nothing
                Return c2
            ElseIf check = "decrypt" Then
                'entschlüsseln
                If check2 Then
                    Dim frstream As New System.IO.StreamReader("webcam_ge.ini")
                    Wort = frstream.ReadLine()
                    frstream.Close()

                End If
                Dim cd As System.Security.Cryptography.ICryptoTransform = des.CreateDecryptor
                mstream = New System.IO.MemoryStream(System.Text.Encoding.Default.GetBytes(Wort))
                cstream = New System.Security.Cryptography.CryptoStream(mstream, cd, System.Security.Cryptography.CryptoStreamMode.Read)
                Dim crstream As New System.IO.StreamReader(cstream)
                ' Only the first line is read, which drops the line break that WriteLine added
                ' before encryption.
                Dim c2 As String = crstream.ReadLine()
                crstream.Close()
                mstream = Nothing

                Return c2
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function
    Public Function VernamCode(ByVal sOriginal As String, ByVal sPassword As String) As String

        'Der Vernam Code ist ein Algorithmus, der ebenso zur Verschlüsselung als auch zur 
        'Entschlüsselung eingesetzt werden kann.

        Dim iLetterAsc As Byte, iKeyLetterAsc As Byte, iTextPos As Long, iKeyPos As Long, sKey As String

        If sPassword = "" Or sOriginal = "" Then Return ""

        VernamCode = ""

        sKey = ""

        iKeyPos = 1

        ' Lengthens the password by repeating its own characters until it is as long as the text;
        ' password "ab" with a five-character text gives "ababa". A longer password stays as it is
        ' and only its start is used.
        For iTextPos = Len(sPassword) + 1 To Len(sOriginal)

            sPassword = sPassword & Mid(sPassword, iKeyPos, 1)

            iKeyPos = iKeyPos + 1

            If iKeyPos > Len(sPassword) Then iKeyPos = 1

        Next iTextPos

        iKeyPos = 1

        ' Shifts each key character down by 1, 2, ... 28 and then again from 1, so "ab" becomes
        ' two characters that both have code 96.
        For iTextPos = 1 To Len(sPassword)

            sKey = sKey & Chr(Asc(Mid(sPassword, iTextPos, 1)) - iKeyPos)

            iKeyPos = iKeyPos + 1

            If iKeyPos = 29 Then iKeyPos = 1

        Next iTextPos

        For iTextPos = 1 To Len(sOriginal)

            iLetterAsc = CByte(Asc(Mid$(sOriginal, iTextPos, 1)))

            iKeyLetterAsc = CByte(Asc(Mid$(sKey, iTextPos, 1)))

            ' A text character equal to its key character is copied unchanged instead of becoming
            ' code 0; every other character is XORed with the key character at the same position.
            If iLetterAsc = iKeyLetterAsc Then

                VernamCode = VernamCode & Chr(iLetterAsc)

            Else

                VernamCode = VernamCode & Chr(iLetterAsc Xor iKeyLetterAsc)

            End If

        Next

    End Function

#Region "Einige IDisposable Properties"
    Private disposed As Boolean = False
    Private ThisPropertyValue As Integer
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
