' Stand-in for the host CAD program's API (not the real library): AEC/Civil base classes, the Civil document and its collections.
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Aec.DatabaseServices

    ' AEC entities are curves through their plan geometry (Pts of the subclass; none by default).
    Public MustInherit Class Entity
        Inherits AcDb.Curve

        ' A new, non-database lightweight polyline through the same vertices (parameter = vertex index).
        Public ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Return NewLike(Pts(), IsClosedPath)
            End Get
        End Property

        Friend Overrides Function NewLike(pts As List(Of Point3d), closed As Boolean) As AcDb.Curve
            Dim c As New AcDb.Polyline()
            c.SetPts(pts)
            c.Closed = closed
            Return c
        End Function
    End Class

    ' An AEC object that is no Civil object (the drawing's AEC settings): its handle and XData only.
    <DwgKind("AECOBJECT", DxfName:="AEC_VARS_DWG_SETUP")>
    Public NotInheritable Class DBObject
        Inherits AcDb.DBObject

        Friend Sub New()
        End Sub
    End Class

End Namespace

Namespace HostStandIn

    Friend Module CivilIds
        ' Ids of the live objects of class T in the database, in handle order.
        Friend Function [Of](Of T As AcDb.DBObject)(db As AcDb.Database) As List(Of AcDb.ObjectId)
            Return db.Objects.OfType(Of T)().OrderBy(Function(o) o.Handle.Value).Select(Function(o) o.ObjectId).ToList()
        End Function
    End Module

End Namespace

' Imported by src but unused (they hold no types, so the import only meets BC40056).
Namespace Autodesk.Aec.PropertyData.DatabaseServices
End Namespace

Namespace Autodesk.Aec.Land.DatabaseServices
End Namespace

