' Stand-in for the host CAD program's API (not the real library): the plain-text drawing file (load/save) and its line records.
Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace HostStandIn

    ' Marks a database class that can be written to a drawing file under this keyword.
    <AttributeUsage(AttributeTargets.Class, Inherited:=False)>
    Public Class DwgKindAttribute
        Inherits Attribute

        Private mDxfName As String

        Public Sub New(keyword As String)
            Me.Keyword = keyword
        End Sub

        Public ReadOnly Property Keyword As String

        Public Property DxfName As String
            Get
                Return If(String.IsNullOrEmpty(mDxfName), Keyword, mDxfName)
            End Get
            Set(value As String)
                mDxfName = value
            End Set
        End Property
    End Class

    ' One line of a drawing file: a keyword and ordered key=value fields (keys may repeat).
    Public Class DwgRecord
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Property Keyword As String
        Friend ReadOnly Fields As New List(Of KeyValuePair(Of String, String))
        Friend ReadOnly Db As Database
        Friend LineNumber As Integer

        Friend Sub New(keyword As String, db As Database)
            Me.Keyword = keyword
            Me.Db = db
        End Sub

        Public Function Has(key As String) As Boolean
            Return Fields.Any(Function(f) f.Key = key)
        End Function

        Public Function Str(key As String, Optional def As String = "") As String
            For Each f In Fields
                If f.Key = key Then Return f.Value
            Next
            Return def
        End Function

        Friend Function All(key As String) As List(Of String)
            Return Fields.Where(Function(f) f.Key = key).Select(Function(f) f.Value).ToList()
        End Function

        Public Function Dbl(key As String, Optional def As Double = 0) As Double
            If Not Has(key) Then Return def
            Return ParseDbl(Str(key))
        End Function

        Public Function Int(key As String, Optional def As Integer = 0) As Integer
            If Not Has(key) Then Return def
            Return Integer.Parse(Str(key), NumberStyles.Integer, Inv)
        End Function

        Public Function Bool(key As String, Optional def As Boolean = False) As Boolean
            If Not Has(key) Then Return def
            Dim s = Str(key).ToLowerInvariant()
            Return s = "1" OrElse s = "true" OrElse s = "yes"
        End Function

        Public Function Pt(key As String) As Point3d
            If Not Has(key) Then Return Point3d.Origin
            Return ParsePt(Str(key))
        End Function

        Public Function Pts(key As String) As List(Of Point3d)
            Return SplitList(Str(key)).Select(Function(s) ParsePt(s)).ToList()
        End Function

        Public Function Dbls(key As String) As List(Of Double)
            Return SplitList(Str(key)).Select(Function(s) ParseDbl(s)).ToList()
        End Function

        Public Function Strs(key As String) As List(Of String)
            If Str(key) = "" Then Return New List(Of String)
            Return Str(key).Split(";"c).Select(Function(s) Unescape(s)).ToList()
        End Function

        ' A handle in hex -> the id in the same database (Null when absent or 0).
        Public Function Ref(key As String) As ObjectId
            Dim h = HandleValue(key)
            If h = 0 OrElse Db Is Nothing Then Return ObjectId.Null
            Return New ObjectId(Db, h)
        End Function

        ' A list of handles in hex -> their ids in the same database.
        Public Function Refs(key As String) As List(Of ObjectId)
            Return Strs(key).Where(Function(s) s.Trim() <> "").Select(Function(s) New ObjectId(Db, Long.Parse(s.Trim(), NumberStyles.HexNumber, Inv))).ToList()
        End Function

        Friend Function HandleValue(key As String) As Long
            Dim s = Str(key).Trim()
            If s = "" Then Return 0
            Return Long.Parse(s, NumberStyles.HexNumber, Inv)
        End Function

        Public Sub Put(key As String, value As Object)
            Fields.Add(New KeyValuePair(Of String, String)(key, FormatValue(value)))
        End Sub

        Private Shared Function FormatValue(value As Object) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is String Then Return CStr(value)
            If TypeOf value Is Double Then Return FormatDbl(CDbl(value))
            If TypeOf value Is Single Then Return FormatDbl(CDbl(value))
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            If TypeOf value Is Point3d Then Return FormatPt(CType(value, Point3d))
            If TypeOf value Is Point2d Then Return FormatPt(CType(value, Point2d))
            If TypeOf value Is ObjectId Then Return CType(value, ObjectId).HandleValue.ToString("X")
            If TypeOf value Is Handle Then Return CType(value, Handle).Value.ToString("X")
            If TypeOf value Is [Enum] Then Return Convert.ToInt64(value, Inv).ToString(Inv)
            If TypeOf value Is IEnumerable(Of Point3d) Then Return String.Join(";", CType(value, IEnumerable(Of Point3d)).Select(Function(p) FormatPt(p)))
            If TypeOf value Is IEnumerable(Of Double) Then Return String.Join(";", CType(value, IEnumerable(Of Double)).Select(Function(d) FormatDbl(d)))
            If TypeOf value Is IEnumerable(Of ObjectId) Then Return String.Join(";", CType(value, IEnumerable(Of ObjectId)).Select(Function(id) id.HandleValue.ToString("X")))
            If TypeOf value Is IEnumerable(Of String) Then Return String.Join(";", CType(value, IEnumerable(Of String)).Select(Function(s) Escape(s, ";")))
            Return Convert.ToString(value, Inv)
        End Function

        Friend Shared Function FormatDbl(d As Double) As String
            Return d.ToString("R", Inv)
        End Function

        Friend Shared Function FormatPt(p As Point3d) As String
            Return FormatDbl(p.X) & "," & FormatDbl(p.Y) & "," & FormatDbl(p.Z)
        End Function

        Friend Shared Function FormatPt(p As Point2d) As String
            Return FormatDbl(p.X) & "," & FormatDbl(p.Y)
        End Function

        Friend Shared Function ParseDbl(s As String) As Double
            Return Double.Parse(s.Trim(), NumberStyles.Float, Inv)
        End Function

        Friend Shared Function ParsePt(s As String) As Point3d
            Dim c = s.Split(","c)
            If c.Length < 2 OrElse c.Length > 3 Then Throw New FormatException("bad point '" & s & "' (x,y,z expected)")
            Return New Point3d(ParseDbl(c(0)), ParseDbl(c(1)), If(c.Length = 3, ParseDbl(c(2)), 0))
        End Function

        Private Shared Function SplitList(s As String) As IEnumerable(Of String)
            If s.Trim() = "" Then Return New String() {}
            Return s.Split(";"c)
        End Function

        ' %-escapes for list and xdata separators.
        Private Shared Function Escape(s As String, seps As String) As String
            Dim sb As New StringBuilder()
            For Each ch In s
                If ch = "%"c OrElse seps.IndexOf(ch) >= 0 OrElse ch = ControlChars.Lf OrElse ch = ControlChars.Cr Then
                    sb.Append("%"c).Append(AscW(ch).ToString("X2"))
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Unescape(s As String) As String
            If s.IndexOf("%"c) < 0 Then Return s
            Dim sb As New StringBuilder()
            Dim i = 0
            While i < s.Length
                If s(i) = "%"c AndAlso i + 2 < s.Length Then
                    sb.Append(ChrW(Convert.ToInt32(s.Substring(i + 1, 2), 16)))
                    i += 3
                Else
                    sb.Append(s(i))
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ' xdata field: APP|code:value|code:value ... (one field per application).
        Friend Shared Function FormatXData(items As List(Of TypedValue)) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As StringBuilder = Nothing
            For Each tv In items
                If tv.TypeCode = 1001 Then
                    If sb IsNot Nothing Then res.Add(sb.ToString())
                    sb = New StringBuilder(Escape(CStr(tv.Value), "|"))
                Else
                    Dim v As String
                    If TypeOf tv.Value Is Point3d Then
                        v = FormatPt(CType(tv.Value, Point3d))
                    ElseIf TypeOf tv.Value Is Double Then
                        v = FormatDbl(CDbl(tv.Value))
                    Else
                        v = Convert.ToString(tv.Value, Inv)
                    End If
                    sb.Append("|"c).Append(tv.TypeCode.ToString(Inv)).Append(":"c).Append(Escape(v, "|"))
                End If
            Next
            If sb IsNot Nothing Then res.Add(sb.ToString())
            Return res
        End Function

        Friend Shared Function ParseXData(fields As List(Of String)) As List(Of TypedValue)
            Dim res As New List(Of TypedValue)
            For Each f In fields
                Dim parts = f.Split("|"c)
                res.Add(New TypedValue(1001, Unescape(parts(0))))
                For Each p In parts.Skip(1)
                    Dim k = p.IndexOf(":"c)
                    If k < 0 Then Throw New FormatException("bad xdata item '" & p & "' (code:value expected)")
                    Dim code = Integer.Parse(p.Substring(0, k), Inv)
                    Dim s = Unescape(p.Substring(k + 1))
                    Dim v As Object
                    If code >= 1010 AndAlso code <= 1013 Then
                        v = ParsePt(s)
                    ElseIf code >= 1040 AndAlso code <= 1042 Then
                        v = ParseDbl(s)
                    ElseIf code >= 1060 AndAlso code <= 1070 Then
                        v = Short.Parse(s, Inv)
                    ElseIf code = 1071 Then
                        v = Integer.Parse(s, Inv)
                    Else
                        v = s
                    End If
                    res.Add(New TypedValue(code, v))
                Next
            Next
            Return res
        End Function

        ' The record as a line; the handle goes first and xdata last.
        Friend Function ToLine() As String
            Dim sb As New StringBuilder(Keyword)
            Dim ordered = Fields.Where(Function(f) f.Key = "handle").
                Concat(Fields.Where(Function(f) f.Key <> "handle" AndAlso f.Key <> "xdata")).
                Concat(Fields.Where(Function(f) f.Key = "xdata"))
            For Each f In ordered
                sb.Append(" "c).Append(f.Key).Append("="c).Append(Quote(f.Value))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Quote(v As String) As String
            If v <> "" AndAlso Not v.Any(Function(c) Char.IsWhiteSpace(c) OrElse c = """"c OrElse c = "#"c) Then Return v
            Return """" & v.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

        ' Parses one non-comment line: KEYWORD key=value key="value with spaces" ... [# comment]
        Friend Shared Function Parse(line As String, lineNumber As Integer, db As Database) As DwgRecord
            Dim i = 0
            Dim n = line.Length
            Dim skip = Sub()
                           While i < n AndAlso Char.IsWhiteSpace(line(i))
                               i += 1
                           End While
                       End Sub
            skip()
            Dim st = i
            While i < n AndAlso Not Char.IsWhiteSpace(line(i))
                i += 1
            End While
            Dim r As New DwgRecord(line.Substring(st, i - st).ToUpperInvariant(), db) With {.LineNumber = lineNumber}
            Do
                skip()
                If i >= n OrElse line(i) = "#"c Then Exit Do
                st = i
                While i < n AndAlso line(i) <> "="c AndAlso Not Char.IsWhiteSpace(line(i))
                    i += 1
                End While
                If i >= n OrElse line(i) <> "="c Then Throw New FormatException("key=value expected at '" & line.Substring(st) & "'")
                Dim key = line.Substring(st, i - st).ToLowerInvariant()
                i += 1
                Dim sb As New StringBuilder()
                If i < n AndAlso line(i) = """"c Then
                    i += 1
                    While True
                        If i >= n Then Throw New FormatException("unterminated quoted value of " & key)
                        Dim c = line(i)
                        If c = "\"c AndAlso i + 1 < n Then
                            sb.Append(line(i + 1))
                            i += 2
                        ElseIf c = """"c Then
                            i += 1
                            Exit While
                        Else
                            sb.Append(c)
                            i += 1
                        End If
                    End While
                Else
                    While i < n AndAlso Not Char.IsWhiteSpace(line(i))
                        sb.Append(line(i))
                        i += 1
                    End While
                End If
                r.Fields.Add(New KeyValuePair(Of String, String)(key, sb.ToString()))
            Loop
            Return r
        End Function
    End Class

    Public Module DrawingFile

        Private mKinds As Dictionary(Of String, Type)

        Private Function Kinds() As Dictionary(Of String, Type)
            If mKinds Is Nothing Then
                Dim d As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
                For Each t In GetType(DrawingFile).Assembly.GetTypes()
                    Dim a = t.GetCustomAttribute(Of DwgKindAttribute)(False)
                    If a IsNot Nothing Then d(a.Keyword) = t
                Next
                mKinds = d
            End If
            Return mKinds
        End Function

        Friend Function KeywordOf(t As Type) As String
            Dim a = t.GetCustomAttribute(Of DwgKindAttribute)(False)
            Return If(a Is Nothing, t.Name.ToUpperInvariant(), a.Keyword)
        End Function

        Friend Function DxfNameOf(t As Type) As String
            Dim a = t.GetCustomAttribute(Of DwgKindAttribute)(False)
            Return If(a Is Nothing, t.Name.ToUpperInvariant(), a.DxfName)
        End Function

        ''' <summary>
        ''' The host program reads binary DWG files into an existing Database through
        ''' Database.ReadDwgFile; this stub instead creates a new Database from the text records of
        ''' the file and reports any bad line as a FormatException that names the file and line.
        ''' </summary>
        Public Function Load(path As String) As Database
            Dim db As New Database()
            Dim recs As New List(Of DwgRecord)
            Dim lines = IO.File.ReadAllLines(path)
            For k = 0 To lines.Length - 1
                Dim t = lines(k).Trim()
                If t = "" OrElse t.StartsWith("#") Then Continue For
                Dim lineNo = k + 1
                Dim r = Fail(path, lineNo, Function() DwgRecord.Parse(t, lineNo, db))
                If r.Keyword <> "ERASED" AndAlso Not Kinds().ContainsKey(r.Keyword) Then
                    Throw LineError(path, lineNo, "unknown keyword " & r.Keyword)
                End If
                recs.Add(r)
            Next

            ' Handles: explicit ones first, the missing ones assigned in order after the highest.
            Dim used As New HashSet(Of Long)
            Dim next1 = db.Handseed.Value
            For Each r In recs
                If r.Has("handle") Then
                    Dim h = Fail(path, r.LineNumber, Function() r.HandleValue("handle"))
                    If Not used.Add(h) Then Throw LineError(path, r.LineNumber, "duplicate handle " & h.ToString("X"))
                    next1 = Math.Max(next1, h + 1)
                End If
            Next

            ' Create the objects; standard objects (tables, *MODEL_SPACE, layer 0 ...) are read into place.
            Dim objs As New List(Of KeyValuePair(Of DwgRecord, DBObject))
            For Each r In recs
                If r.Keyword = "ERASED" Then
                    db.ErasedAtLoad.Add(r.HandleValue("handle"))
                    Continue For
                End If
                Dim t = Kinds()(r.Keyword)
                Dim existing As DBObject = Nothing
                If r.Has("handle") Then
                    existing = db.Lookup(r.HandleValue("handle"))
                    If existing IsNot Nothing AndAlso existing.GetType() IsNot t Then
                        Throw LineError(path, r.LineNumber, "handle " & r.Str("handle") & " is reserved for the standard " & KeywordOf(existing.GetType()))
                    End If
                ElseIf GetType(SymbolTableRecord).IsAssignableFrom(t) Then
                    Dim tbl = TableFor(db, t)
                    Dim id = tbl.Find(r.Str("name"))
                    If Not id.IsNull Then existing = id.Target
                End If
                If existing Is Nothing Then
                    Dim o = CType(Activator.CreateInstance(t, nonPublic:=True), DBObject)
                    Dim h As Long
                    If r.Has("handle") Then
                        h = r.HandleValue("handle")
                    Else
                        h = next1
                        next1 += 1
                    End If
                    db.Insert(o, h, If(TypeOf o Is SymbolTableRecord, TableFor(db, t).ObjectId, ObjectId.Null))
                    existing = o
                End If
                If Not r.Has("handle") Then r.Put("handle", existing.Handle)
                objs.Add(New KeyValuePair(Of DwgRecord, DBObject)(r, existing))
            Next
            For Each h In db.ErasedAtLoad
                db.ReserveHandle(h)
            Next

            ' Symbol table records first (names are looked up by the others), then the rest.
            db.Changed()
            For Each pass In {True, False}
                For Each kv In objs
                    Dim r = kv.Key, o = kv.Value
                    If (TypeOf o Is SymbolTableRecord) <> pass Then Continue For
                    Fail(path, r.LineNumber, Function()
                                           o.ReadFrom(r)
                                           Return True
                                       End Function)
                Next
            Next

            ' Owners.
            Dim lastInsert As BlockReference = Nothing
            For Each kv In objs
                Dim r = kv.Key, o = kv.Value
                Dim ownerId = ObjectId.Null
                If TypeOf o Is SymbolTableRecord Then
                    ownerId = TableFor(db, o.GetType()).ObjectId
                ElseIf TypeOf o Is AttributeReference Then
                    If r.Has("owner") Then
                        ownerId = r.Ref("owner")
                        If Not TypeOf ownerId.Target Is BlockReference Then Throw LineError(path, r.LineNumber, "owner " & r.Str("owner") & " is not an INSERT")
                    ElseIf lastInsert IsNot Nothing Then
                        ownerId = lastInsert.ObjectId
                    Else
                        Throw LineError(path, r.LineNumber, "ATTRIB without owner and no INSERT above it")
                    End If
                ElseIf TypeOf o Is Entity Then
                    Dim key = If(TypeOf o Is BlockReference, "inblock", "block")
                    If r.Has(key) Then
                        ownerId = db.Blocks.Find(r.Str(key))
                        If ownerId.IsNull Then Throw LineError(path, r.LineNumber, "unknown block " & r.Str(key))
                    Else
                        ownerId = db.ModelSpace.ObjectId
                    End If
                    If TypeOf o Is BlockReference Then lastInsert = CType(o, BlockReference)
                End If
                o.mOwner = ownerId
            Next
            db.Changed()
            db.LoadedHandles.UnionWith(db.AllObjects.Select(Function(o) o.mHandle))
            Return db
        End Function

        Private Function TableFor(db As Database, recordType As Type) As SymbolTable
            If GetType(BlockTableRecord).IsAssignableFrom(recordType) Then Return db.Blocks
            If GetType(LayerTableRecord).IsAssignableFrom(recordType) Then Return db.Layers
            If GetType(LinetypeTableRecord).IsAssignableFrom(recordType) Then Return db.Linetypes
            Return db.RegApps
        End Function

        ' Runs f; an error is reported with the file and line.
        Private Function Fail(Of T)(path As String, lineNumber As Integer, f As Func(Of T)) As T
            Try
                Return f()
            Catch ex As Exception
                Throw LineError(path, lineNumber, ex.Message, ex)
            End Try
        End Function

        ' An error in the given line of the file (the message starts with the file and line).
        Private Function LineError(path As String, lineNumber As Integer, message As String, Optional inner As Exception = Nothing) As FormatException
            Return New FormatException(path & " line " & lineNumber & ": " & message, inner)
        End Function

        ''' <summary>
        ''' The host program writes binary DWG through Database.SaveAs; this stub writes one text
        ''' line per object instead, leaves out any object whose line equals the default line stored
        ''' for its handle, and adds an ERASED record for each loaded handle that is erased or gone.
        ''' </summary>
        Public Sub Save(db As Database, path As String)
            Dim sb As New StringBuilder()
            For Each o In db.Objects
                Dim r = o.ToRecord()
                Dim line = r.ToLine()
                Dim def As String = Nothing
                If db.Defaults.TryGetValue(o.mHandle, def) AndAlso def = line Then Continue For
                Dim owner = o.mOwner.Target
                If TypeOf o Is AttributeReference Then
                    r.Fields.Insert(1, New KeyValuePair(Of String, String)("owner", o.mOwner.HandleValue.ToString("X")))
                ElseIf TypeOf o Is Entity AndAlso TypeOf owner Is BlockTableRecord AndAlso owner IsNot db.ModelSpace Then
                    Dim key = If(TypeOf o Is BlockReference, "inblock", "block")
                    r.Fields.Insert(1, New KeyValuePair(Of String, String)(key, CType(owner, BlockTableRecord).Name))
                End If
                sb.AppendLine(r.ToLine())
            Next
            Dim erased = db.ErasedAtLoad.Concat(db.AllObjects.Where(Function(o) o.mErased AndAlso db.LoadedHandles.Contains(o.mHandle)).Select(Function(o) o.mHandle)).
                Concat(db.LoadedHandles.Where(Function(h) db.Lookup(h) Is Nothing)).Distinct().OrderBy(Function(h) h)
            For Each h In erased
                sb.AppendLine("ERASED handle=" & h.ToString("X"))
            Next
            IO.File.WriteAllText(path, sb.ToString())
        End Sub

    End Module

End Namespace
