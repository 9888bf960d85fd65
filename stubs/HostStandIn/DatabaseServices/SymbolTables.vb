' Stand-in for the host CAD program's API (not the real library): symbol tables (blocks, layers, linetypes, registered applications) and their records.
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn

Namespace Autodesk.AutoCAD.DatabaseServices

    ' A table's records are the objects it owns; names compare without case.
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable

        Friend Function Records() As IEnumerable(Of SymbolTableRecord)
            Return Children().OfType(Of SymbolTableRecord)()
        End Function

        Friend Function Find(name As String) As ObjectId
            For Each r In Records()
                If String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) Then Return r.ObjectId
            Next
            Return ObjectId.Null
        End Function

        Public Function Has(key As String) As Boolean
            Return Not Find(key).IsNull
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim id = Find(key)
                ' An unknown name throws a KeyNotFoundException here, whereas AutoCAD's indexer
                ' throws its own runtime exception carrying the eKeyNotFound status.
                If id.IsNull Then Throw New KeyNotFoundException("eKeyNotFound: " & key)
                Return id
            End Get
        End Property

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If mDb Is Nothing Then Throw New InvalidOperationException("eNotInDatabase")
            If String.IsNullOrEmpty(value.Name) Then Throw New ArgumentException("eInvalidInput: a record needs a name")
            If Has(value.Name) Then Throw New ArgumentException("eDuplicateRecordName: " & value.Name)
            Return mDb.AddObject(value, ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records().Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    <DwgKind("BLOCKTABLE", DxfName:="TABLE")>
    Public NotInheritable Class BlockTable
        Inherits SymbolTable

        Friend Sub New()
        End Sub
    End Class

    <DwgKind("LAYERTABLE", DxfName:="TABLE")>
    Public NotInheritable Class LayerTable
        Inherits SymbolTable

        Friend Sub New()
        End Sub
    End Class

    <DwgKind("LTYPETABLE", DxfName:="TABLE")>
    Public NotInheritable Class LinetypeTable
        Inherits SymbolTable

        Friend Sub New()
        End Sub
    End Class

    <DwgKind("REGAPPTABLE", DxfName:="TABLE")>
    Public NotInheritable Class RegAppTable
        Inherits SymbolTable

        Friend Sub New()
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        Private mName As String = ""

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("name", mName)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mName = r.Str("name")
        End Sub
    End Class

    ' A block definition: its entities are the objects it owns (For Each gives their ids).
    <DwgKind("BLOCK", DxfName:="BLOCK_RECORD")>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable

        Friend Const ModelSpace As String = "*Model_Space"
        Private mOrigin As Point3d

        Public Sub New()
        End Sub

        Public Property Origin As Point3d
            Get
                Return mOrigin
            End Get
            Set(value As Point3d)
                mOrigin = value
            End Set
        End Property

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property

        Public ReadOnly Property Annotative As AnnotativeStates
            Get
                ' Always False in this stub, whatever the block is; in AutoCAD this gives the
                ' block definition's actual annotative state.
                Return AnnotativeStates.False
            End Get
        End Property

        Public Function AppendEntity(entity As Entity) As ObjectId
            If mDb Is Nothing Then Throw New InvalidOperationException("eNotInDatabase: the block is not in a database")
            If mDb.Layers.Find(entity.Layer).IsNull Then Throw New InvalidOperationException("eKeyNotFound: layer " & entity.Layer)
            Return mDb.AddObject(entity, ObjectId)
        End Function

        ''' <summary>
        ''' Both arguments are ignored here. The result holds just the block references whose
        ''' BlockTableRecord is this record. In AutoCAD, directOnly set to False also brings in
        ''' references that reach this block through other blocks.
        ''' </summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim res As New ObjectIdCollection()
            If mDb Is Nothing Then Return res
            Dim me1 = ObjectId
            For Each br In mDb.Objects.OfType(Of BlockReference)()
                If br.BlockTableRecord = me1 Then res.Add(br.ObjectId)
            Next
            Return res
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Children().Select(Function(o) o.ObjectId).ToList().GetEnumerator()
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("base", mOrigin)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mOrigin = r.Pt("base")
        End Sub
    End Class

    <DwgKind("LAYER")>
    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Private mColor As Colors.Color = DefaultColor()
        Private mFrozen As Boolean
        Private mPlottable As Boolean = True
        Private mLinetype As ObjectId
        Private mLineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Private mTransparency As Transparency = New Transparency(255)

        Public Sub New()
        End Sub

        Private Shared Function DefaultColor() As Colors.Color
            Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        End Function

        Public Property Color As Colors.Color
            Get
                Return mColor
            End Get
            Set(value As Colors.Color)
                mColor = value
            End Set
        End Property

        Public Property IsFrozen As Boolean
            Get
                Return mFrozen
            End Get
            Set(value As Boolean)
                mFrozen = value
            End Set
        End Property

        Public Property IsPlottable As Boolean
            Get
                Return mPlottable
            End Get
            Set(value As Boolean)
                mPlottable = value
            End Set
        End Property

        Public Property LinetypeObjectId As ObjectId
            Get
                Return mLinetype
            End Get
            Set(value As ObjectId)
                mLinetype = value
            End Set
        End Property

        Public Property LineWeight As LineWeight
            Get
                Return mLineWeight
            End Get
            Set(value As LineWeight)
                mLineWeight = value
            End Set
        End Property

        Public Property Transparency As Transparency
            Get
                Return mTransparency
            End Get
            Set(value As Transparency)
                mTransparency = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            If mColor.ToString() <> "7" Then r.Put("color", mColor.ToString())
            If mFrozen Then r.Put("frozen", True)
            If Not mPlottable Then r.Put("plot", False)
            If Not mLinetype.IsNull Then r.Put("ltype", mLinetype)
            If mLineWeight <> LineWeight.ByLineWeightDefault Then r.Put("lweight", CInt(mLineWeight))
            If mTransparency.Alpha <> 255 Then r.Put("alpha", CInt(mTransparency.Alpha))
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mColor = If(r.Has("color"), Colors.Color.Parse(r.Str("color")), DefaultColor())
            mFrozen = r.Bool("frozen")
            mPlottable = r.Bool("plot", True)
            mLinetype = r.Ref("ltype")
            mLineWeight = CType(r.Int("lweight", CInt(LineWeight.ByLineWeightDefault)), LineWeight)
            mTransparency = New Transparency(CByte(r.Int("alpha", 255)))
        End Sub
    End Class

    <DwgKind("LTYPE")>
    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord

        Friend Sub New()
        End Sub
    End Class

    <DwgKind("REGAPP", DxfName:="APPID")>
    Public Class RegAppTableRecord
        Inherits SymbolTableRecord

        Public Sub New()
        End Sub
    End Class

End Namespace
