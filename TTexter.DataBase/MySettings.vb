''' <summary>
''' Keeps the application's settings in memory, with defaults set by the constructor, and stores
''' them in an XML file named by a base name plus ".XML". save writes a Config root with one element
''' per section (General, POP3, SMTP, Database, TeamInfo, Backup) and writes each field as an
''' attribute. load finds those sections and attributes by name, so anything missing from the file
''' leaves the current value in place. Construct first, then call load; it overwrites the defaults,
''' clears FirstTimeInit once a file parses, and records the base name in FName. load swallows every
''' exception, so a file that cannot be opened or parsed leaves the defaults unchanged.
''' </summary>
<Serializable()> _
Public Class MySettings
    Inherits SYSTEM_OPTIONS
    ''' <summary>
    ''' NonSerialized, so binary serialization skips it. load sets it to the base name it was given,
    ''' whether or not reading succeeded; save never changes it.
    ''' </summary>
    <NonSerialized()> _
    Public FName As String

    Public Sub New()

        ' load resets this to False only after the file opens and parses, so a value of True after
        ' load means no readable file was found.
        FirstTimeInit = True
        ImageDir = "..\Images"
        UseZenraNixWebService = 0
        EmailAccount = "MyEmail@mail.com"
        EmailName = "TeamTexter"

        POP3Username = ""
        POP3Password = ""
        POP3Server = "pop.mail.com"
        ' 110 and 25 are the standard POP3 and SMTP ports without TLS.
        POP3Port = 110
        POP3Secure = False

        SMTPUser = ""
        SMTPPass = ""
        SMTPServer = "smtp.mail.com"
        SMTPPort = 25
        SMTPSecure = False
        SMTPTimeout = 30000
        SMTPAcceptInvalidCerticicate = 0
        DatabaseName = "TeamTexter.mdb"
        DatabaseUsername = ""
        DatabasePassword = ""
        DatabaseDir = ""

        DatabaseLog = True
        DatabaseInCleanupDays = 90
        DatabaseOutCleanupDays = 90

        ' RemoveMailMsg is not written by save or read by load, so a new object always starts with
        ' -1 here.
        RemoveMailMsg = -1

        DispStatusStrip = True
        DispToolStrip = True
        MemberName = "Name"
        GroupName = "Groups"
        MailCheckTimer = 60

        TeamName = ""
        ClubName = "TeamTexter Club"
        ClubAddress1 = ""
        ClubAddress2 = ""
        ClubCity = ""
        ClubState = ""
        ClubZip = ""
        ClubDivision = ""
        ClubWeb = ""
        ClubLogoFile = ""


        BackupReminder = False
        ' BackupDays is a String field, so the Integer 30 is converted implicitly and stored as
        ' "30"; load later assigns the attribute text to it unchanged.
        BackupDays = 30
        ' Set to the construction time, so BackupDate stays at that moment unless a file with a
        ' Backup section is loaded.
        BackupDate = Now()

    End Sub

    ''' <summary>
    ''' Creates or overwrites name + ".XML"; name is a base path without extension, which is the
    ''' same form load expects. Passing Nothing as the encoding makes XmlTextWriter write UTF-8 and
    ''' leave the encoding out of the declaration.
    ''' </summary>
    Public Sub save(ByVal name As String)
        Dim writer As New Xml.XmlTextWriter(name + ".XML", Nothing)

        ' you can set the level of formatting, indentation
        writer.Formatting = Xml.Formatting.Indented

        ' True adds standalone="yes" to the XML declaration.
        writer.WriteStartDocument(True)
        writer.WriteComment("Alert Service Configuration File")
        ' Config is the root element. load selects each section by an absolute /Config/... path,
        ' so renaming the root or any section element breaks reading.
        writer.WriteStartElement("Config")

        'write general info
        writer.WriteStartElement("General")
        writer.WriteAttributeString("EmailAccount", EmailAccount)
        writer.WriteAttributeString("EmailName", EmailName)
        writer.WriteAttributeString("ImageDir", ImageDir)
        writer.WriteAttributeString("UseZenraNixWebService", UseZenraNixWebService.ToString())
        ' Boolean and Integer values are passed straight to WriteAttributeString, and Visual
        ' Basic's implicit conversion turns them into text such as "True" or "60". CBool and CInt
        ' in load parse that text back.
        writer.WriteAttributeString("DispStatusStrip", Me.DispStatusStrip)
        writer.WriteAttributeString("DispToolStrip", Me.DispToolStrip)
        writer.WriteAttributeString("RunAtStartup", Me.RunAtStartup)
        writer.WriteAttributeString("IconInTaskBar", Me.IconInTaskBar)
        writer.WriteAttributeString("MimAtStartup", Me.MimAtStartup)
        writer.WriteAttributeString("Sound", Me.Sound)
        writer.WriteAttributeString("Authenticate", Me.Authenticate)
        writer.WriteAttributeString("MailCheckTimer", Me.MailCheckTimer)
        writer.WriteAttributeString("DisplayFirstLast", Me.DisplayFirstLast)
        writer.WriteAttributeString("MemberName", MemberName)
        writer.WriteAttributeString("GroupName", GroupName)
        writer.WriteEndElement()

        'write the post office information
        writer.WriteStartElement("POP3")
        writer.WriteAttributeString("POP3Username", POP3Username)
        writer.WriteAttributeString("POP3Password", POP3Password)
        writer.WriteAttributeString("POP3Server", POP3Server)
        writer.WriteAttributeString("POP3Port", POP3Port.ToString())
        writer.WriteAttributeString("POP3Secure", POP3Secure)
        writer.WriteEndElement()

        'write the SMTP Server information
        writer.WriteStartElement("SMTP")
        ' Attribute names here differ from some field names: SMTPUsername is stored for SMTPUser,
        ' SMTPPassword for SMTPPass, and SMTPAcceptCerticicate for SMTPAcceptInvalidCerticicate.
        ' load looks them up by these exact strings.
        writer.WriteAttributeString("SMTPTimeout", SMTPTimeout)
        writer.WriteAttributeString("SMTPUsername", SMTPUser)
        writer.WriteAttributeString("SMTPPassword", SMTPPass)
        writer.WriteAttributeString("SMTPServer", SMTPServer)
        writer.WriteAttributeString("SMTPPort", SMTPPort.ToString())
        writer.WriteAttributeString("SMTPSecure", SMTPSecure)
        writer.WriteAttributeString("SMTPAcceptCerticicate", SMTPAcceptInvalidCerticicate)
        writer.WriteEndElement()

        'write the database information
        writer.WriteStartElement("Database")
        writer.WriteAttributeString("DatabaseName", DatabaseName)
        writer.WriteAttributeString("DatabaseUsername", DatabaseUsername)
        writer.WriteAttributeString("DatabasePassword", DatabasePassword)
        writer.WriteAttributeString("DatabaseLog", DatabaseLog)
        ' Stored under DatabaseInCleanDays and DatabaseOutCleanDays rather than the field names,
        ' and read back under the same names.
        writer.WriteAttributeString("DatabaseInCleanDays", DatabaseInCleanupDays)
        writer.WriteAttributeString("DatabaseOutCleanDays", DatabaseOutCleanupDays)
        writer.WriteAttributeString("DatabaseDir", DatabaseDir)
        writer.WriteEndElement()

        writer.WriteStartElement("TeamInfo")
        writer.WriteAttributeString("TeamName", TeamName)
        writer.WriteAttributeString("ClubName", ClubName)
        writer.WriteAttributeString("ClubAddress1", ClubAddress1)
        writer.WriteAttributeString("ClubAddress2", ClubAddress2)
        writer.WriteAttributeString("ClubCity", ClubCity)
        writer.WriteAttributeString("ClubState", ClubState)
        writer.WriteAttributeString("ClubZip", ClubZip)
        writer.WriteAttributeString("ClubPhone", ClubPhone)
        writer.WriteAttributeString("ClubDivision", ClubDivision)
        writer.WriteAttributeString("ClubWeb", ClubWeb)
        writer.WriteAttributeString("ClubLogoFile", ClubLogoFile)
        writer.WriteEndElement()

        writer.WriteStartElement("Backup")
        writer.WriteAttributeString("BackupReminder", BackupReminder)
        writer.WriteAttributeString("BackupDays", BackupDays)
        ' The DateTime becomes text in the current culture's date and time format; load reads it
        ' back with CDate, which also uses the current culture.
        writer.WriteAttributeString("BackupDate", BackupDate)
        writer.WriteEndElement()

        ' Closes Config. WriteEndDocument closes any element still open, and Close flushes the
        ' buffered text to the file.
        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Close()
    End Sub

    ''' <summary>
    ''' Copies each recognised attribute onto its field and leaves a field unchanged when its
    ''' attribute or section is absent. Calling it on a freshly constructed object therefore gives
    ''' constructor defaults for anything the file lacks.
    ''' </summary>
    Public Sub load(ByVal name As String)

        Try
            Dim doc As New Xml.XmlDocument()
            Dim node As Xml.XmlNode
            ' With no resolver, the document does not fetch external DTDs or entities while it
            ' loads.
            doc.XmlResolver = Nothing
            ' Throws for a missing file or invalid XML; the Catch below swallows the exception,
            ' and nothing after this line runs.
            doc.Load(name + ".XML")
            Dim root As Xml.XmlElement = doc.DocumentElement

            ' Reached only after the file opened and parsed. A missing file therefore leaves
            ' FirstTimeInit as it was, which is True on a new object.
            FirstTimeInit = False

            ' An absolute path returns every General element under Config. If there are several,
            ' each is applied in document order, so the last one's attributes win.
            Dim list As Xml.XmlNodeList = root.SelectNodes("/Config/General")
            Dim item As Xml.XmlNode
            For Each node In list
                item = node.Attributes.GetNamedItem("EmailAccount")
                ' GetNamedItem returns Nothing for an absent attribute, and this check keeps the
                ' existing value in that case. The same pattern repeats for every attribute below.
                If Not item Is Nothing Then
                    EmailAccount = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("EmailName")
                If Not item Is Nothing Then
                    EmailName = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("ImageDir")
                If Not item Is Nothing Then
                    ImageDir = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("UseZenraNixWebService")
                If Not item Is Nothing Then
                    ' CInt and CBool throw on text they cannot convert, and the exception jumps to
                    ' the Catch. Every attribute after the bad one, in this section and in later
                    ' ones, then keeps its previous value.
                    UseZenraNixWebService = CInt(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("DispStatusStrip")
                If Not item Is Nothing Then
                    DispStatusStrip = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("DispToolStrip")
                If Not item Is Nothing Then
                    DispToolStrip = CBool(item.InnerText)
                End If

                item = node.Attributes.GetNamedItem("RunAtStartup")
                If Not item Is Nothing Then
                    RunAtStartup = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("IconInTaskBar")
                If Not item Is Nothing Then
                    IconInTaskBar = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("MimAtStartup")
                If Not item Is Nothing Then
                    MimAtStartup = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("Sound")
                If Not item Is Nothing Then
                    Sound = CBool(item.InnerText)
                End If


                item = node.Attributes.GetNamedItem("Authenticate")
                If Not item Is Nothing Then
                    Authenticate = CBool(item.InnerText)
                End If
                
                item = node.Attributes.GetNamedItem("MailCheckTimer")
                If Not item Is Nothing Then
                    ' CInt rounds half to even, so an attribute of "60.5" gives 60 and "61.5"
                    ' gives 62.
                    MailCheckTimer = CInt(item.InnerText)
                End If

                item = node.Attributes.GetNamedItem("DisplayFirstLast")
                If Not item Is Nothing Then
                    DisplayFirstLast = CBool(item.InnerText)
                End If

                item = node.Attributes.GetNamedItem("MemberName")
                If Not item Is Nothing Then
                    MemberName = item.InnerText
                End If

                item = node.Attributes.GetNamedItem("GroupName")
                If Not item Is Nothing Then
                    GroupName = item.InnerText
                End If

            Next

            ' Sections are read in a fixed order: General, POP3, SMTP, Database, TeamInfo, Backup.
            ' The order matters only when a conversion fails, because everything after the failure
            ' is skipped.
            list = root.SelectNodes("/Config/POP3")
            For Each node In list
                item = node.Attributes.GetNamedItem("POP3Username")
                If Not item Is Nothing Then
                    POP3Username = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("POP3Password")
                If Not item Is Nothing Then
                    POP3Password = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("POP3Server")
                If Not item Is Nothing Then
                    POP3Server = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("POP3Port")
                If Not item Is Nothing Then
                    POP3Port = CInt(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("POP3Secure")
                If Not item Is Nothing Then
                    POP3Secure = CBool(item.InnerText)
                End If
            Next

            'read the SMTP Server information
            list = root.SelectNodes("/Config/SMTP")
            For Each node In list
                ' Reads the SMTPUsername and SMTPPassword attributes into SMTPUser and SMTPPass,
                ' matching the names save writes.
                item = node.Attributes.GetNamedItem("SMTPUsername")
                If Not item Is Nothing Then
                    SMTPUser = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("SMTPPassword")
                If Not item Is Nothing Then
                    SMTPPass = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("SMTPServer")
                If Not item Is Nothing Then
                    SMTPServer = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("SMTPPort")
                If Not item Is Nothing Then
                    SMTPPort = CInt(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("SMTPSecure")
                If Not item Is Nothing Then
                    SMTPSecure = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("SMTPTimeout")
                If Not item Is Nothing Then
                    SMTPTimeout = CInt(item.InnerText)
                End If
                ' The attribute name lacks the word Invalid that the field name has, and it must
                ' stay identical to the string used in save.
                item = node.Attributes.GetNamedItem("SMTPAcceptCerticicate")
                If Not item Is Nothing Then
                    SMTPAcceptInvalidCerticicate = CInt(item.InnerText)
                End If

            Next
            list = root.SelectNodes("/Config/Database")
            For Each node In list
                item = node.Attributes.GetNamedItem("DatabaseName")
                If Not item Is Nothing Then
                    DatabaseName = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("DatabaseUsername")
                If Not item Is Nothing Then
                    DatabaseUsername = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("DatabasePassword")
                If Not item Is Nothing Then
                    DatabasePassword = item.InnerText
                End If
                item = node.Attributes.GetNamedItem("DatabaseLog")
                If Not item Is Nothing Then
                    DatabaseLog = CBool(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("DatabaseInCleanDays")
                If Not item Is Nothing Then
                    DatabaseInCleanupDays = CInt(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("DatabaseOutCleanDays")
                If Not item Is Nothing Then
                    DatabaseOutCleanupDays = CInt(item.InnerText)
                End If
                item = node.Attributes.GetNamedItem("DatabaseDir")
                If Not item Is Nothing Then
                    DatabaseDir = item.InnerText
                End If
            Next


            list = root.SelectNodes("/Config/TeamInfo")
            ' A file without a TeamInfo section leaves the team and club fields at their
            ' constructor values, and the Backup block below behaves the same way.
            If list.Count > 0 Then

                For Each node In list
                    item = node.Attributes.GetNamedItem("TeamName")
                    If Not item Is Nothing Then
                        TeamName = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubName")
                    If Not item Is Nothing Then
                        ClubName = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubAddress1")
                    If Not item Is Nothing Then
                        ClubAddress1 = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubAddress2")
                    If Not item Is Nothing Then
                        ClubAddress2 = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubCity")
                    If Not item Is Nothing Then
                        ClubCity = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubState")
                    If Not item Is Nothing Then
                        ClubState = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubZip")
                    If Not item Is Nothing Then
                        ClubZip = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubPhone")
                    If Not item Is Nothing Then
                        ClubPhone = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubDivision")
                    If Not item Is Nothing Then
                        ClubDivision = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubWeb")
                    If Not item Is Nothing Then
                        ClubWeb = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("ClubLogoFile")
                    If Not item Is Nothing Then
                        ClubLogoFile = item.InnerText
                    End If
                Next
            End If

            list = root.SelectNodes("/Config/Backup")
            If list.Count > 0 Then

                For Each node In list
                    item = node.Attributes.GetNamedItem("BackupReminder")
                    If Not item Is Nothing Then
                        BackupReminder = CBool(item.InnerText)
                    End If
                    item = node.Attributes.GetNamedItem("BackupDays")
                    If Not item Is Nothing Then
                        ' Copied as text without conversion, because BackupDays is a String field.
                        BackupDays = item.InnerText
                    End If
                    item = node.Attributes.GetNamedItem("BackupDate")
                    If Not item Is Nothing Then
                        ' CDate parses with the current culture, which matches how save turned the
                        ' date into text.
                        BackupDate = CDate(item.InnerText)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Runs after the Try block whether or not loading succeeded, so FName holds the requested
        ' base name even when no file was read.
        FName = name
    End Sub

End Class
