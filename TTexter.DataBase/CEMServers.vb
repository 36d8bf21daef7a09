' Reads and writes a list of predefined email server settings as XML. save writes a root
' EmailServers element holding a Names child, whose attributes N1, N2 and so on carry the server
' names, then one element per server, named after that server, carrying its POP3, SMTP,
' Authenticate and Type attributes. load reads this back in two passes: it first collects the
' names into an array, then fills each entry from the element whose name matches.
Imports System.Xml

Public Class CEMServers
    Public Shared Function load(ByVal name As String) As EM_SERVER_INFO()
        Dim servers As EM_SERVER_INFO() = Nothing, servers_pos As Integer
        Dim item As Integer
        Dim node As XmlNode
        Dim nodes As XmlNodeList
        Dim xmldoc As XmlDocument
        Dim pos As XmlElement
        Dim serv As Integer
        Dim Serv_Item As EM_SERVER_INFO
        Dim attr As XmlNode
        servers_pos = 0
        Try
            'default load
            xmldoc = New XmlDocument
            ' With no resolver, Load does not fetch external resources that the file refers to.
            xmldoc.XmlResolver = Nothing
            xmldoc.Load(name)
            pos = xmldoc.DocumentElement
            serv = 0
            nodes = pos.SelectNodes("/EmailServers/Names")
            For Each node In nodes
                ' Only N1 to N20 are read from each Names element, and reading stops at the first
                ' missing number, so N1, N2, N4 yields two names.
                For item = 1 To 20
                    attr = node.Attributes.GetNamedItem("N" & item)
                    If attr Is Nothing Then
                        Exit For
                    End If
                    ' The array grows by one slot per name, and servers_pos becomes the old
                    ' length, which is the new slot's index: at length 2, ReDim servers(2) gives
                    ' three slots and fills index 2.
                    If servers Is Nothing Then
                        ReDim Preserve servers(0)
                    Else
                        servers_pos = servers.Length
                        ReDim Preserve servers(servers_pos)
                    End If
                    servers(servers_pos) = New EM_SERVER_INFO
                    servers(servers_pos).Name = attr.InnerText
                Next
            Next
            ' If no names were found, servers is still Nothing, so this loop throws; the empty
            ' Catch swallows that and the function returns Nothing.
            For Each Serv_Item In servers
                ' Each server name is used as an XPath step. When several elements match, later
                ' ones overwrite the values set by earlier ones.
                nodes = pos.SelectNodes("/EmailServers/" & Serv_Item.Name)
                For Each node In nodes
                    attr = node.Attributes.GetNamedItem("POP3Addr")
                    ' A missing attribute leaves the field at its default value.
                    If attr IsNot Nothing Then
                        Serv_Item.POP3Addr = attr.InnerText
                    End If
                    attr = node.Attributes.GetNamedItem("POP3Port")
                    If attr IsNot Nothing Then
                        ' Text that CInt or CBool cannot convert throws, and this abandons the
                        ' remaining entries.
                        Serv_Item.POP3Port = CInt(attr.InnerText)
                    End If
                    attr = node.Attributes.GetNamedItem("POP3Secure")
                    If attr IsNot Nothing Then
                        Serv_Item.POP3Secure = CBool(attr.InnerText)
                    End If

                    attr = node.Attributes.GetNamedItem("SMTPAddr")
                    If attr IsNot Nothing Then
                        Serv_Item.SMTPAddr = CStr(attr.InnerText)
                    End If

                    attr = node.Attributes.GetNamedItem("SMTPPort")
                    If attr IsNot Nothing Then
                        Serv_Item.SMTPPort = CInt(attr.InnerText)
                    End If

                    attr = node.Attributes.GetNamedItem("SMTPSecure")
                    If attr IsNot Nothing Then
                        Serv_Item.SMTPSecure = CBool(attr.InnerText)
                    End If

                    attr = node.Attributes.GetNamedItem("Authenticate")
                    If attr IsNot Nothing Then
                        Serv_Item.Authenticate = CBool(attr.InnerText)
                    End If

                    attr = node.Attributes.GetNamedItem("Type")
                    If attr IsNot Nothing Then
                        Serv_Item.Type = CInt(attr.InnerText)
                    End If
                Next
            Next

        Catch
        End Try
        ' Returns Nothing if the file could not be loaded or had no names; otherwise it returns an
        ' array that may be only partly filled.
        Return servers

    End Function
    ''' <summary>
    ''' servers must not be Nothing. A Nothing encoding makes the writer use UTF-8.
    ''' </summary>
    Public Shared Sub save(ByVal FileName As String, ByRef servers As EM_SERVER_INFO())
        Dim xmlw As XmlTextWriter
        Dim item As Integer = 1
        Dim server As EM_SERVER_INFO
        xmlw = New XmlTextWriter(FileName, Nothing)
        xmlw.Formatting = Formatting.Indented
        xmlw.WriteStartDocument(True)
        xmlw.WriteComment("Team Texter Predefined EmailServers Configuration File")
        xmlw.WriteStartElement("EmailServers")
        xmlw.WriteStartElement("Names")
        ' Numbering starts at N1 to match load, which reads back only the first 20 names.
        For Each server In servers
            xmlw.WriteAttributeString("N" & item, server.Name)
            item += 1
        Next
        xmlw.WriteEndElement()

        For Each server In servers
            xmlw.WriteStartElement(server.Name)
            xmlw.WriteAttributeString("POP3Addr", server.POP3Addr)
            xmlw.WriteAttributeString("POP3Port", server.POP3Port.ToString)
            ' The Boolean values are written as True or False, which CBool in load accepts.
            xmlw.WriteAttributeString("POP3Secure", server.POP3Secure)

            xmlw.WriteAttributeString("SMTPAddr", server.SMTPAddr)
            xmlw.WriteAttributeString("SMTPPort", server.SMTPPort)
            xmlw.WriteAttributeString("SMTPSecure", server.SMTPSecure)

            xmlw.WriteAttributeString("Authenticate", server.Authenticate)
            xmlw.WriteAttributeString("Type", server.Type.ToString)

            xmlw.WriteEndElement()
        Next
        xmlw.WriteEndElement()
        xmlw.WriteEndDocument()
        xmlw.Close()
    End Sub
End Class
