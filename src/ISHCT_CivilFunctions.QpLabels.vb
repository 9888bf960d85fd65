Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Class ISHCT_CivilFunctions

    ''' <summary>
    ''' Label blocks of F_Civil_AcQpLabelCreate, in one transaction that is committed only when at
    ''' least one label was made (the result tells whether one was). With DeletePrevious, the labels
    ''' marked with AppName are erased first.
    ''' Sections (LabelOnInterval, LabelOnVertizes, LabelOnSpecialPoints = breakline crossings):
    ''' along every sample line of QPLinGroupName, labels on the TIN surface DGMName at the offset
    ''' interval from the alignment, at the section's break points and where the line crosses a
    ''' breakline of the surface (with the breakline's name), sorted from the line's start to its
    ''' end, points within 0.001 of each other made one, points off the surface left out. These pass
    ''' the line's crossing with the alignment and its index in station order (from 0) to
    ''' ISHCT_createQpLabel.
    ''' Polylines (LabelOnPolylineVertizes): one label at each vertex of each polyline of
    ''' PolylineIDs, at the vertex itself, with its distance from the polyline's start. These pass
    ''' Point3d.Origin and the negative polyline number (-1 for the first), which ISHCT_createQpLabel
    ''' writes in the point number of PointNoFormat as it writes a section's index there.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLabels(ByVal AchsName As String, ByVal QPLinGroupName As String,
                                             ByVal DGMName As String, ByVal BlockName As String,
                                             ByVal AttNameHoehe As String, ByVal AttHoeheDecPlaces As Integer,
                                             ByVal AttNameDist As String, ByVal AttDistToAlignmentDecPlaces As Integer,
                                             ByVal AttNameSide As String, ByVal AttNameStation As String, ByVal AttStationierungDecPlaces As Integer,
                                             ByVal AttNamePoint As String, ByVal PointNoFormat As String, ByVal AttNameDistOnPolyline As String,
                                             ByVal AttNameBreakLineName As String, ByVal AttDistOnPolyDecPlaces As Integer,
                                             ByVal LabelOnInterval As Boolean, ByVal LabelOnIntervalOffsetDist As Double,
                                             ByVal LabelOnSpecialPoints As Boolean, ByVal LabelOnVertizes As Boolean, ByVal LabelOnPolylineVertizes As Boolean,
                                             ByVal PolylineIDs As ObjectIdCollection, ByVal DeletePrevious As Boolean, ByVal AppName As String) As Boolean
        Dim _retOK As Boolean = False

        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
        Dim AcadDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        ' The running point numbers start anew with every run.
        pLabelNumCounterColl = New SortedList(Of Integer, Integer)

        Dim LabelCount As Integer = 0
        Try
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

            AcadDoc = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            ' The command runs in the session context, so the lock is taken here. It is released
            ' in Finally, after the transaction.
            AcadDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction

            'Lösche Labels
            If (DeletePrevious) Then
                Dim posIDS() As ObjectId = TORTERIO.ISHAT_AcadFunctions.selectByEED(AcadDoc.Editor, AppName)

                If (posIDS IsNot Nothing) Then
                    For Each PID As ObjectId In posIDS
                        If (PID.IsValid AndAlso Not PID.IsErased) Then
                            TrAct.GetObject(PID, OpenMode.ForWrite).Erase()
                        End If
                    Next
                End If
            End If

            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, TrAct, AchsName)
            ' Only a TIN surface: a volume surface would give height differences. It is opened in
            ' TrAct so that it stays usable while the labels are made. The polylines are labelled
            ' without one as well (their height is then 0).
            Dim DGM As Autodesk.Civil.DatabaseServices.Surface = ISHCT_getDgm(DGMName, False, TrAct)

            If (AchsObj Is Nothing) Then
                ISHAT_AcadFunctions.ISHAT_SendMessage("Achse '" & AchsName & "' nicht gefunden", True)
            Else
                Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)
                Dim BlDef As BlockTableRecord = TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockDef(TrAct, AcadDoc.Database, BlockName)

                '================================================================
                'Labels an Querprofillinien
                '================================================================
                If (LabelOnInterval OrElse LabelOnVertizes OrElse LabelOnSpecialPoints) Then
                    Dim QpLinGrpObj As SampleLineGroup = ISHCT_getQpLinGruppe(TrAct, AchsObj, QPLinGroupName)

                    If (QpLinGrpObj Is Nothing) Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("keine Querprofilliniengruppe '" & QPLinGroupName & "' an Achse '" & AchsName & "'", True)
                    ElseIf (DGM Is Nothing) Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("kein DGM '" & DGMName & "' für die Beschriftung der Querprofile", True)
                    Else
                        'Bruchkanten des DGM's als Kurven im Grundriss
                        Dim myBreakLines As New List(Of myBreakLine)
                        If (LabelOnSpecialPoints) Then
                            For Each BlOperation As SurfaceOperationAddBreakline In CType(DGM, TinSurface).BreaklinesDefinition
                                For Each Bl As SurfaceBreakline In BlOperation
                                    myBreakLines.Add(New myBreakLine(getPlanPolyline(Bl.Vertices), BlOperation.Description))
                                Next
                            Next
                        End If

                        'Querprofillinien in Stationsreihenfolge
                        Dim myQPLines As New List(Of KeyValuePair(Of mySection, SampleLine))
                        For Each QpId As ObjectId In QpLinGrpObj.GetSampleLineIds()
                            If (QpId.IsValid AndAlso Not QpId.IsErased) Then
                                Dim QpObj As SampleLine = CType(TrAct.GetObject(QpId, OpenMode.ForRead), SampleLine)
                                myQPLines.Add(New KeyValuePair(Of mySection, SampleLine)(New mySection(QpObj), QpObj))
                            End If
                        Next
                        myQPLines = myQPLines.OrderBy(Function(QpLine) QpLine.Key.rawStation).ToList()

                        For QpIndex As Integer = 0 To myQPLines.Count - 1
                            Dim QpPnts As New List(Of Point3d)
                            For Each QpVertex As SampleLineVertex In myQPLines(QpIndex).Value.Vertices
                                QpPnts.Add(New Point3d(QpVertex.Location.X, QpVertex.Location.Y, 0.0))
                            Next
                            Dim QpCurve As Curve = getPlanPolyline(QpPnts)

                            Dim QpIntPnt As Point3d = getIntersectionpoint_Alignment_QPLine(AchsObj, QpCurve)
                            If (QpIntPnt.DistanceTo(Point3d.Origin) <= 0.01) Then
                                ISHAT_AcadFunctions.ISHAT_SendMessage("Querprofillinie '" & myQPLines(QpIndex).Key.SectionID & "' schneidet die Achse nicht", True)
                                Continue For
                            End If

                            ' Label points with their distance along the sample line and the name
                            ' of the breakline they lie on.
                            Dim LabelPnts As New List(Of Tuple(Of Double, Point3d, String))
                            Dim addLabelPnt = Sub(Pnt As Point3d, BreaklineName As String)
                                                  Dim PntOnQp As Point3d = QpCurve.GetClosestPointTo(New Point3d(Pnt.X, Pnt.Y, 0.0), False)
                                                  LabelPnts.Add(Tuple.Create(QpCurve.GetDistAtPoint(PntOnQp), PntOnQp, BreaklineName))
                                              End Sub

                            If (LabelOnInterval) Then
                                If (LabelOnIntervalOffsetDist > 0.0) Then
                                    ' Offsets 0, ±1, ±2 ... times the interval from the crossing
                                    ' with the alignment, as far as the line reaches.
                                    Dim QpIntDist As Double = QpCurve.GetDistAtPoint(QpCurve.GetClosestPointTo(QpIntPnt, False))
                                    Dim QpLength As Double = QpCurve.GetDistanceAtParameter(QpCurve.EndParam)
                                    For OffsetCount As Integer = -CInt(Math.Floor(QpIntDist / LabelOnIntervalOffsetDist + 0.000000001)) To CInt(Math.Floor((QpLength - QpIntDist) / LabelOnIntervalOffsetDist + 0.000000001))
                                        Dim DistOnQp As Double = Math.Max(0.0, Math.Min(QpLength, QpIntDist + OffsetCount * LabelOnIntervalOffsetDist))
                                        addLabelPnt(QpCurve.GetPointAtDist(DistOnQp), "")
                                    Next
                                Else
                                    ISHAT_AcadFunctions.ISHAT_SendMessage("Versatzintervall muss größer als 0 sein", True)
                                End If
                            End If

                            If (LabelOnVertizes) Then
                                ' The section's break points: where each segment of the line
                                ' crosses the edges of the surface, and its ends.
                                For VertexIndex As Integer = 0 To QpPnts.Count - 2
                                    Dim SectionPnts As Point3dCollection = ISHCT_getDgmZ(DGM, QpPnts(VertexIndex), QpPnts(VertexIndex + 1))
                                    If (SectionPnts IsNot Nothing) Then
                                        For Each SectionPnt As Point3d In SectionPnts
                                            addLabelPnt(SectionPnt, "")
                                        Next
                                    End If
                                Next
                            End If

                            For Each BreakLine As myBreakLine In myBreakLines
                                Dim BreakLinePnts As Point3dCollection = ISHAT_AcadFunctions.ISHAT_getIntersectionPnts2D(QpCurve, BreakLine.CurveObj)
                                If (BreakLinePnts IsNot Nothing) Then
                                    For Each BreakLinePnt As Point3d In BreakLinePnts
                                        addLabelPnt(BreakLinePnt, BreakLine.BreaklineName)
                                    Next
                                End If
                            Next

                            ' Sorted along the line; of points within 0.001 one is kept, with the
                            ' breakline name if one of them has it.
                            Dim QpLabelPnts As New List(Of Tuple(Of Double, Point3d, String))
                            For Each LabelPnt In LabelPnts.OrderBy(Function(p) p.Item1)
                                If (QpLabelPnts.Count > 0 AndAlso QpLabelPnts(QpLabelPnts.Count - 1).Item2.DistanceTo(LabelPnt.Item2) < 0.001) Then
                                    If (LabelPnt.Item3.Trim.Length > 0) Then
                                        QpLabelPnts(QpLabelPnts.Count - 1) = Tuple.Create(QpLabelPnts(QpLabelPnts.Count - 1).Item1, QpLabelPnts(QpLabelPnts.Count - 1).Item2, LabelPnt.Item3)
                                    End If
                                Else
                                    QpLabelPnts.Add(LabelPnt)
                                End If
                            Next

                            For Each LabelPnt In QpLabelPnts
                                ' Points off the surface get no label.
                                Dim isOnDgm As Boolean = True
                                Try
                                    ISHCT_getDgmZ(DGM, LabelPnt.Item2, True)
                                Catch ex As Exception
                                    isOnDgm = False
                                End Try

                                If (isOnDgm) Then
                                    ' A negative distance on polyline places the label on the
                                    ' surface. The attribute for it is left unwritten, it belongs to
                                    ' polyline labels.
                                    ISHCT_createQpLabel(TrAct, ModSp, AchsObj, DGM, QpIndex, QpIntPnt, LabelPnt.Item2, BlDef,
                                                        AttNameHoehe, AttHoeheDecPlaces, AttNameDist, AttDistToAlignmentDecPlaces, AttNameSide,
                                                        AttNameStation, AttStationierungDecPlaces, AttNamePoint, PointNoFormat,
                                                        "<nicht beschriften>", AttDistOnPolyDecPlaces, AttNameBreakLineName, LabelPnt.Item3, -1.0, AppName)
                                    LabelCount += 1
                                End If
                            Next
                        Next
                    End If
                End If

                '================================================================
                'Labels an Polylinien-Vertizes
                '================================================================
                If (LabelOnPolylineVertizes) Then
                    If (PolylineIDs Is Nothing OrElse PolylineIDs.Count = 0) Then
                        ISHAT_AcadFunctions.ISHAT_SendMessage("keine Polylinien gewählt", True)
                    Else
                        Dim PolylineNumber As Integer = 0
                        For Each PlId As ObjectId In PolylineIDs
                            If (PlId.IsValid AndAlso Not PlId.IsErased) Then
                                Dim PlObj As Curve = CType(TrAct.GetObject(PlId, OpenMode.ForRead), Curve)
                                PolylineNumber += 1

                                ' The parameter of a polyline is its vertex index; a closed one
                                ' ends back at its first vertex.
                                Dim LastVertexParam As Integer = CInt(Math.Round(PlObj.EndParam))
                                If (PlObj.Closed) Then
                                    LastVertexParam -= 1
                                End If

                                For VertexParam As Integer = CInt(Math.Round(PlObj.StartParam)) To LastVertexParam
                                    Dim VertexPnt As Point3d = PlObj.GetPointAtParameter(VertexParam)
                                    Try
                                        ISHCT_createQpLabel(TrAct, ModSp, AchsObj, DGM, -PolylineNumber, Point3d.Origin, VertexPnt, BlDef,
                                                            AttNameHoehe, AttHoeheDecPlaces, AttNameDist, AttDistToAlignmentDecPlaces, AttNameSide,
                                                            AttNameStation, AttStationierungDecPlaces, AttNamePoint, PointNoFormat,
                                                            AttNameDistOnPolyline, AttDistOnPolyDecPlaces, AttNameBreakLineName, "", PlObj.GetDistanceAtParameter(VertexParam), AppName)
                                        LabelCount += 1
                                    Catch ex As Exception
                                        ' A vertex off the surface has no height.
                                        ISHAT_AcadFunctions.ISHAT_SendMessage("keine Beschriftung an Vertex " & (VertexParam + 1).ToString & " der Polylinie " & PolylineNumber.ToString & ": " & ex.Message, True)
                                    End Try
                                Next
                            End If
                        Next
                    End If
                End If

                ' This is the only commit. Without any label, Finally disposes the uncommitted
                ' transaction, which also restores the erased labels.
                If (LabelCount > 0) Then
                    TrAct.Commit()
                    _retOK = True
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("keine Beschriftungspunkte gefunden", True)
                End If
            End If

        Catch ex As Exception
            _retOK = False

            ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Erstellung der Labels aufgetreten in: 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLabels'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
            If (AcadDocLock IsNot Nothing) Then
                AcadDocLock.Dispose()
                AcadDocLock = Nothing
            End If
        End Try

        Return _retOK
    End Function

    ''' <summary>
    ''' A polyline through the points in plan, not in the database.
    ''' </summary>
    Private Shared Function getPlanPolyline(Pnts As IEnumerable(Of Point3d)) As Curve
        Dim _retPl As New Polyline
        For Each Pnt As Point3d In Pnts
            _retPl.AddVertexAt(_retPl.NumberOfVertices, New Point2d(Pnt.X, Pnt.Y), 0.0, 0.0, 0.0)
        Next

        Return _retPl
    End Function
End Class
