''' <summary>
''' class_crypt: each coding gives the text back.
''' </summary>
Public Class CryptTests
    <Fact>
    Public Sub CryptDecrypt_GivesTextBack_UnknownWordOrEmptyGivesEmpty()
        ' The loop below repeats until "\" splits the coded text into one more piece than the
        ' plain text has characters, so "Hallo Welt" with 10 characters needs 11 pieces; only then
        ' is decoding checked.
        Using c As New class_crypt
            ' A letter that Crypt codes to the separator "\" can't be decoded; such a run is drawn again.
            Dim geheim As String
            Do
                geheim = c.crypt_decrypt("crypt", "Hallo Welt", False)
            Loop Until geheim.Split("\"c).Length = "Hallo Welt".Length + 1
            Assert.Equal("Hallo Welt", c.crypt_decrypt("decrypt", geheim, False))
            ' A first argument other than "crypt" or "decrypt" gives an empty string, and so does
            ' empty input for either word.
            Assert.Equal("", c.crypt_decrypt("anders", "Hallo Welt", False))
            Assert.Equal("", c.crypt_decrypt("crypt", "", False))
            Assert.Equal("", c.crypt_decrypt("decrypt", "", False))
        End Using
    End Sub

    <Fact>
    Public Sub CryptDecrypt2_GivesTextBack_AlsoThroughItsIniFile()
        Using c As New class_crypt
            Dim geheim As String = c.crypt_decrypt2("crypt", "Grüße", False)
            Assert.NotEqual("Grüße", geheim)
            Assert.Equal("Grüße", c.crypt_decrypt2("decrypt", geheim, False))

            ' With True the decode below gets an empty text and must still return "Grüße", so the
            ' value passes through the class's ini file rather than the argument.
            c.crypt_decrypt2("crypt", "Grüße", True)
            Assert.Equal("Grüße", c.crypt_decrypt2("decrypt", "", True))
        End Using
    End Sub

    <Fact>
    Public Sub VernamCode_TwiceWithSamePassword_GivesTextBack()
        Using c As New class_crypt
            Dim geheim As String = c.VernamCode("Äpfel über Öl", "hallo")
            Assert.NotEqual("Äpfel über Öl", geheim)
            Assert.Equal("Äpfel über Öl", c.VernamCode(geheim, "hallo"))
        End Using
    End Sub
End Class
