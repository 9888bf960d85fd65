' Stand-in for the host CAD program's API (not the real library): a TIN surface's breakline definition and the vertices of a sample line.
'
' A surface's breaklines are kept in the drawing file as BREAKLINES records, one for each "add
' breaklines" operation of the surface: surface=<TINSURFACE handle>, description= (the name the
' breaklines are shown by) and one line=x,y,z;x,y,z;... for each breakline of the operation. They are
' the surface's definition only: the TINSURFACE record holds the surface as built, so its points and
' triangles must already contain the breaklines.
Imports Autodesk.AutoCAD.Geometry
Imports HostStandIn
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Partial Public NotInheritable Class TinSurface

        ' The surface's "add breaklines" operations, in the order of their records.
        Public ReadOnly Property BreaklinesDefinition As SurfaceDefinitionBreaklines
            Get
                Dim ops As New List(Of SurfaceOperationAddBreakline)
                If Database IsNot Nothing Then
                    Dim me1 = ObjectId
                    For Each rec In Database.Objects.OfType(Of BreaklineOperationRecord)().Where(Function(o) o.SurfaceId = me1).OrderBy(Function(o) o.Handle.Value)
                        ops.Add(New SurfaceOperationAddBreakline(rec.Description, rec.Lines.Select(Function(l) New SurfaceBreakline(l.ToArray())).ToList()))
                    Next
                End If
                Return New SurfaceDefinitionBreaklines(ops)
            End Get
        End Property
    End Class

    Public NotInheritable Class SurfaceDefinitionBreaklines
        Implements IEnumerable

        Private ReadOnly mOps As List(Of SurfaceOperationAddBreakline)

        Friend Sub New(ops As List(Of SurfaceOperationAddBreakline))
            mOps = ops
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mOps.GetEnumerator()
        End Function
    End Class

    ' One "add breaklines" operation: its description and its breaklines.
    Public NotInheritable Class SurfaceOperationAddBreakline
        Implements IEnumerable

        Private ReadOnly mDescription As String
        Private ReadOnly mLines As List(Of SurfaceBreakline)

        Friend Sub New(description As String, lines As List(Of SurfaceBreakline))
            mDescription = description
            mLines = lines
        End Sub

        Public ReadOnly Property Description As String
            Get
                Return mDescription
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mLines.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class SurfaceBreakline
        Private ReadOnly mVertices As Point3d()

        Friend Sub New(vertices As Point3d())
            mVertices = vertices
        End Sub

        Public ReadOnly Property Vertices As Point3d()
            Get
                Return CType(mVertices.Clone(), Point3d())
            End Get
        End Property
    End Class

    Partial Public NotInheritable Class SampleLine

        ' The sample line's vertices from its start to its end.
        Public ReadOnly Property Vertices As SampleLineVertexCollection
            Get
                Return New SampleLineVertexCollection(Pts().Select(Function(p) New SampleLineVertex(p)).ToList())
            End Get
        End Property
    End Class

    Public NotInheritable Class SampleLineVertexCollection
        Implements IEnumerable

        Private ReadOnly mVertices As List(Of SampleLineVertex)

        Friend Sub New(vertices As List(Of SampleLineVertex))
            mVertices = vertices
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mVertices.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class SampleLineVertex
        Private ReadOnly mLocation As Point3d

        Friend Sub New(location As Point3d)
            mLocation = location
        End Sub

        Public ReadOnly Property Location As Point3d
            Get
                Return mLocation
            End Get
        End Property
    End Class

End Namespace

Namespace HostStandIn

    ' The drawing-file record of one "add breaklines" operation of a TIN surface.
    <DwgKind("BREAKLINES")>
    Friend NotInheritable Class BreaklineOperationRecord
        Inherits AcDb.DBObject

        Friend SurfaceId As AcDb.ObjectId
        Friend Description As String = ""
        Friend Lines As New List(Of List(Of Point3d))

        Friend Sub New()
        End Sub

        Protected Friend Overrides Sub WriteTo(r As DwgRecord)
            MyBase.WriteTo(r)
            r.Put("surface", SurfaceId)
            r.Put("description", Description)
            For Each l In Lines
                r.Put("line", l)
            Next
        End Sub

        Protected Friend Overrides Sub ReadFrom(r As DwgRecord)
            MyBase.ReadFrom(r)
            SurfaceId = r.Ref("surface")
            If Not TypeOf SurfaceId.Target Is Autodesk.Civil.DatabaseServices.TinSurface Then Throw New FormatException("BREAKLINES: surface=" & r.Str("surface") & " is not a TINSURFACE")
            Description = r.Str("description")
            Lines = r.All("line").Select(Function(s) s.Split(";"c).Where(Function(p) p.Trim() <> "").Select(Function(p) DwgRecord.ParsePt(p)).ToList()).ToList()
            If Lines.Any(Function(l) l.Count < 2) Then Throw New FormatException("BREAKLINES: a line needs two points or more")
        End Sub
    End Class

End Namespace
