' Stand-in for the host CAD program's API (not the real library): the COM interop interfaces (plain .NET interfaces here) and the classes behind them.
'
' There is no COM: AcadObject / GetAcadDocument hand out instances of the classes at the end of
' this file, which work directly on the same database as the .NET objects (each change is recorded
' in the database's top transaction, if one is open, like any other write).
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports Civil = Autodesk.Civil.DatabaseServices

Namespace Autodesk.AutoCAD.Interop.Common

    Public Interface AcadEntity
        Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object)
    End Interface

    Public Interface AcadAttributeReference
        Inherits AcadEntity
        ReadOnly Property TagString As String
        Property TextString As String
    End Interface

    Public Interface AcadBlockReference
        Inherits AcadEntity
        Function GetAttributes() As Object
    End Interface

    Public Interface AcadModelSpace
        Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, Zscale As Double, Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference
    End Interface

End Namespace

Namespace Autodesk.AutoCAD.Interop

    Public Interface AcadDocument
        ReadOnly Property ModelSpace As AcadModelSpace
    End Interface

End Namespace

Namespace Autodesk.AECC.Interop.Land

    Public Enum AeccBoundaryType
        ''' <summary>
        ''' Only the data-clip member exists in this stub; the Civil 3D enumeration also has outer,
        ''' hide and show boundary types.
        ''' </summary>
        aeccBoundaryDataClip = 4
    End Enum

    Public Enum AeccDeleteDefinitionFromType
        aeccDeleteDefinitionFromTypeModel = 1
        aeccDeleteDefinitionFromTypeBoth = 3
    End Enum

    Public Interface AeccProfile
        Function ElevationAt(Station As Double) As Double
    End Interface

    Public Interface AeccSampleLine
        ReadOnly Property Station As Double
    End Interface

    Public Interface AeccSurfaceBoundaries
        ReadOnly Property Count As Integer
        Sub Add(pEntity As AcadEntity, Name As String, BoundaryType As AeccBoundaryType, NonDestructive As Boolean, MidOrdinateDistance As Double)
        Sub Remove(Index As Integer, DeleteFrom As AeccDeleteDefinitionFromType)
    End Interface

    Public Interface AeccVolumeSurfaceStatistics
        ReadOnly Property CutVolume As Double
        ReadOnly Property FillVolume As Double
        ReadOnly Property NetVolume As Double
    End Interface

    Public Interface AeccTinVolumeSurface
        ReadOnly Property Boundaries As AeccSurfaceBoundaries
        ReadOnly Property Statistics As AeccVolumeSurfaceStatistics
        Sub Update()
    End Interface

End Namespace

