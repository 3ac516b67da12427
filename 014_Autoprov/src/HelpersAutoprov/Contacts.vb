Imports System.Xml.Linq

Namespace HelpersAutoprov.Contacts
    Public Module Export
        ''' <summary>
        ''' The phone book as UTF-8 XML: &lt;Contacts&gt; with a &lt;Group&gt; per group row holding the
        ''' &lt;Contact&gt; rows whose GroupGUID is its GUID, then the contacts of no group; every column
        ''' becomes an attribute.
        ''' </summary>
        Public Function XML(contacts As DataSet, groupsTable As String, contactsTable As String) As Byte()
            Dim node = Function(name As String, row As DataRow) New XElement(name, row.Table.Columns.Cast(Of DataColumn).Select(Function(c) New XAttribute(c.ColumnName, Convert.ToString(row(c)))))
            Dim groups = contacts.Tables(groupsTable).Rows.Cast(Of DataRow)()
            Dim people = contacts.Tables(contactsTable).Rows.Cast(Of DataRow)()
            Dim groupOf = Function(row As DataRow) If(row.Table.Columns.Contains("GroupGUID"), Convert.ToString(row("GroupGUID")), "")
            Dim root As New XElement("Contacts")
            For Each g As DataRow In groups
                Dim group As XElement = node("Group", g)
                group.Add(people.Where(Function(p) groupOf(p) = Convert.ToString(g("GUID"))).Select(Function(p) node("Contact", p)))
                root.Add(group)
            Next
            root.Add(people.Where(Function(p) Not groups.Any(Function(g) Convert.ToString(g("GUID")) = groupOf(p))).Select(Function(p) node("Contact", p)))
            Using stream As New IO.MemoryStream
                Dim doc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), root)
                doc.Save(stream)
                Return stream.ToArray()
            End Using
        End Function
    End Module
End Namespace
