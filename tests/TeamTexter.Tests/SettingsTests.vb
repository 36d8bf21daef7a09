''' <summary>
''' Round-trips settings and mail server lists through files in the temp folder and checks two
''' string helpers. MySettings.save and load take a base name and use it with ".XML" appended, which
''' is why the tests delete that name, while CEMServers.save and load take the full path. A load
''' that finds no file, or one it cannot parse, keeps FirstTimeInit True and the defaults of a new
''' MySettings; loading a good file clears the flag.
''' </summary>
Public Class SettingsTests
    Private Shared Function TempName() As String
        ' The GUID in "N" form is 32 hex digits without dashes, so each call gives a new name;
        ' there is no extension, because each caller adds its own.
        Return Path.Combine(Path.GetTempPath(), "tt" & Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub SaveThenLoadGivesTheValuesBack()
        Dim name As String = TempName()
        Dim s As New MySettings
        s.EmailAccount = "club@example.org"
        s.POP3Port = 995
        s.POP3Secure = True
        s.SMTPUser = "smtpuser"
        s.SMTPPass = "smtppass"
        ' -1 is stored and read back unchanged; the options dialog writes -1 for a checked box.
        s.SMTPAcceptInvalidCerticicate = -1
        s.DatabaseInCleanupDays = 7
        s.DatabaseOutCleanupDays = 8
        s.DisplayFirstLast = True
        s.ClubName = "Lions"
        s.BackupDays = "14"
        s.save(name)

        Dim r As New MySettings
        r.load(name)
        Assert.False(r.FirstTimeInit)
        Assert.Equal("club@example.org", r.EmailAccount)
        Assert.Equal(995, r.POP3Port)
        Assert.True(r.POP3Secure)
        Assert.Equal("smtpuser", r.SMTPUser)
        Assert.Equal("smtppass", r.SMTPPass)
        Assert.Equal(-1, r.SMTPAcceptInvalidCerticicate)
        Assert.Equal(7, r.DatabaseInCleanupDays)
        Assert.Equal(8, r.DatabaseOutCleanupDays)
        Assert.True(r.DisplayFirstLast)
        Assert.Equal("Lions", r.ClubName)
        Assert.Equal("14", r.BackupDays)
        File.Delete(name & ".XML")
    End Sub

    <Fact>
    Public Sub MissingOrMalformedFileKeepsFirstTimeInitAndDefaults()
        Dim name As String = TempName()
        Dim r As New MySettings
        r.load(name)
        Assert.True(r.FirstTimeInit)
        Assert.Equal("pop.mail.com", r.POP3Server)

        ' Truncated XML written at the name that load reads must fail to parse and leave the
        ' defaults in place.
        File.WriteAllText(name & ".XML", "<Config><General EmailAccount=")
        r = New MySettings
        r.load(name)
        Assert.True(r.FirstTimeInit)
        Assert.Equal("MyEmail@mail.com", r.EmailAccount)
        File.Delete(name & ".XML")
    End Sub

    <Fact>
    Public Sub ServerListRoundTripKeepsTheType()
        Dim name As String = TempName() & ".xml"
        Dim a As New EM_SERVER_INFO With {.Name = "Alpha", .POP3Addr = "pop.alpha.test", .POP3Port = 995, .POP3Secure = True,
                                          .SMTPAddr = "smtp.alpha.test", .SMTPPort = 587, .SMTPSecure = True, .Authenticate = True, .Type = 2}
        Dim b As New EM_SERVER_INFO With {.Name = "Beta", .POP3Addr = "pop.beta.test", .POP3Port = 110, .SMTPAddr = "smtp.beta.test", .SMTPPort = 25, .Type = 1}
        CEMServers.save(name, New EM_SERVER_INFO() {a, b})

        Dim r As EM_SERVER_INFO() = CEMServers.load(name)
        Assert.Equal(2, r.Length)
        Assert.Equal("Alpha", r(0).Name)
        Assert.Equal("pop.alpha.test", r(0).POP3Addr)
        Assert.Equal(587, r(0).SMTPPort)
        Assert.True(r(0).SMTPSecure)
        Assert.Equal(2, r(0).Type)
        Assert.Equal("Beta", r(1).Name)
        Assert.Equal(1, r(1).Type)
        Assert.False(r(1).POP3Secure)
        File.Delete(name)
    End Sub

    <Fact>
    Public Sub StrTokDropsEmptyPiecesAndGivesNothingForNone()
        Dim s As String = "a,,b,"
        ' For "a,,b," the empty pieces between and after the commas are dropped; for ",," every
        ' piece is empty and the result is Nothing, not an empty array.
        Assert.Equal(New String() {"a", "b"}, DEFINES.StrTok(s, ","))
        s = ",,"
        Assert.Null(DEFINES.StrTok(s, ","))
    End Sub

    <Fact>
    Public Sub IsPhoneOnlyForTenDigitUser()
        ' Ten digits before the @ count as a phone; nine do not, and neither does a name made of
        ' letters.
        Assert.True(New EMAIL_ADDRESS("5551234567@txt.example.com").isPhone)
        Assert.False(New EMAIL_ADDRESS("555123456@txt.example.com").isPhone)
        Assert.False(New EMAIL_ADDRESS("jane@example.com").isPhone)
    End Sub
End Class