Namespace Autodesk.Civil

    Public Enum SurfaceExtractionSettingsType
        Plan = 0
    End Enum

    ' A text property of a Civil style; Value reads and writes the owner's stored text.
    Public Class PropertyMText
        Private ReadOnly mGet As Func(Of String)
        Private ReadOnly mSet As Action(Of String)

        Friend Sub New(getter As Func(Of String), setter As Action(Of String))
            mGet = getter
            mSet = setter
        End Sub

        Public Property Value As String
            Get
                Return mGet()
            End Get
            Set(value As String)
                mSet(value)
            End Set
        End Property
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    ' Named Civil objects that are not entities (point groups, styles).
    Public MustInherit Class DBObject
        Inherits AcDb.DBObject

        Private mName As String = ""

        Public Property Name As String
            Get
                Return mName
            End Get
            Friend Set(value As String)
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

    ' Named Civil entities.
    Public MustInherit Class Entity
        Inherits Autodesk.Aec.DatabaseServices.Entity

        Private mName As String = ""

        Public Property Name As String
            Get
                Return mName
            End Get
            Friend Set(value As String)
                mName = value
            End Set
        End Property

        ' Other objects of the same database of type T whose reference field (read by refOf) is this object.
        Friend Function Dependents(Of T As AcDb.DBObject)(refOf As Func(Of T, AcDb.ObjectId)) As List(Of T)
            If Database Is Nothing Then Return New List(Of T)
            Dim me1 = ObjectId
            Return Database.Objects.OfType(Of T)().Where(Function(o) refOf(o) = me1).ToList()
        End Function

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            If mName <> "" Then r.Put("name", mName)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mName = r.Str("name")
        End Sub
    End Class

    Public MustInherit Class Feature
        Inherits Entity
    End Class

    Public MustInherit Class GeoEntity
        Inherits Entity
    End Class

    Public NotInheritable Class CorridorCollection
        Implements IEnumerable

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CivilIds.Of(Of Corridor)(mDb).GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class PointGroupCollection
        Implements IEnumerable

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CivilIds.Of(Of PointGroup)(mDb).GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class CogoPointCollection
        Implements IEnumerable

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        ' A new COGO point in model space; its number is the next free one.
        Public Function Add(location As Point3d, useNextPointNumber As Boolean) As AcDb.ObjectId
            Dim p As New CogoPoint()
            ' This stub ignores useNextPointNumber and always numbers the new point one above the
            ' highest existing number (1 when the drawing has none); in Civil 3D that argument
            ' chooses how the new point's number is taken.
            p.Init(location, mDb.Objects.OfType(Of CogoPoint)().Select(Function(c) c.Number).DefaultIfEmpty(0).Max() + 1)
            Return mDb.ModelSpace.AppendEntity(p)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CivilIds.Of(Of CogoPoint)(mDb).GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices.Styles

    Public NotInheritable Class PointStyleCollection
        Implements IEnumerable

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CivilIds.Of(Of PointStyle)(mDb).GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class StylesRoot
        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        Public ReadOnly Property PointStyles As PointStyleCollection
            Get
                Return New PointStyleCollection(mDb)
            End Get
        End Property
    End Class

    ' Point marker style: a name and the marker size.
    <DwgKind("POINTSTYLE", DxfName:="AECC_POINT_STYLE")>
    Public NotInheritable Class PointStyle
        Inherits DBObject

        Private mSize As Double = 1

        Friend Sub New()
        End Sub

        Public Property MarkerSize As Double
            Get
                Return mSize
            End Get
            Set(value As Double)
                mSize = value
            End Set
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("size", mSize)
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mSize = r.Dbl("size", 1)
        End Sub
    End Class

    ' Label style: a name and its text components (one for each text= field, in order).
    <DwgKind("LABELSTYLE", DxfName:="AECC_LABEL_STYLE")>
    Public NotInheritable Class LabelStyle
        Inherits DBObject

        Private mTexts As New List(Of String)

        Friend Sub New()
        End Sub

        Public ReadOnly Property TextComponents As LabelStyleTextComponentCollection
            Get
                Return New LabelStyleTextComponentCollection(Enumerable.Range(0, mTexts.Count).Select(Function(i) New LabelStyleTextComponent(mTexts, i)).ToList())
            End Get
        End Property

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            For Each t In mTexts
                r.Put("text", t)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            mTexts = r.All("text")
        End Sub
    End Class

    Public NotInheritable Class LabelStyleTextComponentCollection
        Implements IEnumerable

        Private ReadOnly mItems As List(Of LabelStyleTextComponent)

        Friend Sub New(items As List(Of LabelStyleTextComponent))
            mItems = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    ' One text of a label style; its Contents read and write the style's stored text.
    Public NotInheritable Class LabelStyleTextComponent
        Private ReadOnly mTexts As List(Of String)
        Private ReadOnly mIndex As Integer

        Friend Sub New(texts As List(Of String), index As Integer)
            mTexts = texts
            mIndex = index
        End Sub

        Public ReadOnly Property Contents As PropertyMText
            Get
                Return New PropertyMText(Function() mTexts(mIndex), Sub(v) mTexts(mIndex) = v)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Civil.ApplicationServices

    Public NotInheritable Class CivilApplication
        Private Sub New()
        End Sub

        ' The Civil view of the active document (Nothing when there is none).
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then Return Nothing
                Return New CivilDocument(doc.Database)
            End Get
        End Property
    End Class

    Public NotInheritable Class CivilDocument
        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        Public Function GetAlignmentIds() As AcDb.ObjectIdCollection
            Return New AcDb.ObjectIdCollection(CivilIds.Of(Of Autodesk.Civil.DatabaseServices.Alignment)(mDb).ToArray())
        End Function

        Public Function GetSurfaceIds() As AcDb.ObjectIdCollection
            Return New AcDb.ObjectIdCollection(CivilIds.Of(Of Autodesk.Civil.DatabaseServices.Surface)(mDb).ToArray())
        End Function

        Public ReadOnly Property CorridorCollection As Autodesk.Civil.DatabaseServices.CorridorCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.CorridorCollection(mDb)
            End Get
        End Property

        Public ReadOnly Property CogoPoints As Autodesk.Civil.DatabaseServices.CogoPointCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.CogoPointCollection(mDb)
            End Get
        End Property

        Public ReadOnly Property PointGroups As Autodesk.Civil.DatabaseServices.PointGroupCollection
            Get
                Return New Autodesk.Civil.DatabaseServices.PointGroupCollection(mDb)
            End Get
        End Property

        Public ReadOnly Property Styles As Autodesk.Civil.DatabaseServices.Styles.StylesRoot
            Get
                Return New Autodesk.Civil.DatabaseServices.Styles.StylesRoot(mDb)
            End Get
        End Property
    End Class

End Namespace