Namespace HostStandIn

    ' COM view of any entity (the object itself when it is not in a database).
    Friend Class ComEntity
        Implements AcadEntity

        Private ReadOnly mId As AcDb.ObjectId
        Private ReadOnly mEntity As AcDb.Entity

        Friend Sub New(ent As AcDb.Entity)
            mId = ent.ObjectId
            If mId.IsNull Then mEntity = ent
        End Sub

        Friend ReadOnly Property Entity As AcDb.Entity
            Get
                If mId.IsNull Then Return mEntity
                Return CType(mId.GetObject(AcDb.OpenMode.ForRead), AcDb.Entity)
            End Get
        End Property

        Friend Function Write() As AcDb.Entity
            If mId.IsNull Then Return mEntity
            Return CType(mId.GetObject(AcDb.OpenMode.ForWrite), AcDb.Entity)
        End Function

        ' Minimum and maximum corner as Double(2) arrays.
        Public Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object) Implements AcadEntity.GetBoundingBox
            Dim e = Entity.GeometricExtents
            MinPoint = e.MinPoint.ToArray()
            MaxPoint = e.MaxPoint.ToArray()
        End Sub
    End Class

    Friend Class ComAttributeReference
        Inherits ComEntity
        Implements AcadAttributeReference

        Friend Sub New(att As AcDb.AttributeReference)
            MyBase.New(att)
        End Sub

        Public ReadOnly Property TagString As String Implements AcadAttributeReference.TagString
            Get
                Return CType(Entity, AcDb.AttributeReference).Tag
            End Get
        End Property

        Public Property TextString As String Implements AcadAttributeReference.TextString
            Get
                Return CType(Entity, AcDb.AttributeReference).TextString
            End Get
            Set(value As String)
                CType(Write(), AcDb.AttributeReference).TextString = value
            End Set
        End Property
    End Class

    Friend Class ComBlockReference
        Inherits ComEntity
        Implements AcadBlockReference

        Friend Sub New(br As AcDb.BlockReference)
            MyBase.New(br)
        End Sub

        Public Function GetAttributes() As Object Implements AcadBlockReference.GetAttributes
            Dim res As New List(Of Object)
            For Each id As AcDb.ObjectId In CType(Entity, AcDb.BlockReference).AttributeCollection
                res.Add(New ComAttributeReference(CType(id.GetObject(AcDb.OpenMode.ForRead), AcDb.AttributeReference)))
            Next
            Return res.ToArray()
        End Function
    End Class

    Friend Class ComModelSpace
        Implements AcadModelSpace

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(db As AcDb.Database)
            mDb = db
        End Sub

        ' A block reference in model space with an attribute reference for every non-constant
        ' attribute definition of the block (like the .NET insert).
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, Zscale As Double, Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference Implements AcadModelSpace.InsertBlock
            Dim c = CType(InsertionPoint, Double())
            ' Name is only looked up among the block definitions already in the database, and an
            ' unknown name throws ArgumentException; the AutoCAD COM InsertBlock also accepts a
            ' drawing file path and inserts that file as a block. Password is ignored in this
            ' stub.
            Dim blockId = mDb.Blocks.Find(Name)
            If blockId.IsNull Then Throw New ArgumentException("Unknown block '" & Name & "'.")
            Dim br As New AcDb.BlockReference(New Point3d(c(0), c(1), If(c.Length > 2, c(2), 0)), blockId) With {
                .ScaleFactors = New Scale3d(Xscale, Yscale, Zscale), .Rotation = Rotation}
            mDb.ModelSpace.AppendEntity(br)
            For Each id As AcDb.ObjectId In CType(blockId.Target, AcDb.BlockTableRecord)
                Dim def = TryCast(id.Target, AcDb.AttributeDefinition)
                If def Is Nothing OrElse def.Constant Then Continue For
                Dim att As New AcDb.AttributeReference()
                att.SetAttributeFromBlock(def, br.BlockTransform)
                br.AttributeCollection.AppendAttribute(att)
            Next
            Return New ComBlockReference(br)
        End Function
    End Class

    ' The COM document (found and made by Document.GetAcadDocument).
    Friend Class ComDocument
        Implements AcadDocument

        Private ReadOnly mDb As AcDb.Database

        Friend Sub New(doc As Autodesk.AutoCAD.ApplicationServices.Document)
            mDb = doc.Database
        End Sub

        Public ReadOnly Property ModelSpace As AcadModelSpace Implements AcadDocument.ModelSpace
            Get
                Return New ComModelSpace(mDb)
            End Get
        End Property
    End Class

    Friend Class ComProfile
        Implements AeccProfile

        Private ReadOnly mId As AcDb.ObjectId

        Friend Sub New(id As AcDb.ObjectId)
            mId = id
        End Sub

        Public Function ElevationAt(Station As Double) As Double Implements AeccProfile.ElevationAt
            Return CType(mId.GetObject(AcDb.OpenMode.ForRead), Civil.Profile).ElevationAt(Station)
        End Function
    End Class

    Friend Class ComSampleLine
        Implements AeccSampleLine

        Private ReadOnly mId As AcDb.ObjectId

        Friend Sub New(id As AcDb.ObjectId)
            mId = id
        End Sub

        Public ReadOnly Property Station As Double Implements AeccSampleLine.Station
            Get
                Return CType(mId.GetObject(AcDb.OpenMode.ForRead), Civil.SampleLine).Station
            End Get
        End Property
    End Class

    Friend Class ComTinVolumeSurface
        Implements AeccTinVolumeSurface, AeccSurfaceBoundaries, AeccVolumeSurfaceStatistics

        Private ReadOnly mId As AcDb.ObjectId

        Friend Sub New(id As AcDb.ObjectId)
            mId = id
        End Sub

        Private Function Surf(mode As AcDb.OpenMode) As Civil.TinVolumeSurface
            Return CType(mId.GetObject(mode), Civil.TinVolumeSurface)
        End Function

        Public ReadOnly Property Boundaries As AeccSurfaceBoundaries Implements AeccTinVolumeSurface.Boundaries
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Statistics As AeccVolumeSurfaceStatistics Implements AeccTinVolumeSurface.Statistics
            Get
                Return Me
            End Get
        End Property

        Public Sub Update() Implements AeccTinVolumeSurface.Update
            Surf(AcDb.OpenMode.ForRead).Update()
        End Sub

        Public ReadOnly Property Count As Integer Implements AeccSurfaceBoundaries.Count
            Get
                Return Surf(AcDb.OpenMode.ForRead).Boundaries.Count
            End Get
        End Property

        ' The boundary is a copy of the closed curve's plan vertices (a data clip).
        Public Sub Add(pEntity As AcadEntity, Name As String, BoundaryType As AeccBoundaryType, NonDestructive As Boolean, MidOrdinateDistance As Double) Implements AeccSurfaceBoundaries.Add
            ' BoundaryType, NonDestructive and MidOrdinateDistance are ignored in this stub. Every
            ' boundary is stored as a copy of the curve's plan vertices, and only the last one
            ' added clips the surface. Civil 3D applies each boundary by its type and uses the
            ' other two arguments for curves with arcs.
            Dim c = TryCast(CType(pEntity, ComEntity).Entity, AcDb.Curve)
            If c Is Nothing Then Throw New ArgumentException("A boundary must be a curve.")
            Dim s = Surf(AcDb.OpenMode.ForWrite)
            s.BoundaryNames.Add(Name)
            s.Boundaries.Add(c.Pts().Select(Function(p) New Point2d(p.X, p.Y)).ToList())
        End Sub

        Public Sub Remove(Index As Integer, DeleteFrom As AeccDeleteDefinitionFromType) Implements AeccSurfaceBoundaries.Remove
            ' DeleteFrom is ignored in this stub, which simply drops the name and vertex list at
            ' Index.
            Dim s = Surf(AcDb.OpenMode.ForWrite)
            s.BoundaryNames.RemoveAt(Index)
            s.Boundaries.RemoveAt(Index)
        End Sub

        Public ReadOnly Property CutVolume As Double Implements AeccVolumeSurfaceStatistics.CutVolume
            Get
                Return Surf(AcDb.OpenMode.ForRead).Statistics()(0)
            End Get
        End Property

        Public ReadOnly Property FillVolume As Double Implements AeccVolumeSurfaceStatistics.FillVolume
            Get
                Return Surf(AcDb.OpenMode.ForRead).Statistics()(1)
            End Get
        End Property

        ' Fill minus cut.
        Public ReadOnly Property NetVolume As Double Implements AeccVolumeSurfaceStatistics.NetVolume
            Get
                Dim s = Surf(AcDb.OpenMode.ForRead).Statistics()
                Return s(1) - s(0)
            End Get
        End Property
    End Class

End Namespace
