' CLASS1 through the DCIC32.DLL stand-in, each test on a card image of its own.
Public Class CardReadTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own random temp folder, so no two tests share a card file, and
    ''' Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly card As String = Path.Combine(folder, "card.bin")
    Private boxes As Integer

    ' Puts in the reader a blank card with the serial number and bHead at offset 32 and the given password.
    Private Sub InsertCard(ByVal serial As String, ByVal password() As Byte)
        ' The 1024-byte image starts as all FF; for "SN00042" the text "SN00042HEAD001" fills
        ' bytes 32 to 45, and the two password bytes fill 1022 and 1023.
        Dim image(1023) As Byte
        For i = 0 To 1023
            image(i) = &HFF
        Next
        Text.Encoding.ASCII.GetBytes(serial & "HEAD001").CopyTo(image, 32)
        password.CopyTo(image, 1022)
        File.WriteAllBytes(card, image)
    End Sub

    ' Card_Read as a caller makes it, with a timer that closes and counts the message boxes it shows.
    Private Function Read(ByRef lsh As String) As Boolean
        ' The 100 ms timer closes every open form and adds it to boxes, so a test can check that
        ' exactly one message box appeared.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                           boxes += 1
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            Return CLASS1.Card_Read(lsh)
        End Using
    End Function

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The card path is set before InitComm, and every test reads from this instance's
        ' card.bin.
        Environment.SetEnvironmentVariable("DCIC32_CARD", card)
        CLASS1.InitComm(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ReadsSerialNumberOfCardOnItsPassword()
        Dim lsh As String = ""
        Assert.True(CLASS1.InitComm(1) > 0)
        InsertCard("SN00042", {&HED, &H72})
        Assert.True(Read(lsh))
        Assert.Equal("SN00042", lsh)
        Assert.False(CLASS1.icDev_ChgPwd)
    End Sub

    <Fact>
    Public Sub RewritesCardStillOnFactoryPassword()
        Dim lsh As String = ""
        InsertCard("SN00043", {&HFF, &HFF})
        Assert.True(Read(lsh))
        Assert.Equal("SN00043", lsh)
        Assert.True(CLASS1.icDev_ChgPwd)
        ' The read must leave the same two password bytes that the first test's card already
        ' holds.
        Assert.Equal({CByte(&HED), CByte(&H72)}, File.ReadAllBytes(card).Skip(1022).ToArray())
    End Sub

    <Fact>
    Public Sub FactoryPasswordCardThatCannotBeRewrittenIsRefused()
        InsertCard("SN00046", {&HFF, &HFF})
        ' Because the file is read-only, rewriting the factory password fails.
        File.SetAttributes(card, FileAttributes.ReadOnly)
        Assert.False(Read(""))
        Assert.Equal(1, boxes)
    End Sub

    <Fact>
    Public Sub NoCardIsRefused()
        ' InsertCard is not called, so card.bin does not exist.
        Assert.False(Read(""))
        Assert.Equal(1, boxes)
    End Sub

    <Fact>
    Public Sub PortThatCannotBeOpenedIsRefused()
        InsertCard("SN00044", {&HED, &H72})
        ' This reopens the port with -1 after the constructor used 1.
        CLASS1.InitComm(-1)
        Assert.False(Read(""))
        Assert.Equal(1, boxes)
    End Sub

    <Fact>
    Public Sub CardOnAnotherPasswordIsRefusedAndLosesTwoTries()
        InsertCard("SN00045", {&H12, &H34})
        Assert.False(Read(""))
        Assert.Equal(1, boxes)
        ' Convert.ToString with base 2 gives binary digits, so this counts the set bits; &HFC
        ' gives "11111100", which is 6, while the untouched FF has 8.
        Assert.Equal(6, Convert.ToString(File.ReadAllBytes(card)(1021), 2).Count(Function(bit) bit = "1"c))
    End Sub
End Class
