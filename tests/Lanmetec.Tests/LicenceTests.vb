Imports Xunit

' The licence check (088 BribeNo) stays in force: these tests see it refuse.
Public Class LicenceTests

    <Fact>
    Public Sub CheckSerialKeyInfo_WithoutLicenceFile_Refuses()
        Dim check As New BribeNo.CheckSecurity("SqlServer", "Server=127.0.0.1;")
        ' Assert.Throws passes only if the absent licence file surfaces as FileNotFoundException;
        ' a False return or any other exception type fails the test.
        Assert.Throws(Of IO.FileNotFoundException)(Function() check.Check_Serial_Key_Info())
    End Sub

    <Fact>
    Public Sub DecodeKey_WithKeyThatDoesNotFit_RefusesAndSaysWhy()
        Dim decoder As New BribeNo.DecodeSerialKey("SqlServer", "Server=127.0.0.1;")
        Assert.False(decoder.DecodeKey("1A2B", "2C3D", "4E5F", "6A7B", "8C9D", "0E1F", "55274-640-1234567-23456", ""))
        ' StrError is read through the type, not the instance, so it holds the message left by the
        ' DecodeKey call just above and must be read after it.
        Assert.Equal("The key you have entered is not valid. Please enter a valid key.", BribeNo.DecodeSerialKey.StrError)
    End Sub

End Class
