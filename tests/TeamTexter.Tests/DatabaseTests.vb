Imports System.Drawing

''' <summary>
''' The tests that call TestDb.OpenCopy assume the database starts with no members, groups, options
''' or messages, as the exact counts and the Nothing results below require.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub OpeningAMissingFileFails()
        Dim db As New AccessDBClass
        ' A path inside a folder that does not exist makes SetDataBaseName return -1, put its own
        ' name in the error text and leave DB_OK false.
        Assert.Equal(-1, db.SetDataBaseName(Path.Combine(Path.GetTempPath(), "no-such-dir", "TeamTexter.mdb")))
        Assert.Contains("SetDataBaseName", db.GetErrorMsg())
        Assert.False(db.DB_OK)
    End Sub

    <Fact>
    Public Sub WindowsSeparatorsInTheNameAreMapped()
        Dim file As String = TestDb.CopyOfEmptyDatabase()
        Dim db As New AccessDBClass
        ' The name has a backslash between folder and file; 0 means the file was still found once
        ' the connection mapped that separator to the platform's own.
        Assert.Equal(0, db.SetDataBaseName(Path.GetDirectoryName(file) & "\" & Path.GetFileName(file)))
        ' A second object, on another thread, does not own the lock, and still lets go of its connection.
        Dim err As Exception = Nothing
        ' An exception on another thread would not fail this test by itself, so it is carried back
        ' in err and checked after Join.
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              TestDb.OpenCopy().DBrelease()
                                          Catch ex As Exception
                                              err = ex
                                          End Try
                                      End Sub)
        t.Start()
        t.Join()
        Assert.Null(err)
    End Sub

    <Fact>
    Public Sub MembersAreAddedFoundChangedAndDeleted()
        Dim db As AccessDBClass = TestDb.OpenCopy()
        Dim jane As USER_INFO = TestDb.NewMember("Jane", "Doe")
        jane.Email_Address = "jane@example.org"
        jane.CellPhoneNumber = "5551234567"
        jane.Text_Send = True
        jane.PhotoImage = New Bitmap(4, 3)
        Assert.Equal(1, db.AddUser(jane))
        Assert.Equal(1, db.AddUser(TestDb.NewMember("John", "Smith")))
        ' A member with an empty last name is found by ", Cher", the last-first form with nothing
        ' before the comma, and is deleted again so the later counts see only Jane and John.
        db.AddUser(TestDb.NewMember("Cher", ""))
        Assert.Equal("Cher", db.GetUser(", Cher").Name.FirstName)
        db.DelUser(", Cher")

        ' The lookup ignores case and takes first-last order here, and last-first order further
        ' down ("Doe, Jane").
        Dim found As USER_INFO = db.GetUser("jane doe")
        Assert.NotNull(found)
        Assert.Equal("Doe", found.Name.LastName)
        Assert.True(found.Text_Send)
        ' The 4 by 3 photo is stored and comes back as a Bitmap of the same width.
        Assert.IsType(Of Bitmap)(found.PhotoImage)
        Assert.Equal(4, found.PhotoImage.Width)

        Dim all As USER_INFO() = db.GetAllUsers()
        Assert.Equal(New String() {"Doe", "Smith"}, Array.ConvertAll(all, Function(u) u.Name.LastName))
        ' LookupUser takes LIKE patterns: "J%" for the first name and "D%" for the last match Jane
        ' only, since John Smith fails the last-name pattern.
        Assert.Single(db.LookupUser("J%", Nothing, "D%", Nothing))
        ' The address is matched without regard to case ("JANE" against "jane").
        Assert.Equal(found.InxID, db.FindUserFromEmailAddress("JANE@example.org").InxID)
        ' An address made of the stored cell number and a carrier domain that was never stored
        ' still finds the member by the number.
        Assert.Equal(found.InxID, db.FindUserFromCellPhone("5551234567@txt.example.com").InxID)
        Assert.Equal("Jane", db.GetUserFromIndex(found.InxID).Name.FirstName)

        found.City = "Springfield"
        Assert.Equal(1, db.ModUser(found))
        Assert.Equal("Springfield", db.GetUser("Doe, Jane").City)

        Assert.Equal(1, db.DelUser("Jane Doe"))
        Assert.Null(db.GetUser("Jane Doe"))
        ' Deleting a member that is no longer there gives -1, not 0.
        Assert.Equal(-1, db.DelUser("Jane Doe"))
    End Sub

    <Fact>
    Public Sub GroupsAndMembershipAreStored()
        Dim db As AccessDBClass = TestDb.OpenCopy()
        Assert.Equal(1, db.AddGroup(3, "Seniors", "over 50", Nothing))
        Assert.Equal(1, db.AddGroup(1, "Juniors", "under 18", Nothing))
        ' Group names are stored upper-case and looked up in any case.
        Assert.Equal("SENIORS", db.GetGroup("seniors").Name)
        ' Groups come back in index order, 1 then 3, although group 3 was added first.
        Assert.Equal(New Integer() {1, 3}, Array.ConvertAll(db.GetAllGroups(), Function(g) g.Index))
        ' Part of a name, "sen", is enough for LookupGroup.
        Assert.Equal(3, db.LookupGroup("sen").Index)

        Dim g3 As GROUP_INFO = db.GetGroup("Seniors")
        g3.Description = "changed"
        Assert.Equal(1, db.ModGroup(g3))
        Assert.Equal("changed", db.GetGroup("SENIORS").Description)

        Dim jane As USER_INFO = TestDb.NewMember("Jane", "Doe")
        ' Groups is indexed by group index, so setting slot 3 to 1 makes Jane a member of Seniors;
        ' AddUser gives jane her InxID, which the membership list returns.
        jane.Groups(3) = 1
        db.AddUser(jane)
        db.AddUser(TestDb.NewMember("John", "Smith"))
        Dim inGroup As ArrayList = db.GetAllUsersInGroup(New String() {"seniors"})
        Assert.Equal(1, inGroup.Count)
        Assert.Equal(jane.InxID, inGroup(0))

        ' keep has 51 slots (0 to 50); slots 0 to 49 are 1 and slot 3 is cleared, so group 3 alone
        ' is taken from every member, and the call is expected to return 0.
        Dim keep(50) As Byte
        For i As Integer = 0 To 49
            keep(i) = 1
        Next
        keep(3) = 0
        Assert.Equal(0, db.RemoveGroupFromUsers(keep))
        Assert.Equal(0, db.GetAllUsersInGroup(New String() {"Seniors"}).Count)
        Assert.Equal(0, db.GetUser("Jane Doe").Groups(3))

        Assert.Equal(1, db.DelGroup("seniors"))
        Assert.Null(db.GetGroup("Seniors"))
    End Sub

    <Fact>
    Public Sub OptionsAreStored()
        Dim db As AccessDBClass = TestDb.OpenCopy()
        ' An option is keyed by category and type; GetOption below finds it with the type in
        ' another case ("carrier").
        Dim op As New OPTION_INFO With {.Category = "TextServices", .Type = "Carrier", .Parm1 = "txt.example.com", .Description = "A carrier"}
        Assert.Equal(1, db.AddOption(op))
        Assert.Single(db.GetAllOptions("TextServices"))
        Assert.Equal("txt.example.com", db.GetOption("TextServices", "carrier").Parm1)
        op.Parm1 = "sms.example.com"
        Assert.Equal(1, db.ModOption("TextServices", "Carrier", op))
        ' FindOption looks the option up by its Parm1 value, here in another case.
        Assert.Equal("sms.example.com", db.FindOption("TextServices", "SMS.example.com").Parm1)
        Assert.Equal(1, db.DelOption("TextServices", "Carrier"))
        ' With no rows left, GetAllOptions gives Nothing rather than an empty array, as
        ' GetNewMailMessages and GetAllMailMessages do below.
        Assert.Null(db.GetAllOptions("TextServices"))
    End Sub

    <Fact>
    Public Sub MailMessagesAreQueuedUpdatedAndCleanedUp()
        Dim db As AccessDBClass = TestDb.OpenCopy()
        Dim m As New MAILMESSAGE_DB With {.Stat = EMAIL_STATUS.SENDMSG, .Dir = EMAIL_DIRECTION.SENDING, .ToAddr = "jane@example.org",
                                          .RawEmail = "Subject: hi" & vbCrLf & vbCrLf & "hello" & vbCrLf & "." & vbCrLf}
        ' AddNewMailMessage gives m its IndexID, which the later update, read and delete rely on;
        ' the raw text, line breaks and final dot included, must come back unchanged.
        Assert.Equal(1, db.AddNewMailMessage(m))
        Dim queued As MAILMESSAGE_DB() = db.GetNewMailMessages()
        Assert.Single(queued)
        Assert.Equal(m.RawEmail, queued(0).RawEmail)

        m.Stat = EMAIL_STATUS.SENT
        m.RetryCnt = 2
        Assert.Equal(1, db.UpdateMailMessage(m))
        ' Once its status is SENT the message is no longer returned as new.
        Assert.Null(db.GetNewMailMessages())
        Assert.Equal(2, db.GetMailMessage(m.IndexID).RetryCnt)

        ' This message is dated by its IndexID, the tick count of ten days ago padded to 19
        ' digits; DelAlertMessageFromDate(5) must remove it alone and keep m, queued just now.
        Dim old As New MAILMESSAGE_DB With {.IndexID = Now.AddDays(-10).Ticks.ToString("D19"), .Dir = EMAIL_DIRECTION.Receive}
        db.AddNewMailMessage(old)
        Assert.Equal(1, db.DelAlertMessageFromDate(5))
        Assert.Null(db.GetMailMessage(old.IndexID))
        Assert.NotNull(db.GetMailMessage(m.IndexID))

        Assert.Equal(1, db.DelMailMessage(m.IndexID))
        Assert.Null(db.GetAllMailMessages())
    End Sub
End Class
