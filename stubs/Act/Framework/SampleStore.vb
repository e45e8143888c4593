' Stand-in for the CRM host's database: reads and writes the plain-text sample database
' (SampleDatabase.xml): users, fields, records, links, history, notes, picklists and preferences.

Imports System.Xml.Linq
Imports Act.Framework.MutableEntities

Namespace Act.Framework

    ''' <summary>
    ''' Keeps the sample database in memory and on disk. Load clears the framework's managers and
    ''' lists, then refills them from the XML file. Save rebuilds the whole document from that state
    ''' and writes it through a temporary file, unless no file is set or Loading is true. The link
    ''' helpers treat each link as an unordered pair of record IDs.
    ''' </summary>
    Friend Class SampleStore
        Private ReadOnly _fw As ActFramework
        Friend FileName As String
        Friend DatabaseName As String = String.Empty
        Friend Server As String = String.Empty
        Friend ReadOnly Links As New List(Of Tuple(Of Guid, Guid))
        Friend ReadOnly Teams As New List(Of Teams.Team)
        Friend ReadOnly PrefValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) ' key: user id or "*" + "|" + path
        Friend Loading As Boolean

        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub

        Friend Sub Clear()
            For Each m In _fw.Managers()
                m.Records.Clear() : m.Fields.Clear()
            Next
            Links.Clear() : PrefValues.Clear() : Teams.Clear() : _fw.Users.Clear()
            _fw.Histories.Items.Clear() : _fw.Notes.Items.Clear() : _fw.PickLists.Items.Clear() : _fw.Activities.Items.Clear()
        End Sub

        Private Shared Function Att(x As XElement, name As String, Optional def As String = "") As String
            Dim a = x.Attribute(name)
            Return If(a Is Nothing, def, a.Value)
        End Function

        Private Function ManagerOf(region As String) As MutableEntityManager
            Return _fw.Managers().First(Function(m) String.Equals(m.RegionName, region, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub Load(file As String)
            Clear()
            FileName = IO.Path.GetFullPath(file)
            Dim doc = XDocument.Load(FileName)
            Dim root = doc.Root
            DatabaseName = Att(root, "name") : Server = Att(root, "server", Environment.MachineName)
            For Each u In root.Elements("User")
                _fw.Users.Add(New Users.User(New Guid(Att(u, "id")), Att(u, "name"), _fw.Roles.GetRole(Att(u, "role", "Standard")), Att(u, "password")))
            Next
            For Each r In root.Elements("Region")
                Dim m = ManagerOf(Att(r, "name"))
                For Each f In r.Elements("Field")
                    Dim type = DirectCast([Enum].Parse(GetType(Database.FieldDataType), Att(f, "type", "String"), True), Database.FieldDataType)
                    Dim d = NewField(m, Att(f, "name"), Att(f, "display", Att(f, "name")), type, CInt(Att(f, "length", "0")), Att(f, "readOnly") = "true", Att(f, "phone") = "true")
                    d.Manager = m
                    m.Fields.Add(d)
                Next
                For Each rec In r.Elements("Record")
                    Dim e = m.CreateEntity()
                    e.SetID(New Guid(Att(rec, "id")))
                    For Each v In rec.Elements("V")
                        Dim d = m.GetMutableEntityFieldDescriptor(Att(v, "f"), False)
                        If d IsNot Nothing Then e.Values(d.Name) = d.FromStore(v.Value) Else e.Values(Att(v, "f")) = v.Value
                    Next
                    m.Records.Add(e)
                Next
            Next
            For Each t In root.Elements("Team")
                Dim team As New Teams.Team With {.Name = Att(t, "name")}
                team.Members.AddRange(Att(t, "members").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) New Guid(x)))
                Teams.Add(team)
            Next
            For Each l In root.Elements("Link")
                Links.Add(Tuple.Create(New Guid(Att(l, "a")), New Guid(Att(l, "b"))))
            Next
            For Each h In root.Elements("History")
                _fw.Histories.Items.Add(History.History.FromXml(_fw, h))
            Next
            For Each n In root.Elements("Note")
                _fw.Notes.Items.Add(Notes.Note.FromXml(_fw, n))
            Next
            For Each a In root.Elements("Activity")
                _fw.Activities.Items.Add(Activities.Activity.FromXml(_fw, a))
            Next
            For Each p In root.Elements("PickList")
                Dim pl As New PickLists.PickList(Att(p, "name"), DirectCast([Enum].Parse(GetType(PickLists.PickListType), Att(p, "type", "Text")), PickLists.PickListType))
                For Each i In p.Elements("Item")
                    pl.Items.Add(New PickLists.PickListItem(i.Value, pl.Type))
                Next
                _fw.PickLists.Items.Add(pl)
            Next
            For Each p In root.Elements("Pref")
                PrefValues(Att(p, "user", "*") & "|" & Att(p, "path")) = PrefDecode(Att(p, "type", "String"), p.Value)
            Next
        End Sub

        Private Shared Function NewField(m As MutableEntityManager, name As String, display As String, type As Database.FieldDataType, len As Integer, ro As Boolean, phone As Boolean) As MutableEntityFieldDescriptor
            Select Case m.RegionName
                Case "Contact" : Return New Contacts.ContactFieldDescriptor(name, display, type, len, ro, phone)
                Case "Group" : Return New Groups.GroupFieldDescriptor(name, display, type, len, ro, phone)
                Case "Company" : Return New Companies.CompanyFieldDescriptor(name, display, type, len, ro, phone)
                Case Else : Return New Opportunities.OpportunityFieldDescriptor(name, display, type, len, ro, phone)
            End Select
        End Function

        ''' <summary>A preference value back from its type name and text (as PrefEncode wrote them).</summary>
        Private Shared Function PrefDecode(type As String, text As String) As Object
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Select Case type
                Case "Char[]" : Return text.ToCharArray()
                Case "Byte[]" : Return Convert.FromBase64String(text)
                Case "Guid" : Return New Guid(text)
                Case "DateTime" : Return DateTime.Parse(text, inv, Globalization.DateTimeStyles.RoundtripKind)
            End Select
            If type.StartsWith("enum:") Then
                Dim name = type.Substring(5)
                Dim t = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(name, False)).FirstOrDefault(Function(x) x IsNot Nothing)
                Return If(t Is Nothing, CObj(CLng(text)), [Enum].ToObject(t, CLng(text)))
            End If
            Dim prim = System.Type.GetType("System." & type, False)
            If prim Is Nothing OrElse prim Is GetType(String) Then Return text
            Return Convert.ChangeType(text, prim, inv)
        End Function

        ''' <summary>Type name and text of a preference value for the database file.</summary>
        Private Shared Function PrefEncode(v As Object) As String()
            Dim inv = Globalization.CultureInfo.InvariantCulture
            If TypeOf v Is Char() Then Return {"Char[]", New String(DirectCast(v, Char()))}
            If TypeOf v Is Byte() Then Return {"Byte[]", Convert.ToBase64String(DirectCast(v, Byte()))}
            If TypeOf v Is DateTime Then Return {"DateTime", CDate(v).ToString("o", inv)}
            If TypeOf v Is [Enum] Then Return {"enum:" & v.GetType().FullName, Convert.ToInt64(v, inv).ToString(inv)}
            Return {v.GetType().Name, Convert.ToString(v, inv)}
        End Function

        ''' <summary>Writes everything back to the sample database file.</summary>
        Friend Sub Save()
            If String.IsNullOrEmpty(FileName) OrElse Loading Then Return
            Dim root As New XElement("ActDatabase", New XAttribute("name", DatabaseName), New XAttribute("server", Server))
            For Each u In _fw.Users
                root.Add(New XElement("User", New XAttribute("id", u.ID), New XAttribute("name", u.Name), New XAttribute("role", u.Role.Name), New XAttribute("password", u.Password)))
            Next
            For Each m In _fw.Managers()
                Dim r As New XElement("Region", New XAttribute("name", m.RegionName))
                For Each f In m.Fields
                    r.Add(New XElement("Field", New XAttribute("name", f.Name), New XAttribute("display", f.DisplayName), New XAttribute("type", f.ACTFieldType.ToString()),
                                       New XAttribute("length", f.Length), New XAttribute("readOnly", If(f.IsReadOnly, "true", "false")), New XAttribute("phone", If(f.IsPhoneField, "true", "false"))))
                Next
                For Each e In m.Records
                    Dim rec As New XElement("Record", New XAttribute("id", e.ID))
                    For Each kv In e.Values
                        If kv.Value IsNot Nothing Then rec.Add(New XElement("V", New XAttribute("f", kv.Key), MutableEntityFieldDescriptor.ToStore(kv.Value)))
                    Next
                    r.Add(rec)
                Next
                root.Add(r)
            Next
            For Each t In Teams
                root.Add(New XElement("Team", New XAttribute("name", t.Name), New XAttribute("members", String.Join(";", t.Members))))
            Next
            For Each l In Links
                root.Add(New XElement("Link", New XAttribute("a", l.Item1), New XAttribute("b", l.Item2)))
            Next
            For Each h In _fw.Histories.Items
                root.Add(h.ToXml())
            Next
            For Each n In _fw.Notes.Items
                root.Add(n.ToXml())
            Next
            For Each a In _fw.Activities.Items
                root.Add(a.ToXml())
            Next
            For Each pl In _fw.PickLists.Items
                root.Add(New XElement("PickList", New XAttribute("name", pl.Name), New XAttribute("type", pl.Type.ToString()),
                                      pl.Items.Select(Function(i) New XElement("Item", If(i.Value, "").ToString()))))
            Next
            For Each kv In PrefValues
                Dim sep = kv.Key.IndexOf("|"c)
                Dim enc = PrefEncode(kv.Value)
                root.Add(New XElement("Pref", New XAttribute("user", kv.Key.Substring(0, sep)), New XAttribute("path", kv.Key.Substring(sep + 1)), New XAttribute("type", enc(0)), enc(1)))
            Next
            Dim tmp = FileName & ".tmp"
            root.Save(tmp)
            IO.File.Copy(tmp, FileName, True)
            IO.File.Delete(tmp)
            SqlTables.Publish(_fw)
        End Sub

        Friend Sub AddLink(a As Guid, b As Guid)
            If a = b OrElse LinksOf(a).Contains(b) Then Return
            Links.Add(Tuple.Create(a, b))
        End Sub

        Friend Sub RemoveLink(a As Guid, b As Guid)
            Links.RemoveAll(Function(l) (l.Item1 = a AndAlso l.Item2 = b) OrElse (l.Item1 = b AndAlso l.Item2 = a))
        End Sub

        Friend Sub RemoveLinks(id As Guid)
            Links.RemoveAll(Function(l) l.Item1 = id OrElse l.Item2 = id)
        End Sub

        Friend Function LinksOf(id As Guid) As List(Of Guid)
            Return Links.Where(Function(l) l.Item1 = id OrElse l.Item2 = id).Select(Function(l) If(l.Item1 = id, l.Item2, l.Item1)).ToList()
        End Function
    End Class
End Namespace
