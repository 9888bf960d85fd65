' Builds a shared mesh of triangle vertices and faces so a triangulated surface can be offset
' along its normals, and draws debug lines that show those normals. Vertices come from
' DgmPnt.addPoint, so equal rounded coordinates map to one instance. Each DgmFace, on
' construction, registers itself with its three vertices and computes a normal pointing up. Once
' all faces exist, evaluateNormals on each vertex blends the normals of its faces, and the debug
' routine reads those blended normals. getAboveFace separately searches AutoCAD Face entities for
' one lying above a point.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Public Class TORTERIO_CivilTools_CivilFunctionsInternal_DgmOffset
    Private Class DgmPnt
        Private pPnt As Point3d
        Private pPntKey As String = ""
        Private pDgmFaces As New Dictionary(Of String, DgmFace)
        ''' <summary>
        ''' Shared by every instance, this registry is keyed by coordinates rounded to four
        ''' decimals, so all faces meeting at one position refer to the same vertex object.
        ''' </summary>
        Private Shared pAllPoints As New Dictionary(Of String, DgmPnt)
        Private pNormal As Vector3d

        ''' <summary>
        ''' Returns the registered vertex for the rounded coordinates, creating it only on first
        ''' use. Example: (1.00004, 2, 3) and (1, 2, 3) round to the same key, so the second call
        ''' returns the first instance with its original exact coordinates.
        ''' </summary>
        Friend Shared Function addPoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As DgmPnt
            Dim retVal As DgmPnt = Nothing
            Dim NewPnt As New DgmPnt(X, Y, Z)
            If pAllPoints.ContainsKey(NewPnt.Key) = True Then
                retVal = pAllPoints(NewPnt.Key)
            Else
                pAllPoints.Add(NewPnt.Key, NewPnt)
                retVal = NewPnt
            End If
            Return retVal
        End Function
        Friend Shared ReadOnly Property AllPoints As Dictionary(Of String, DgmPnt)
            Get
                Return pAllPoints
            End Get
        End Property

        ''' <summary>
        ''' Distances of 1e-6 or less are skipped so a vertex at Pnt does not count itself;
        ''' Double.MaxValue comes back when no other vertex exists.
        ''' </summary>
        Friend Shared Function getNearestPointDist(ByRef Pnt As Point3d) As Double
            Dim retVal As Double = Double.MaxValue
            For Each AP In AllPoints.Values
                Dim Dist = AP.Pnt.DistanceTo(Pnt)
                If Dist > 0.000001 AndAlso Dist < retVal Then
                    retVal = Dist
                End If
            Next
            Return retVal
        End Function

        Private Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            pPnt = New Point3d(X, Y, Z)
            ' The private constructor means instances come only from addPoint, which deduplicates
            ' them by this key.
            pPntKey = Format(X, "0.0000") & "|" & Format(Y, "0.0000") & "|" & Format(Z, "0.0000")
        End Sub

        Public Sub addDgmFace(ByRef Face As DgmFace)
            ' Dictionary.Add throws if a face with the same key is already attached to this
            ' vertex.
            pDgmFaces.Add(Face.Key, Face)
        End Sub

        Public ReadOnly Property Pnt As Point3d
            Get
                Return pPnt
            End Get
        End Property

        Public ReadOnly Property Key As String
            Get
                Return pPntKey
            End Get
        End Property

        Public ReadOnly Property Normal As Vector3d
            Get
                Return pNormal
            End Get
        End Property

        Public ReadOnly Property Faces As Dictionary(Of String, DgmFace)
            Get
                Return pDgmFaces
            End Get
        End Property

        ''' <summary>
        ''' Must run after every face touching this vertex has been constructed; until then Normal
        ''' is the zero vector. With two or more faces, each face normal is weighted by its 3D
        ''' corner angle here divided by the sum of those angles, and the sum is scaled to unit
        ''' length. Example: corners of 90° and 30° give weights 0.75 and 0.25. A single face passes
        ''' its normal through unchanged.
        ''' </summary>
        Friend Sub evaluateNormals()
            If pDgmFaces.Count >= 2 Then
                Dim totAng2D As Double = 0
                Dim totAng3D As Double = 0
                Dim sumNormal As Vector3d
                Dim First As Boolean = True
                For Each Face In pDgmFaces.Values
                    totAng2D += Face.getAng2D(Me)
                    totAng3D += Face.getAng3D(Me)
                Next
                For Each DgmFace In pDgmFaces.Values
                    Dim ang2D = DgmFace.getAng2D(Me)
                    Dim ang3D = DgmFace.getAng3D(Me)
                    If First = True Then
                        sumNormal = DgmFace.Normal * (ang3D / totAng3D)
                        First = False
                    Else
                        sumNormal = sumNormal.Add(DgmFace.Normal * (ang3D / totAng3D))
                    End If
                Next
                pNormal = sumNormal.DivideBy(sumNormal.Length)
            ElseIf pDgmFaces.Count = 1 Then
                For Each Face In pDgmFaces.Values
                    pNormal = Face.Normal
                Next
            End If
        End Sub
    End Class
    Private Class DgmFace
        Private pPnt1 As DgmPnt = Nothing
        Private pPnt2 As DgmPnt = Nothing
        Private pPnt3 As DgmPnt = Nothing
        Private pFaceKey As String = ""
        Private pNormalEvaluated As Boolean = False
        Private pNormal As New Vector3d
        Public Sub New(ByRef Pnt1 As DgmPnt, ByRef Pnt2 As DgmPnt, ByRef Pnt3 As DgmPnt)
            pPnt1 = Pnt1
            pPnt2 = Pnt2
            pPnt3 = Pnt3
            ' The key follows the given vertex order, so the same triangle listed in another order
            ' gets a different key.
            pFaceKey = pPnt1.Key & "|||" & pPnt2.Key & "|||" & pPnt3.Key
            Pnt1.addDgmFace(Me)
            Pnt2.addDgmFace(Me)
            Pnt3.addDgmFace(Me)
            ' The plane through the three corners supplies the normal. It is flipped when its Z is
            ' zero or negative, so every non-vertical face normal points up whatever the winding
            ' of the corners.
            Dim PnPl As New Plane(pPnt1.Pnt, pPnt1.Pnt.GetVectorTo(pPnt2.Pnt), pPnt1.Pnt.GetVectorTo(pPnt3.Pnt))
            If PnPl.Normal.Z > 0.0 Then
                pNormal = PnPl.Normal
            Else
                pNormal = PnPl.Normal.Negate
            End If
            PnPl.Dispose()
        End Sub

        Public ReadOnly Property Normal As Vector3d
            Get
                Return pNormal
            End Get
        End Property

        Public ReadOnly Property Key As String
            Get
                Return pFaceKey
            End Get
        End Property

        Public ReadOnly Property Pnt1 As DgmPnt
            Get
                Return pPnt1
            End Get
        End Property

        Public ReadOnly Property Pnt2 As DgmPnt
            Get
                Return pPnt2
            End Get
        End Property

        Public ReadOnly Property Pnt3 As DgmPnt
            Get
                Return pPnt3
            End Get
        End Property

        ''' <summary>
        ''' Builds a new Face on the three corners with all edges visible and moves it Dist along
        ''' the face normal. The entity belongs to no database, so the caller must add or dispose
        ''' it.
        ''' </summary>
        Public Function get3DFaceOffseted(ByVal Dist As Double) As Autodesk.AutoCAD.DatabaseServices.Face
            Dim retVal As New Autodesk.AutoCAD.DatabaseServices.Face(pPnt1.Pnt, pPnt2.Pnt, pPnt3.Pnt, True, True, True, True)
            retVal.TransformBy(Matrix3d.Displacement(pNormal * Dist))
            Return retVal
        End Function

        ''' <summary>
        ''' Extrudes the triangle along its normal by Dist. The temporary Face is disposed here,
        ''' while the returned solid belongs to the caller.
        ''' </summary>
        Public Function get3DFaceOffsetedToSolid(ByVal Dist As Double) As Solid3d
            Dim Face As New Autodesk.AutoCAD.DatabaseServices.Face(pPnt1.Pnt, pPnt2.Pnt, pPnt3.Pnt, True, True, True, True)
            Dim Solid As New Solid3d()
            Dim SweepOptions As New SweepOptions()
            Solid.CreateExtrudedSolid(Face, Normal * Dist, SweepOptions)
            Face.Dispose()
            Return Solid
        End Function

        ''' <summary>
        ''' Computes the plan-view corner angle at Pnt: directions to the other two vertices are
        ''' taken in XY and their difference is folded into [0, π]. Example: directions 350° and 10°
        ''' differ by 340°, which folds to 20°. Vertices are matched by key, and a vertex not on
        ''' this face returns 0.
        ''' </summary>
        Public Function getAng2D(ByRef Pnt As DgmPnt) As Double
            Dim Pnt2D = New Point2d(Pnt.Pnt.X, Pnt.Pnt.Y)
            Dim Ang1 As Double = 0
            Dim Ang2 As Double = 0
            Dim Ang As Double
            Select Case Pnt.Key
                Case pPnt1.Key
                    Ang1 = Pnt2D.GetVectorTo(New Point2d(pPnt2.Pnt.X, pPnt2.Pnt.Y)).Angle
                    Ang2 = Pnt2D.GetVectorTo(New Point2d(pPnt3.Pnt.X, pPnt3.Pnt.Y)).Angle
                Case pPnt2.Key
                    Ang1 = Pnt2D.GetVectorTo(New Point2d(pPnt1.Pnt.X, pPnt1.Pnt.Y)).Angle
                    Ang2 = Pnt2D.GetVectorTo(New Point2d(pPnt3.Pnt.X, pPnt3.Pnt.Y)).Angle
                Case pPnt3.Key
                    Ang1 = Pnt2D.GetVectorTo(New Point2d(pPnt1.Pnt.X, pPnt1.Pnt.Y)).Angle
                    Ang2 = Pnt2D.GetVectorTo(New Point2d(pPnt2.Pnt.X, pPnt2.Pnt.Y)).Angle
            End Select
            Ang = Math.Abs(Ang1 - Ang2)
            If Ang > Math.PI Then
                Ang = 2 * Math.PI - Ang
            End If
            Return Ang
        End Function

        ''' <summary>
        ''' Computes the 3D corner angle at Pnt between the edges to the other two vertices, in [0,
        ''' π]. evaluateNormals uses it as this face's weight, and a vertex not on this face returns
        ''' 0.
        ''' </summary>
        Public Function getAng3D(ByRef Pnt As DgmPnt) As Double
            Dim Pnt3D = Pnt.Pnt
            Dim Ang As Double = 0
            Select Case Pnt.Key
                Case pPnt1.Key
                    Ang = Pnt3D.GetVectorTo(pPnt2.Pnt).GetAngleTo(Pnt3D.GetVectorTo(pPnt3.Pnt))
                Case pPnt2.Key
                    Ang = Pnt3D.GetVectorTo(pPnt1.Pnt).GetAngleTo(Pnt3D.GetVectorTo(pPnt3.Pnt))
                Case pPnt3.Key
                    Ang = Pnt3D.GetVectorTo(pPnt1.Pnt).GetAngleTo(Pnt3D.GetVectorTo(pPnt2.Pnt))
            End Select
            Return Ang
        End Function

        Public Function getPointsAsCollection() As Point3dCollection
            Dim retVal As New Point3dCollection
            retVal.Add(pPnt1.Pnt)
            retVal.Add(pPnt2.Pnt)
            retVal.Add(pPnt3.Pnt)
            Return retVal
        End Function

    End Class
    ''' <summary>
    ''' For each vertex, draws a gray line (ACI 253) along every face normal and a line along the
    ''' blended vertex normal, each OffsetDist long. DgmPnts arrives as Object and is cast to the
    ''' vertex dictionary. Lines go into model space within the caller's transaction, which the
    ''' caller must commit. Returns False after reporting any exception.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmFacesNormals_drawDebugLine(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef DgmPnts As Object, ByVal OffsetDist As Double) As Boolean
        Dim retOK As Boolean = True
        Dim AcDocLock As DocumentLock = Nothing
        Try
            ' The document is locked only when no lock is held, and Finally releases only a lock
            ' taken here.
            If AcadDoc.LockMode() = DocumentLockMode.NotLocked Then
                AcDocLock = AcadDoc.LockDocument
            End If
            '------Variablen deklarieren---------------------------------------------
            'Zeigerübergabe wie in ObjectARX
            Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
            Dim CtPnts As Dictionary(Of String, DgmPnt) = DgmPnts
            For Each Pnt In CtPnts.Values
                Dim NewPnt As Point3d = Pnt.Pnt
                Dim NewPntO As Point3d = Pnt.Pnt.Add(Pnt.Normal * OffsetDist)
                Dim NearestDist As Double = DgmPnt.getNearestPointDist(NewPntO)
                For Each Face In Pnt.Faces.Values
                    Dim N As New Line()
                    N.StartPoint = NewPnt
                    N.EndPoint = Pnt.Pnt.Add(Face.Normal * OffsetDist)
                    N.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 253)
                    ModSp.AppendEntity(N)
                    TrAct.AddNewlyCreatedDBObject(N, True)
                Next
                Dim L As New Line(NewPnt, NewPntO)
                ' Red (ACI 1) when another vertex lies closer to the normal's tip than 99% of
                ' OffsetDist, otherwise blue (ACI 5). Example: OffsetDist 2 with the nearest
                ' vertex at 1.5 gives red.
                If NearestDist < OffsetDist * 0.99 Then
                    L.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
                Else
                    L.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 5)
                End If
                ModSp.AppendEntity(L)
                TrAct.AddNewlyCreatedDBObject(L, True)
            Next
        Catch ex As Exception
            ISHAT_AcadFunctions.ISHAT_SendMessage("Unbekannter Fehler bei Normalen-Testausgabe" & vbCrLf & ex.Message, True)
            retOK = False
        Finally
            If AcDocLock IsNot Nothing Then
                AcDocLock.Dispose()
                AcDocLock = Nothing
            End If
        End Try
        Return retOK
    End Function
    ''' <summary>
    ''' Returns the first Face other than ThisFace, compared by handle, whose plan outline contains
    ''' Pnt and whose bounding box reaches above Pnt.Z; otherwise returns Nothing. The cheap extents
    ''' test runs before the polygon test, and a hit is marked with a DBPoint in model space.
    ''' </summary>
    Private Shared Function getAboveFace(ByVal Pnt As Point3d, ByRef ThisFace As Autodesk.AutoCAD.DatabaseServices.Face, ByRef Faces As DBObjectCollection, ByRef ModSp As BlockTableRecord, ByRef TrAct As Transaction) As Autodesk.AutoCAD.DatabaseServices.Face
        Dim retVal As Autodesk.AutoCAD.DatabaseServices.Face = Nothing
        For Each Face As Autodesk.AutoCAD.DatabaseServices.Face In Faces
            If Face.Handle.Value = ThisFace.Handle.Value Then
                Continue For
            End If
            Dim Extents As Extents3d = Face.GeometricExtents
            If Pnt.X >= Extents.MinPoint.X AndAlso Pnt.Y >= Extents.MinPoint.Y AndAlso Pnt.X <= Extents.MaxPoint.X AndAlso Pnt.Y <= Extents.MaxPoint.Y Then
                ' Compares with the top of the bounding box, not with the face's height at Pnt.
                If Pnt.Z < Extents.MaxPoint.Z Then
                    Dim StretchPnts As New Point3dCollection
                    ' For a Face these are its corners; the Point3d overload of isPointInside2D
                    ' drops repeated corners before the winding test.
                    Face.GetStretchPoints(StretchPnts)
                    If ISHCT_Math.isPointInside2D(Pnt, StretchPnts) = True Then
                        Dim DBP As New Autodesk.AutoCAD.DatabaseServices.DBPoint(Pnt)
                        ModSp.AppendEntity(DBP)
                        TrAct.AddNewlyCreatedDBObject(DBP, True)
                        retVal = Face
                        Exit For
                    End If
                End If
            End If
        Next
        Return retVal
    End Function
    Private Sub trimFace(ByRef Face As Autodesk.AutoCAD.DatabaseServices.Face, ByRef Faces As DBObjectCollection)

    End Sub
End Class
