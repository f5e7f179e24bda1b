Imports System.Security.Cryptography

''' <summary>
''' class_save_read: the text files read back what was written, and the password checks.
''' </summary>
Public Class SaveReadTests
    Implements IDisposable

    ''' <summary>
    ''' Fresh folder per test, deleted with its contents in Dispose.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(tmp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(tmp, True)
    End Sub

    <Fact>
    Public Sub WrittenText_ReadsBack()
        Dim datei = Path.Combine(tmp, "text.ini")
        Using rd As New class_save_read
            ' schreibeIniK and leseIniK take a full path, while schreibeIniKomplett and
            ' leseIniKomplett below take only a file name.
            rd.schreibeIniK(datei, "Zeile eins")
            Assert.Equal("Zeile eins", rd.leseIniK(datei))

            rd.schreibeIniK_Crypt(datei, "geheime Zeile")
            ' The coded write must not leave the plain text in the file, yet leseIniK_Crypt
            ' restores it; a missing file reads as "".
            Assert.DoesNotContain("geheime Zeile", File.ReadAllText(datei))
            Assert.Equal("geheime Zeile", rd.leseIniK_Crypt(datei))
            Assert.Equal("", rd.leseIniK_Crypt(Path.Combine(tmp, "fehlt.ini")))

            rd.schreibeIniKomplett("SaveReadTests.ini", "a|b" & vbNewLine & "c|d")
            Assert.Equal("a|b" & vbNewLine & "c|d", rd.leseIniKomplett("SaveReadTests.ini"))
        End Using
    End Sub

    <Fact>
    Public Sub PasswordChecks_TrueOnlyForStoredPassword()
        Dim datei = Path.Combine(tmp, "pass.ini")
        Using rd As New class_save_read
            rd.schreibeIniK_Crypt(datei, "Kennwort")
            Assert.True(rd.checkPerPASS(datei, "Kennwort"))
            Assert.False(rd.checkPerPASS(datei, "anderes"))
            ' A missing file is False even with an empty password.
            Assert.False(rd.checkPerPASS(Path.Combine(tmp, "fehlt.ini"), ""))

            ' The expected answer is the lowercase hex MD5 of the ASCII text challenge "1234"
            ' followed by the stored password; another challenge or a missing file must fail.
            Dim antwort = BitConverter.ToString(MD5.Create().ComputeHash(Text.Encoding.ASCII.GetBytes("1234Kennwort"))).Replace("-", "").ToLower()
            Assert.True(rd.checkPerAPOP("1234", datei, antwort))
            Assert.False(rd.checkPerAPOP("1235", datei, antwort))
            Assert.False(rd.checkPerAPOP("1234", Path.Combine(tmp, "fehlt.ini"), antwort))
        End Using
    End Sub
End Class
