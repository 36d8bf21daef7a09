''' <summary>
''' Checks that USER_NAME_INFO.SetName splits a four-part name, a "Last, First" name and a single
''' word, and that a name parsed back from FullName in first-last (True) or last-first (False) order
''' gives the same parts. A single word becomes the last name alone, and "Cher" comes back unchanged
''' in last-first form. AssertParts compares all four parts at once, with empty strings where a part
''' is absent. DATA_MSG.Copy is checked by reflection over every field GetFields returns, so a field
''' added to DATA_MSG is compared without changing the test.
''' </summary>
Public Class DataTypesTests
    Private Shared Sub AssertParts(n As USER_NAME_INFO, first As String, middle As String, last As String, sufix As String)
        Assert.Equal(first, n.FirstName)
        Assert.Equal(middle, n.MiddleName)
        Assert.Equal(last, n.LastName)
        Assert.Equal(sufix, n.Sufix)
    End Sub

    <Fact>
    Public Sub SetNameSplitsEachFormAndFullNameRoundTrips()
        Dim n As New USER_NAME_INFO
        n.SetName("John Paul Smith III")
        AssertParts(n, "John", "Paul", "Smith", "III")
        Assert.Equal("John Paul Smith III", n.FullName(True))
        Assert.Equal("Smith, John Paul III", n.FullName(False))
        For Each order As Boolean In New Boolean() {True, False}
            Dim again As New USER_NAME_INFO
            again.SetName(n.FullName(order))
            AssertParts(again, "John", "Paul", "Smith", "III")
        Next

        n.SetName("Doe, Jane")
        AssertParts(n, "Jane", "", "Doe", "")
        n.SetName(n.FullName(True))
        AssertParts(n, "Jane", "", "Doe", "")

        n.SetName("Cher")
        AssertParts(n, "", "", "Cher", "")
        Assert.Equal("Cher", n.FullName(False))
    End Sub

    <Fact>
    Public Sub DataMsgCopyCarriesEveryField()
        Dim src As New DATA_MSG With {.Src_ID = 1, .Dest_ID = 2, .Msg_Type = 3, .Msg_Var = 4, .OrigUser = New EMAIL_ADDRESS("a@b.test"),
                                      .OrigUserID = "id", .Str1 = "s1", .Str2 = "s2", .Str3 = "s3", .Parm1 = 5, .DataObj = "obj"}
        Dim dst As New DATA_MSG
        DATA_MSG.Copy(src, dst)
        For Each f As Reflection.FieldInfo In GetType(DATA_MSG).GetFields()
            Assert.Equal(f.GetValue(src), f.GetValue(dst))
        Next
    End Sub
End Class
