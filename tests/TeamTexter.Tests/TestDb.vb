''' <summary>
''' A copy of the shipped empty database in a folder of its own.
''' </summary>
Public Module TestDb
    Public Function CopyOfEmptyDatabase() As String
        ' Each call makes its own folder under the temp path, so no two databases share a file.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ttdb" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "TeamTexter.mdb")
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TeamTexterV.dll"), file)
        Return file
    End Function

    Public Function OpenCopy() As AccessDBClass
        Dim db As New AccessDBClass
        ' SetDataBaseName must return 0 on the copy before the object is handed out.
        Assert.Equal(0, db.SetDataBaseName(CopyOfEmptyDatabase()))
        Return db
    End Function

    Public Function NewMember(first As String, last As String) As USER_INFO
        ' Only the two name parts are set; every other field keeps its default.
        Dim u As New USER_INFO
        u.Name.FirstName = first
        u.Name.LastName = last
        Return u
    End Function
End Module
