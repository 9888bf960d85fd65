' Stand-in for the host CAD program's API (not the real library): the editor with its prompts, selection sets and selection filters.
'
' Answer protocol: every prompt writes its message to HostConsole.Output, reads the next line of
' HostConsole.Input and echoes that line after the message (end of input echoes "*Cancel*").
'   entity (GetEntity)   a handle in hex, e.g. "2A", optionally followed by "@x,y[,z]" for the picked
'                        point; without it the picked point is the start point of a curve, the
'                        insertion point of a block reference, else the origin. An unknown handle or
'                        an entity of a class the options do not allow writes a message (the reject
'                        message) and asks again.
'   point (GetPoint)     "x,y[,z]" (invariant culture, z defaults to 0); other text asks again.
'   selection            handles separated by spaces or commas, or "ALL" for every entity passing the
'   (GetSelection)       filter; named entities failing the filter are dropped; an unknown handle
'                        asks again. An empty selection gives Status Error and Value Nothing.
'   number / text        GetDouble: a number (invariant culture); GetInteger: a whole number; GetString: the text (up to the first
'                        space unless AllowSpaces).
'   empty line = Enter   GetEntity / GetPoint: None when AllowNone, else Cancel; GetSelection: Error;
'                        GetDouble / GetInteger / GetString: the default value when UseDefaultValue, else Cancel
'                        (GetString without default: OK with "").
'   "CANCEL" or end of input = Esc: Cancel.
' Selection (GetSelection, SelectAll, ALL) runs over the live entities owned by a layout (model or
' paper space) of the active document's database, in handle order.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None
        OK
        Cancel
        [Error]
    End Enum

    Public MustInherit Class PromptOptions
        Friend Message As String

        Protected Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend RejectMessage As String = ""
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowNone As Boolean

        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub

        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            ' This stub does not check the order of calls, whereas AutoCAD throws when a class is
            ' added before SetRejectMessage has been called.
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub

        Friend Function IsAllowed(obj As DBObject) As Boolean
            Return Allowed.Count = 0 OrElse Allowed.Any(Function(a) If(a.Value, obj.GetType() Is a.Key, a.Key.IsInstanceOfType(obj)))
        End Function
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowNone As Boolean
        Public Property UseBasePoint As Boolean
        ' Only the rubber band of an interactive pick starts there; the typed answer is the point itself.
        Public Property BasePoint As Point3d
    End Class

    Public Class PromptNumericalOptions
        Inherits PromptOptions

        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property DefaultValue As Double
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property DefaultValue As Integer
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Property AllowSpaces As Boolean
        Public Property DefaultValue As String = ""
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select objects: "
        Public Property MessageForRemoval As String = "Remove objects: "
        ''' <summary>
        ''' This stub never reads this flag: GetSelection keeps a handle named twice only once. In
        ''' AutoCAD, setting it lets the same object enter the set more than once.
        ''' </summary>
        Public Property AllowDuplicates As Boolean
    End Class

    Public Class PromptResult
        Private ReadOnly _status As PromptStatus
        Private ReadOnly _text As String

        Friend Sub New(status As PromptStatus, Optional text As String = "")
            _status = status
            _text = text
        End Sub

        Public ReadOnly Property Status As PromptStatus
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property StringResult As String
            Get
                Return _text
            End Get
        End Property
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Private ReadOnly _id As ObjectId
        Private ReadOnly _picked As Point3d

        Friend Sub New(status As PromptStatus, id As ObjectId, picked As Point3d)
            MyBase.New(status)
            _id = id
            _picked = picked
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property PickedPoint As Point3d
            Get
                Return _picked
            End Get
        End Property
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Private ReadOnly _value As Point3d

        Friend Sub New(status As PromptStatus, value As Point3d)
            MyBase.New(status)
            _value = value
        End Sub

        Public ReadOnly Property Value As Point3d
            Get
                Return _value
            End Get
        End Property
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Private ReadOnly _value As Double

        Friend Sub New(status As PromptStatus, value As Double)
            MyBase.New(status)
            _value = value
        End Sub

        Public ReadOnly Property Value As Double
            Get
                Return _value
            End Get
        End Property
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Private ReadOnly _value As Integer

        Friend Sub New(status As PromptStatus, value As Integer)
            MyBase.New(status)
            _value = value
        End Sub

        Public ReadOnly Property Value As Integer
            Get
                Return _value
            End Get
        End Property
    End Class

    Public Class PromptSelectionResult
        Private ReadOnly _status As PromptStatus
        Private ReadOnly _value As SelectionSet

        ' An empty set gives Status Error and Value Nothing.
        Friend Sub New(status As PromptStatus, Optional ids As IEnumerable(Of ObjectId) = Nothing)
            If status = PromptStatus.OK AndAlso (ids Is Nothing OrElse Not ids.Any()) Then status = PromptStatus.Error
            _status = status
            If status = PromptStatus.OK Then _value = New SelectionSet(ids)
        End Sub

        Public ReadOnly Property Status As PromptStatus
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property Value As SelectionSet
            Get
                Return _value
            End Get
        End Property
    End Class

    Public Class SelectedObject
        Private ReadOnly _id As ObjectId

        Friend Sub New(id As ObjectId)
            _id = id
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return _id
            End Get
        End Property
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Friend ReadOnly Items As List(Of SelectedObject)

        Friend Sub New(ids As IEnumerable(Of ObjectId))
            Items = ids.Select(Function(id) New SelectedObject(id)).ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return Items(index)
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return Items.Select(Function(s) s.ObjectId).ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Delegate Sub SelectionAddedEventHandler(sender As Object, e As SelectionAddedEventArgs)

    Public Class SelectionAddedEventArgs
        Inherits EventArgs
        Private ReadOnly _selection As SelectionSet
        Private ReadOnly _added As SelectionSet

        Friend Sub New(selection As SelectionSet, added As SelectionSet)
            _selection = selection
            _added = added
        End Sub

        Public ReadOnly Property Selection As SelectionSet
            Get
                Return _selection
            End Get
        End Property

        Public ReadOnly Property AddedObjects As SelectionSet
            Get
                Return _added
            End Get
        End Property

        ' Takes the index-th added object out of the selection being made.
        Public Sub Remove(index As Integer)
            Dim id = _added.Items(index).ObjectId
            _added.Items.RemoveAt(index)
            _selection.Items.RemoveAll(Function(s) s.ObjectId = id)
        End Sub
    End Class

    ' Group codes: 0 DXF name, 2 block name of an INSERT, 8 layer, 410 "Model" (owned by model space),
    ' 1001 carries xdata of that application. Each value is a comma list of alternatives with * and ?
    ' wildcards, matched case-insensitively; all entries of the filter must match.
    Public NotInheritable Class SelectionFilter
        Private ReadOnly _values As TypedValue()

        Public Sub New(value As TypedValue())
            _values = value
        End Sub

        Friend Function Matches(ent As Entity) As Boolean
            For Each tv In _values
                Dim pattern = CStr(tv.Value)
                Dim ok As Boolean
                Select Case CInt(tv.TypeCode)
                    Case 0
                        ok = WildMatch(ent.ObjectId.ObjectClass.DxfName, pattern)
                    Case 2
                        Dim br = TryCast(ent, BlockReference)
                        ok = br IsNot Nothing AndAlso WildMatch(br.Name, pattern)
                    Case 8
                        ok = WildMatch(ent.Layer, pattern)
                    Case 410
                        ok = WildMatch(If(HostSelection.InModelSpace(ent), "Model", "Layout"), pattern)
                    Case 1001
                        Dim xd = ent.XData
                        ok = xd IsNot Nothing AndAlso xd.AsArray().Any(Function(x) CInt(x.TypeCode) = 1001 AndAlso WildMatch(CStr(x.Value), pattern))
                    Case Else
                        ' Only the five group codes above are understood. AutoCAD filters also
                        ' accept other codes, including the -4 logical operators, which throw
                        ' here.
                        Throw New NotSupportedException("Selection filter group code " & tv.TypeCode & " is not supported by the host stand-in.")
                End Select
                If Not ok Then Return False
            Next
            Return True
        End Function

        Private Shared Function WildMatch(text As String, patterns As String) As Boolean
            For Each p In patterns.Split(","c)
                Dim rx = "^" & Regex.Escape(p.Trim()).Replace("\*", ".*").Replace("\?", ".") & "$"
                If Regex.IsMatch(If(text, ""), rx, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant) Then Return True
            Next
            Return False
        End Function
    End Class

    Public NotInheritable Class Editor
        Private ReadOnly _doc As Document
        Private _implied As ObjectId() = {}

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return _doc
            End Get
        End Property

        Public Event SelectionAdded As SelectionAddedEventHandler

        Public Sub WriteMessage(message As String)
            HostConsole.Output.Write(message)
        End Sub

        ''' <summary>
        ''' Empty in this stub; in AutoCAD this shows the command prompt again.
        ''' </summary>
        Public Sub PostCommandPrompt()
        End Sub

        ' Writes the prompt, reads and echoes one answer line. Returns Nothing for Esc ("CANCEL" or
        ' end of input), "" for Enter, else the trimmed line.
        Private Function Ask(message As String) As String
            Dim out = HostConsole.Output
            out.Write(message)
            Dim line = HostConsole.Input.ReadLine()
            out.WriteLine(If(line, "*Cancel*"))
            If line Is Nothing Then Return Nothing
            line = line.Trim()
            If String.Equals(line, "CANCEL", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return line
        End Function

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, ObjectId.Null, Point3d.Origin)
                If line = "" Then Return New PromptEntityResult(If(options.AllowNone, PromptStatus.None, PromptStatus.Cancel), ObjectId.Null, Point3d.Origin)
                Dim at = line.IndexOf("@"c)
                Dim handleText = If(at < 0, line, line.Substring(0, at)).Trim()
                Dim ent = HostSelection.FindEntity(_doc.Database, handleText)
                Dim picked As Point3d
                If ent Is Nothing Then
                    HostConsole.Output.WriteLine("No entity with handle '" & handleText & "'.")
                ElseIf Not options.IsAllowed(ent) Then
                    HostConsole.Output.WriteLine(options.RejectMessage)
                ElseIf at >= 0 AndAlso Not HostSelection.TryParsePoint(line.Substring(at + 1), picked) Then
                    HostConsole.Output.WriteLine("Invalid point '" & line.Substring(at + 1) & "'.")
                Else
                    If at < 0 Then picked = HostSelection.DefaultPick(ent)
                    Return New PromptEntityResult(PromptStatus.OK, ent.ObjectId, picked)
                End If
            Loop
        End Function

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, Point3d.Origin)
                If line = "" Then Return New PromptPointResult(If(options.AllowNone, PromptStatus.None, PromptStatus.Cancel), Point3d.Origin)
                Dim p As Point3d
                If HostSelection.TryParsePoint(line, p) Then Return New PromptPointResult(PromptStatus.OK, p)
                HostConsole.Output.WriteLine("Invalid point '" & line & "'.")
            Loop
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, 0)
                If line = "" Then
                    If options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, options.DefaultValue)
                    Return New PromptDoubleResult(PromptStatus.Cancel, 0)
                End If
                Dim v As Double
                If Not Double.TryParse(line, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                    HostConsole.Output.WriteLine("Invalid number '" & line & "'.")
                ElseIf v = 0 AndAlso Not options.AllowZero Then
                    HostConsole.Output.WriteLine("Zero is not allowed.")
                ElseIf v < 0 AndAlso Not options.AllowNegative Then
                    HostConsole.Output.WriteLine("A negative value is not allowed.")
                Else
                    Return New PromptDoubleResult(PromptStatus.OK, v)
                End If
            Loop
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim line = Ask(options.Message)
                If line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel, 0)
                If line = "" Then
                    If options.UseDefaultValue Then Return New PromptIntegerResult(PromptStatus.OK, options.DefaultValue)
                    Return New PromptIntegerResult(PromptStatus.Cancel, 0)
                End If
                Dim v As Integer
                If Not Integer.TryParse(line, NumberStyles.Integer, CultureInfo.InvariantCulture, v) Then
                    HostConsole.Output.WriteLine("Invalid integer '" & line & "'.")
                ElseIf v = 0 AndAlso Not options.AllowZero Then
                    HostConsole.Output.WriteLine("Zero is not allowed.")
                ElseIf v < 0 AndAlso Not options.AllowNegative Then
                    HostConsole.Output.WriteLine("A negative value is not allowed.")
                Else
                    Return New PromptIntegerResult(PromptStatus.OK, v)
                End If
            Loop
        End Function

        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line = Ask(options.Message)
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel)
            If line = "" AndAlso options.UseDefaultValue Then Return New PromptResult(PromptStatus.OK, options.DefaultValue)
            If Not options.AllowSpaces AndAlso line.Contains(" "c) Then line = line.Substring(0, line.IndexOf(" "c))
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return New PromptSelectionResult(PromptStatus.OK, HostSelection.Candidates(_doc.Database).Where(Function(e) filter.Matches(e)).Select(Function(e) e.ObjectId).ToList())
        End Function

        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Do
                Dim line = Ask(options.MessageForAdding)
                If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel)
                If line = "" Then Return New PromptSelectionResult(PromptStatus.Error)
                Dim ents As New List(Of Entity)
                Dim bad As String = Nothing
                If String.Equals(line, "ALL", StringComparison.OrdinalIgnoreCase) Then
                    ents.AddRange(HostSelection.Candidates(_doc.Database))
                Else
                    For Each h In line.Split({" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                        Dim ent = HostSelection.FindEntity(_doc.Database, h)
                        If ent Is Nothing Then bad = h : Exit For
                        If Not ents.Contains(ent) Then ents.Add(ent)
                    Next
                End If
                If bad IsNot Nothing Then
                    HostConsole.Output.WriteLine("No entity with handle '" & bad & "'.")
                    Continue Do
                End If
                Dim ids = ents.Where(Function(e) filter.Matches(e)).Select(Function(e) e.ObjectId).ToList()
                HostConsole.Output.WriteLine(ids.Count & " found" & If(ids.Count < ents.Count, ", " & (ents.Count - ids.Count) & " filtered out", ""))
                If ids.Count > 0 Then
                    Dim sel As New SelectionSet(ids)
                    RaiseEvent SelectionAdded(Me, New SelectionAddedEventArgs(sel, New SelectionSet(ids)))
                    ids = sel.GetObjectIds().ToList()
                End If
                Return New PromptSelectionResult(PromptStatus.OK, ids)
            Loop
        End Function

        Public Function SelectImplied() As PromptSelectionResult
            Return New PromptSelectionResult(PromptStatus.OK, _implied)
        End Function

        ' The document's ImpliedSelectionChanged is raised when the set of ids differs from before.
        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            Dim old = _implied
            _implied = If(selectedObjects, {}).ToArray()
            If old.Length <> _implied.Length OrElse old.Except(_implied).Any() Then _doc.OnImpliedSelectionChanged()
        End Sub
    End Class

End Namespace

Namespace HostStandIn

    ' Entity look-up and answer parsing for the editor prompts.
    Friend Module HostSelection

        ' Live entities owned by a layout (model or paper space), in handle order.
        Friend Function Candidates(db As Database) As IEnumerable(Of Entity)
            Return db.Objects.OfType(Of Entity)().Where(Function(e) InLayout(e)).OrderBy(Function(e) e.Handle.Value).ToList()
        End Function

        ' A live entity of a layout by its handle in hex, or Nothing.
        Friend Function FindEntity(db As Database, hex As String) As Entity
            Dim h As Long
            If Not Long.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, h) Then Return Nothing
            Dim ent = TryCast(db.Lookup(h), Entity)
            If ent Is Nothing OrElse ent.IsErased OrElse Not InLayout(ent) Then Return Nothing
            Return ent
        End Function

        Friend Function InLayout(ent As Entity) As Boolean
            Dim owner = TryCast(ent.mOwner.Target, BlockTableRecord)
            Return owner IsNot Nothing AndAlso owner.IsLayout
        End Function

        Friend Function InModelSpace(ent As Entity) As Boolean
            Return ent.mOwner = ent.Database.ModelSpace.ObjectId
        End Function

        Friend Function DefaultPick(ent As Entity) As Point3d
            If TypeOf ent Is Curve AndAlso DirectCast(ent, Curve).Pts().Count > 0 Then Return DirectCast(ent, Curve).StartPoint
            If TypeOf ent Is BlockReference Then Return DirectCast(ent, BlockReference).Position
            Return ent.ExtentPoints().DefaultIfEmpty(Point3d.Origin).First()
        End Function

        ' "x,y[,z]" in invariant culture.
        Friend Function TryParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts = text.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

    End Module

End Namespace
