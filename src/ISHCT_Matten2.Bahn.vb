' Builds the result block for a mat strip from its base block, a 2D centre line and a Civil 3D
' surface. The centre line is first projected onto the surface as a 3D polyline, which is then
' sampled into a distance-sorted list of mySegmentStation objects. Every later stage reads that
' list: border polylines, optional length-section and cross-section lines, moving-average stretch
' values with coloured bands, and start and end cross markers. All of these go into the block
' definition, which is finally lifted by the display elevation and shifted so the block's base
' point is PntZ0. A single RunToDo flag chains the stages, so the first stage that fails skips
' every stage after it.
Imports System.Net.Mail
Imports System.Windows.Forms.LinkLabel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports TORTERIOAcadConn
Imports TORTERIOMessaging
Imports TORTERIO_RegUpdate
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography



Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil

Partial Public Class ISHCT_Matten2

    ''' <summary>
    ''' Returns the block reference made by createBahnBlockDef, or Nothing only when that block
    ''' cannot be created. If a later stage fails, the reference is still returned, but its contents
    ''' are incomplete and it has not been moved to PntZ0.
    ''' </summary>
    Private Shared Function createBahn(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef ModSp As BlockTableRecord, ByRef BaseItem As myBaseBlockInfo, ByRef CenterLine2D As Curve, ByRef Surf As Autodesk.Civil.DatabaseServices.Surface, ByRef globalSettings As myProjectGlobalInfo) As BlockReference


        Dim ret As BlockReference = Nothing
        ' Block definition behind ret, opened for write. Every result entity is appended here, so
        ' it appears in each reference to the block.
        Dim RetSpace As BlockTableRecord = Nothing


        ' Stage gate. It is set to False only on failure and never back to True, so after one
        ' failure all later stages, including the final move, are skipped.
        Dim RunToDo As Boolean = True


        'Bahn-Block definieren
        If RunToDo Then
            ret = createBahnBlockDef(AcadDoc.Database, TrAct, ModSp, BaseItem, CenterLine2D, globalSettings)

            If ret IsNot Nothing Then
                ' The block table record is opened for write because the later stages append their
                ' geometry to it.
                RetSpace = TrAct.GetObject(ret.BlockTableRecord, OpenMode.ForWrite)
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Block mit Rollenergebnis nicht erstellbar.", True)
                RunToDo = False
            End If

        End If

        Dim RollPoly3D As Polyline3d = Nothing

        If RunToDo Then
            ' The centre line is projected onto the surface. The layer passed in here comes from
            ' the shared global settings object, but the layer assigned on the next branch comes
            ' from the globalSettings argument, so that one is the layer that remains.
            RollPoly3D = create3DPolyFromSurfaceAndCurve(TrAct, Surf, CenterLine2D, ModSp, myProjectGlobalInfo.getglobalSettings().getLayerID_BorderPoly3DC(AcadDoc.Database, TrAct, BaseItem.Material))


            If RollPoly3D IsNot Nothing Then
                RollPoly3D.LayerId = globalSettings.getLayerID_BorderPoly3DC(AcadDoc.Database, TrAct, BaseItem.Material)
                RetSpace.AppendEntity(RollPoly3D)
                TrAct.AddNewlyCreatedDBObject(RollPoly3D, True)
                ' The 3D length of the projected centre line is written as an attribute on the
                ' base block.
                BaseItem.setAttsToBlock_ResultBorderLenC(TrAct, RollPoly3D.Length)
            Else
                ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Roll-Polylinie 3D erstellbar.", True)
                RunToDo = False
            End If
        End If

        Dim myPointList As SortedList(Of Double, mySegmentStation) = Nothing
        ' Read once and handed to every station, so all stations are built with the same
        ' length-calculation mode.
        Dim doLenCalculation As Boolean = My.Settings.Matten_DehnungMath2

        'Rini send segmnet-Klasse aufbauen
        If RunToDo Then

            myPointList = New SortedList(Of Double, mySegmentStation)

            ' Helper lines run along the X axis from the origin: to -(pOffsetR + 0.01) for one
            ' side and +(pOffsetL + 0.01) for the other. Each station receives both lines. They
            ' exist in model space only while the stations are built and are erased afterwards.
            Dim AdjustLine As Curve = New Line(New Point3d(0, 0, 0), New Point3d(-BaseItem.pOffsetR - 0.01, 0, 0))
            Dim AdjustLine2 As Curve = New Line(New Point3d(0, 0, 0), New Point3d(BaseItem.pOffsetL + 0.01, 0, 0))

            ModSp.AppendEntity(AdjustLine)
            TrAct.AddNewlyCreatedDBObject(AdjustLine, True)
            ModSp.AppendEntity(AdjustLine2)
            TrAct.AddNewlyCreatedDBObject(AdjustLine2, True)


            ' The length is rounded to 5 decimals before it bounds the loop. For example, a length
            ' of 100.0000003 becomes 100.0, so the exact-end test compares against a clean value.
            Dim TolLen As Double = System.Math.Round(RollPoly3D.Length, 5)
            ' Spacing between stations along the 3D polyline. For a length of 10.5 and a spacing
            ' of 2, the loop visits 0, 2, 4, 6, 8 and 10.
            Dim SegLen As Double = My.Settings.Matten_BaseBlockProps_DehnungSegLen
            Dim LastCalculated As Double = 0
            Dim BreakAtExactEnd As Boolean = False


            ' The loop variable is inferred as Double from the bounds. Station distances become
            ' the keys of the sorted list, so the list stays in order along the polyline.
            For actDist = 0 To TolLen Step SegLen

                Dim actVal As New mySegmentStation(RollPoly3D, actDist, BaseItem, Surf, AdjustLine, AdjustLine2, doLenCalculation)
                If actVal.SegIsValid Then
                    myPointList.Add(actDist, actVal)
                    LastCalculated = actDist
                Else
                    ' An invalid station in the first half of the line is skipped. In the second
                    ' half, sampling stops altogether and the exact-end station is suppressed.
                    ' With a length of 100, an invalid station at 30 is skipped, while one at 60
                    ' ends the loop.
                    If actDist > TolLen / 2 Then
                        BreakAtExactEnd = True
                        Exit For
                    End If
                End If
            Next

            ' The exact end is added only when sampling ran to the end and the last valid station
            ' lies before it. In the 10.5 example, a station at 10.5 is added. When the step lands
            ' exactly on the length, LastCalculated already equals TolLen, which prevents a
            ' duplicate key in the SortedList.
            If (Not BreakAtExactEnd) AndAlso (LastCalculated < TolLen) Then
                Dim exaktEnd = TolLen

                Dim actVal As New mySegmentStation(RollPoly3D, exaktEnd, BaseItem, Surf, AdjustLine, AdjustLine2, doLenCalculation)
                If actVal.SegIsValid Then
                    myPointList.Add(exaktEnd, actVal)
                End If
            End If


            ' With no valid station there is nothing to derive borders or sections from, so every
            ' later stage is skipped.
            If myPointList Is Nothing OrElse (myPointList.Count <= 0) Then
                ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler beim Ableiten der Segementierung aus der Roll-Polylinie 3D.", True)
                RunToDo = False
            End If

            ' The helper lines are erased whether or not segmentation succeeded.
            If AdjustLine2 IsNot Nothing Then
                AdjustLine2.Erase()
            End If

            If AdjustLine IsNot Nothing Then
                AdjustLine.Erase()
            End If

        End If

        If RunToDo Then

            '---------------------------------------------------------------------------------------
            ' border-Polies evaluieren
            Dim Points_BordR As New Point3dCollection
            Dim Points_BordL As New Point3dCollection

            ' Only valid stations were added to the list, so every station contributes one right
            ' and one left border point, in distance order.
            For Each listElem As mySegmentStation In myPointList.Values
                If listElem.SegIsValid Then
                    Points_BordR.Add(listElem.BorderPntR)
                    Points_BordL.Add(listElem.BorderPntL)

                End If
            Next

            'jetzt die Randlinien:
            If Points_BordR.Count > 1 Then
                ' A border polyline needs at least two points. With a single station, neither
                ' border is created and no border length attribute is written.
                Dim HelpBordPoly As Polyline3d
                Dim HelpBordPolyRes As Polyline3d
                Dim HelpCurve As Curve

                'Border-Projetion rechts
                HelpBordPoly = New Polyline3d(Poly3dType.SimplePoly, Points_BordR, False)
                ' The raw border polyline is appended to the block only so that it is
                ' database-resident while the two-argument create3DPolyFromSurfaceAndCurve
                ' projects it onto the surface. It is erased and disposed right after.
                RetSpace.AppendEntity(HelpBordPoly)
                TrAct.AddNewlyCreatedDBObject(HelpBordPoly, True)

                HelpCurve = HelpBordPoly
                HelpBordPolyRes = create3DPolyFromSurfaceAndCurve(Surf, HelpCurve)

                HelpBordPoly.Erase()
                HelpBordPoly.Dispose()
                HelpBordPoly = Nothing

                ' Only the surface-projected copy is kept, on the right-border layer, and its
                ' length goes into the right-border attribute.
                HelpBordPolyRes.LayerId = globalSettings.getLayerID_BorderPoly3DR(AcadDoc.Database, TrAct, BaseItem.Material)
                RetSpace.AppendEntity(HelpBordPolyRes)
                TrAct.AddNewlyCreatedDBObject(HelpBordPolyRes, True)
                HelpCurve = HelpBordPolyRes
                BaseItem.setAttsToBlock_ResultBorderLenR(TrAct, HelpCurve)

            End If

            ' Mirrors the right-border branch for the left border, using the left layer and the
            ' left length attribute.
            If Points_BordL.Count > 1 Then
                Dim HelpBordPoly As Polyline3d
                Dim HelpBordPolyRes As Polyline3d
                Dim HelpCurve As Curve

                'Border-Projetion links
                HelpBordPoly = New Polyline3d(Poly3dType.SimplePoly, Points_BordL, False)
                RetSpace.AppendEntity(HelpBordPoly)
                TrAct.AddNewlyCreatedDBObject(HelpBordPoly, True)

                HelpCurve = HelpBordPoly
                HelpBordPolyRes = create3DPolyFromSurfaceAndCurve(Surf, HelpCurve)

                HelpBordPoly.Erase()
                HelpBordPoly.Dispose()
                HelpBordPoly = Nothing

                HelpBordPolyRes.LayerId = globalSettings.getLayerID_BorderPoly3DL(AcadDoc.Database, TrAct, BaseItem.Material)
                RetSpace.AppendEntity(HelpBordPolyRes)
                TrAct.AddNewlyCreatedDBObject(HelpBordPolyRes, True)

                HelpCurve = HelpBordPolyRes
                BaseItem.setAttsToBlock_ResultBorderLenL(TrAct, HelpCurve)

            End If

        End If

        ' These collections receive the projected outer (right) and inner (left) length-section
        ' polylines as they are created.
        Dim EvalLineCol1 As New DBObjectCollection 'für Verschiebung
        Dim EvalLineCol2 As New DBObjectCollection 'für Verschiebung


        If RunToDo Then
            If My.Settings.Matten_LengthSectionLinesCreate Then

                'Den counter definieren ;-)

                Dim First As mySegmentStation = myPointList(myPointList.Keys(0))


                ' The arrays are sized from the first station's point counts. Every other station
                ' must have no more right or left points than the first, or the fill loop below
                ' indexes past the array.
                Dim outerLinePoints(First.SegPointsR.Count - 1) As Point3dCollection
                Dim innerLinePoints(First.SegPointsL.Count - 1) As Point3dCollection

                ' One point collection is created for each lateral point index.
                For i = 0 To First.SegPointsR.Count - 1
                    'fuer alle rechten und linken Punkte der segmente eine Collecion

                    outerLinePoints(i) = New Point3dCollection
                Next
                For i = 0 To First.SegPointsL.Count - 1
                    'fuer alle rechten und linken Punkte der segmente eine Collecion

                    innerLinePoints(i) = New Point3dCollection
                Next

                ' Station-major points are regrouped into index-major lines. Collection i gets the
                ' i-th lateral point of each station, in station order. For example, 3 stations
                ' with 4 right points each give 4 collections of 3 points, and each collection is
                ' one line running along the strip.
                For Each listElem As mySegmentStation In myPointList.Values

                    'Append points to innerLinePoints
                    For i2 = 0 To listElem.SegPointsR.Count - 1
                        outerLinePoints(i2).Add(listElem.SegPointsR(i2))
                    Next
                    For i2 = 0 To listElem.SegPointsL.Count - 1
                        innerLinePoints(i2).Add(listElem.SegPointsL(i2))
                    Next
                Next

                'Jetzt werden innerlines und outerlines NEU aufgebaut
                'Die enteilung muss sich aus den Liste ergeben:
                For Each LongSectPoints As Point3dCollection In outerLinePoints
                    ' Temporary polyline in model space, used only as input for the surface
                    ' projection. It is erased and disposed once the projected copy exists.
                    Dim HelpLongSectPoly As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, LongSectPoints, False)
                    ModSp.AppendEntity(HelpLongSectPoly)

                    Dim LongSectPoly3D As Polyline3d = create3DPolyFromSurfaceAndCurve(Surf, CType(HelpLongSectPoly, Curve))
                    HelpLongSectPoly.Erase()
                    HelpLongSectPoly.Dispose()
                    HelpLongSectPoly = Nothing


                    ' The projected length-section lines for both sides share the BorderPoly3DX
                    ' layer.
                    LongSectPoly3D.LayerId = globalSettings.getLayerID_BorderPoly3DX(AcadDoc.Database, TrAct, BaseItem.Material)
                    RetSpace.AppendEntity(LongSectPoly3D)
                    TrAct.AddNewlyCreatedDBObject(LongSectPoly3D, True)
                    EvalLineCol1.Add(LongSectPoly3D)

                Next
                ' Inner (left) length-section lines are handled the same way as the outer ones.
                For Each LongSectPoints As Point3dCollection In innerLinePoints
                    Dim HelpLongSectPoly As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, LongSectPoints, False)
                    ModSp.AppendEntity(HelpLongSectPoly)

                    Dim LongSectPoly3D As Polyline3d = create3DPolyFromSurfaceAndCurve(Surf, CType(HelpLongSectPoly, Curve))
                    HelpLongSectPoly.Erase()
                    HelpLongSectPoly.Dispose()
                    HelpLongSectPoly = Nothing


                    LongSectPoly3D.LayerId = globalSettings.getLayerID_BorderPoly3DX(AcadDoc.Database, TrAct, BaseItem.Material)
                    RetSpace.AppendEntity(LongSectPoly3D)
                    TrAct.AddNewlyCreatedDBObject(LongSectPoly3D, True)
                    EvalLineCol2.Add(LongSectPoly3D)
                Next


            End If
        End If

        If RunToDo Then
            If My.Settings.Matten_CrossSectionLinesCreate Then

                'Querschnittslinien anlegen
                For Each listele As mySegmentStation In myPointList.Values
                    If listele.CrossSection3DR IsNot Nothing Then
                        listele.CrossSection3DR.LayerId = globalSettings.getLayerID_CrossSectionLines(AcadDoc.Database, TrAct, BaseItem.Material)
                        RetSpace.AppendEntity(listele.CrossSection3DR)
                        TrAct.AddNewlyCreatedDBObject(listele.CrossSection3DR, True)
                    End If
                    If listele.CrossSection3DL IsNot Nothing Then
                        listele.CrossSection3DL.LayerId = globalSettings.getLayerID_CrossSectionLines(AcadDoc.Database, TrAct, BaseItem.Material)
                        RetSpace.AppendEntity(listele.CrossSection3DL)
                        TrAct.AddNewlyCreatedDBObject(listele.CrossSection3DL, True)
                    End If

                    ' If the DK layer cannot be assigned, the exception is swallowed and the
                    ' polyline is still appended on whatever layer it already has.
                    If listele.CrossSection3DR_DK IsNot Nothing Then
                        Dim LayerId_DK As ObjectId = globalSettings.getLayerID_CrossSectionLines_DK(AcadDoc.Database, TrAct, BaseItem.Material)
                        Try
                            listele.CrossSection3DR_DK.LayerId = LayerId_DK
                        Catch ex As System.Exception
                            Debug.Print("")

                        End Try
                        RetSpace.AppendEntity(listele.CrossSection3DR_DK)
                        TrAct.AddNewlyCreatedDBObject(listele.CrossSection3DR_DK, True)
                    End If
                    ' Left DK cross-section, with the same layer handling as the right one.
                    If listele.CrossSection3DL_DK IsNot Nothing Then
                        Dim LayerId_DK As ObjectId = globalSettings.getLayerID_CrossSectionLines_DK(AcadDoc.Database, TrAct, BaseItem.Material)
                        Try
                            listele.CrossSection3DL_DK.LayerId = LayerId_DK
                        Catch ex As System.Exception
                            Debug.Print("")

                        End Try

                        RetSpace.AppendEntity(listele.CrossSection3DL_DK)
                        TrAct.AddNewlyCreatedDBObject(listele.CrossSection3DL_DK, True)
                    End If

                Next
            End If
        End If

        If RunToDo Then
            If My.Settings.Matten_DehungFaerbungCreate Then

                'Die Mittelinie muesste eigentlich schon vorbeitet sein!
                Dim predecessor As mySegmentStation = Nothing
                ' The first station has no predecessor, so no to-previous lengths are computed for
                ' it here.
                For Each myelem As mySegmentStation In myPointList.Values
                    ' getPntM fills the station's segment points, which calcStationLengthValues reads.
                    myelem.getPntM(Surf)
                    ' Lengths are measured against the previous station in distance order. The
                    ' single pass guarantees that the predecessor's getPntM call has already run.
                    If predecessor IsNot Nothing Then myelem.calcStationLengthValues(predecessor, Surf)

                    predecessor = myelem
                Next
            End If
        End If

        If RunToDo Then

            If My.Settings.Matten_DehungFaerbungCreate Then
                'Hier wäre ein ort Aufbaeeieten, die Laengenabstaende auschanser Reihe aufaddieren.

                Dim GesSegmentlen As Integer = My.Settings.Matten_BaseBlockProps_DehnungSegmentsCumulated
                ' Half-width of the moving-average window. For an odd setting such as 5, the half
                ' is 2, so each average spans the station itself and 2 neighbours on each side.
                Dim EinzelsegmentHälfte = CInt((GesSegmentlen - 1) / 2)
                Dim idxStart = 0 + EinzelsegmentHälfte
                ' The loop starts at half+1, not half, so the window's first index is at least 1
                ' and station 0, which has no to-previous lengths, is never averaged. With 10
                ' stations and a window of 5, i runs from 3 to 7, and i = 3 averages stations 1 to
                ' 5. Stations outside this range keep their normalized values unset.
                Dim idxEnde = myPointList.Values.Count - 1 - EinzelsegmentHälfte


                For i = idxStart + 1 To idxEnde
                    Dim actSeg = myPointList.Values(i)
                    Dim actSumLength As Double = 0.0
                    For i2 = i - EinzelsegmentHälfte To i + EinzelsegmentHälfte
                        actSumLength += myPointList.Values(i2).Len3DtoPrevSegLineC
                    Next
                    ' The averaged centre-line length to the previous station, for example (1.0 +
                    ' 1.1 + 0.9 + 1.0 + 1.0) / 5 = 1.0.
                    actSeg.Len3DtoPrevSegLineNormalizedC = actSumLength / GesSegmentlen

                    ' The same averaging is done for each right lateral index. The array is sized
                    ' from the current station, and each neighbour in the window needs at least
                    ' that many entries.
                    Dim tmpDoubleArrayR(actSeg.Len3DtoPrevSegLineR.GetUpperBound(0)) As Double
                    For i3 = actSeg.Len3DtoPrevSegLineR.GetLowerBound(0) To actSeg.Len3DtoPrevSegLineR.GetUpperBound(0)
                        Dim actSumLengthArray As Double = 0.0
                        For i2 = i - EinzelsegmentHälfte To i + EinzelsegmentHälfte
                            actSumLengthArray += myPointList.Values(i2).Len3DtoPrevSegLineR(i3)
                        Next
                        tmpDoubleArrayR(i3) = actSumLengthArray / GesSegmentlen
                    Next
                    actSeg.Len3DtoPrevSegLineNormalizedR = tmpDoubleArrayR

                    ' Left lateral lengths are averaged per index, exactly as on the right.
                    Dim tmpDoubleArrayL(actSeg.Len3DtoPrevSegLineL.GetUpperBound(0)) As Double
                    For i3 = actSeg.Len3DtoPrevSegLineL.GetLowerBound(0) To actSeg.Len3DtoPrevSegLineL.GetUpperBound(0)
                        Dim actSumLengthArray As Double = 0.0
                        For i2 = i - EinzelsegmentHälfte To i + EinzelsegmentHälfte
                            actSumLengthArray += myPointList.Values(i2).Len3DtoPrevSegLineL(i3)
                        Next
                        tmpDoubleArrayL(i3) = actSumLengthArray / GesSegmentlen
                    Next
                    actSeg.Len3DtoPrevSegLineNormalizedL = tmpDoubleArrayL


                Next


            End If

        End If

        If RunToDo Then

            If My.Settings.Matten_DehungFaerbungCreate Then
                'Die Faer becken erzeuegen;:


                Dim faerbInterv1 As Double = My.Settings.Matten_BaseBlockProps_DehnungProzent_A4
                Dim faerbInterv2 As Double = My.Settings.Matten_BaseBlockProps_DehnungProzent_A3
                Dim faerbInterv3 As Double = My.Settings.Matten_BaseBlockProps_DehnungProzent_A2
                Dim faerbInterv4 As Double = My.Settings.Matten_BaseBlockProps_DehnungProzent_A1
                Dim faerbColor1 As Color = My.Settings.Matten_BaseBlockProps_DehnungProzent_A4_FARBE
                Dim faerbColor2 As Color = My.Settings.Matten_BaseBlockProps_DehnungProzent_A3_FARBE
                Dim faerbColor3 As Color = My.Settings.Matten_BaseBlockProps_DehnungProzent_A2_FARBE
                Dim faerbColor4 As Color = My.Settings.Matten_BaseBlockProps_DehnungProzent_A1_FARBE

                ' These two label flags are only passed through to createFaerbung2.
                Dim doCheck As Boolean = My.Settings.Matten_DehungLabelCreate
                Dim doCheck2 As Boolean = My.Settings.Matten_DehnungLabelCreate2

                ' Recomputes the same window bounds as the averaging stage, so only stations that
                ' received normalized values are coloured.
                Dim GesSegmentlen As Integer = My.Settings.Matten_BaseBlockProps_DehnungSegmentsCumulated
                Dim EinzelsegmentHälfte = CInt((GesSegmentlen - 1) / 2)
                Dim idxStart = 0 + EinzelsegmentHälfte
                Dim idxEnde = myPointList.Values.Count - 1 - EinzelsegmentHälfte

                For i = idxStart + 1 To idxEnde

                    Dim actPrevSegment As mySegmentStation = myPointList.Values(i - 1)
                    Dim actSegment As mySegmentStation = myPointList.Values(i)

                    Dim myMinColor As Double = Double.MaxValue
                    Dim myMaxColor As Double = Double.MinValue

                    For i2 = 0 To actSegment.SegPointsR.Count - 1


                        'Segmentsausdehnung auswerten
                        Dim FirstPoint = False
                        Dim FromPointVal As Point3dCollection = Nothing
                        Dim ToPointVal As Point3dCollection = Nothing
                        Dim FromLen As Double = 0.0
                        Dim ToLen As Double = 0.0

                        Dim FromLenNormalized As Double = 0.0
                        Dim ToLenNormalized As Double = 0.0

                        Try

                            If i2 = 0 Then
                                FirstPoint = True
                                FromPointVal = actSegment.PointsToPrevSegLineC
                                FromLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedC

                                FromLen = actSegment.Len3DtoPrevSegLineC
                            ElseIf i2 < actSegment.SegPointsR.Count Then
                                FromPointVal = actSegment.PointsToPrevSegLineR(i2 - 1)
                                FromLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedR(i2 - 1)
                                FromLen = actSegment.Len3DtoPrevSegLineR(i2 - 1)

                            End If

                            ToPointVal = actSegment.PointsToPrevSegLineR(i2)
                            ToLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedR(i2)
                            ToLen = actSegment.Len3DtoPrevSegLineR(i2)

                            ' The tag "R" plus the band index identifies the band to
                            ' createFaerbung2. The returned entities go into the block.
                            Dim res2 = createFaerbung2(AcadDoc.Database, TrAct, BaseItem, actSegment, "R" & i2.ToString, FirstPoint, FromPointVal, FromLen, FromLenNormalized, ToPointVal, ToLen, ToLenNormalized, globalSettings, faerbInterv1, faerbInterv2, faerbInterv3, faerbInterv4, faerbColor1, faerbColor2, faerbColor3, faerbColor4, doCheck, doCheck2)

                            If res2 IsNot Nothing AndAlso res2.Count > 0 Then
                                For Each ena2 As Autodesk.AutoCAD.DatabaseServices.Entity In res2
                                    RetSpace.AppendEntity(ena2)
                                    TrAct.AddNewlyCreatedDBObject(ena2, True)
                                Next
                            End If
                        Catch ex As System.Exception

                        End Try

                    Next

                    ' Left-side bands mirror the right side, starting from the centre line and
                    ' tagged "L" plus the index.
                    For i2 = 0 To actSegment.SegPointsL.Count - 1


                        'Segmentsausdehnung auswerten
                        Dim FirstPoint = False
                        Dim FromPointVal As Point3dCollection = Nothing
                        Dim ToPointVal As Point3dCollection = Nothing
                        Dim FromLen As Double = 0.0
                        Dim ToLen As Double = 0.0
                        Dim FromLenNormalized As Double = 0.0
                        Dim ToLenNormalized As Double = 0.0

                        Try

                            If i2 = 0 Then
                                FirstPoint = True
                                FromPointVal = actSegment.PointsToPrevSegLineC
                                FromLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedC

                                FromLen = actSegment.Len3DtoPrevSegLineC
                            ElseIf i2 < actSegment.SegPointsL.Count Then
                                FromPointVal = actSegment.PointsToPrevSegLineL(i2 - 1)
                                FromLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedL(i2 - 1)
                                FromLen = actSegment.Len3DtoPrevSegLineL(i2 - 1)

                            End If

                            ToPointVal = actSegment.PointsToPrevSegLineL(i2)
                            ToLenNormalized = actSegment.Len3DtoPrevSegLineNormalizedL(i2)
                            ToLen = actSegment.Len3DtoPrevSegLineL(i2)

                            Dim res2 = createFaerbung2(AcadDoc.Database, TrAct, BaseItem, actSegment, "L" & i2.ToString, FirstPoint, FromPointVal, FromLen, FromLenNormalized, ToPointVal, ToLen, ToLenNormalized, globalSettings, faerbInterv1, faerbInterv2, faerbInterv3, faerbInterv4, faerbColor1, faerbColor2, faerbColor3, faerbColor4, doCheck, doCheck2)

                            If res2 IsNot Nothing AndAlso res2.Count > 0 Then
                                For Each ena2 As Autodesk.AutoCAD.DatabaseServices.Entity In res2
                                    RetSpace.AppendEntity(ena2)
                                    TrAct.AddNewlyCreatedDBObject(ena2, True)
                                Next
                            End If
                        Catch ex As System.Exception

                        End Try

                    Next

                Next
            End If

        End If


        If RunToDo Then

            ' The first station's cross sections are cloned onto the start layer. Cloning leaves
            ' the station's own polylines untouched, and the cross-section stage may already have
            ' put those into the block.
            Dim actMySegment As mySegmentStation = myPointList.Values(0)
            If actMySegment.CrossSection3DR IsNot Nothing Then
                Dim myColorLayer As ObjectId = globalSettings.getLayerID_BorderPoly3DS(AcadDoc.Database, TrAct, BaseItem.Material)
                Dim PredecCross = CType(actMySegment.CrossSection3DR.Clone, Polyline3d)
                PredecCross.LayerId = myColorLayer
                RetSpace.AppendEntity(PredecCross)
                TrAct.AddNewlyCreatedDBObject(PredecCross, True)
            End If
            If actMySegment.CrossSection3DL IsNot Nothing Then
                Dim myColorLayer As ObjectId = globalSettings.getLayerID_BorderPoly3DS(AcadDoc.Database, TrAct, BaseItem.Material)
                Dim PredecCross = CType(actMySegment.CrossSection3DL.Clone, Polyline3d)
                PredecCross.LayerId = myColorLayer
                RetSpace.AppendEntity(PredecCross)
                TrAct.AddNewlyCreatedDBObject(PredecCross, True)
            End If

            ' The last station's cross sections are cloned onto the end layer. With only one
            ' station, the start and end copies come from the same station.
            actMySegment = myPointList.Values(myPointList.Count - 1)
            If actMySegment.CrossSection3DR IsNot Nothing Then
                Dim myColorLayer As ObjectId = globalSettings.getLayerID_BorderPoly3DE(AcadDoc.Database, TrAct, BaseItem.Material)
                Dim PredecCross = CType(actMySegment.CrossSection3DR.Clone, Polyline3d)
                PredecCross.LayerId = myColorLayer
                RetSpace.AppendEntity(PredecCross)
                TrAct.AddNewlyCreatedDBObject(PredecCross, True)
            End If
            If actMySegment.CrossSection3DL IsNot Nothing Then
                Dim myColorLayer As ObjectId = globalSettings.getLayerID_BorderPoly3DE(AcadDoc.Database, TrAct, BaseItem.Material)
                Dim PredecCross = CType(actMySegment.CrossSection3DL.Clone, Polyline3d)
                PredecCross.LayerId = myColorLayer
                RetSpace.AppendEntity(PredecCross)
                TrAct.AddNewlyCreatedDBObject(PredecCross, True)
            End If

        End If


        If RunToDo Then

			' The base block's attributes are moved only when the two offsets differ by more than
			' ToleranceDist.
			If Math.Abs(BaseItem.OffSetL - BaseItem.OffSetR) > ToleranceDist Then

				Dim actCenterPoint As Point3d = BaseItem.pPnt3D

				Dim actRotation As Double = BaseItem.pRotation
				' The shift is half the offset difference, perpendicular to the rotation. For
				' example, OffSetR = 3 and OffSetL = 1 move the attributes by 1 unit towards
				' rotation minus 90 degrees.
				Dim OffsetCenter As Double = BaseItem.OffSetR - BaseItem.OffSetL

				Dim AddPointForAttPosLine = ISHCT_Math.getPolarPoint(BaseItem.Pnt3D, OffsetCenter / 2, BaseItem.pRotation - (Math.PI / 2))
				Dim PointForAttPosLineVec = BaseItem.Pnt3D.GetVectorTo(AddPointForAttPosLine)

				Dim myBaseBlockRef As BlockReference = TrAct.GetObject(BaseItem.pBlRefID, OpenMode.ForWrite)
				' Attribute ids are checked before opening, and attributes whose position is
				' locked in the block are left where they are.
				For Each excElement As Object In myBaseBlockRef.AttributeCollection
					Dim attObjId As ObjectId = CType(excElement, ObjectId)
					If attObjId.IsValid AndAlso (Not attObjId.IsErased) Then
						' Get the Attribute Reference...
						Dim acAttRef As AttributeReference = TrAct.GetObject(attObjId, OpenMode.ForRead)
						If acAttRef.LockPositionInBlock = False Then

							' The attribute was opened for read, so it is upgraded first.
							' resetAttributes runs before the displacement, and the shift is
							' applied to whatever position it leaves.
							acAttRef.UpgradeOpen()
							resetAttributes(myBaseBlockRef, acAttRef, TrAct)

							acAttRef.TransformBy(Matrix3d.Displacement(PointForAttPosLineVec))
						End If
					End If

				Next

			End If
        End If


		'Hier nach dem Erstellen der Borders und Kreuzchen die Linien verschieben
		'hoffentlich werden auch die definierten Referenzen richtig verschoben
		If RunToDo AndAlso (RetSpace IsNot Nothing) AndAlso (My.Settings.Matten_DisplayElevAdd <> 0) Then

            ' The vertical lift runs only when the setting is non-zero, and only after all result
            ' entities exist, so borders, sections, colour bands and markers all rise together.
            Dim moveHeight As Matrix3d = Matrix3d.Displacement(New Vector3d(0, 0, My.Settings.Matten_DisplayElevAdd))

            For Each objid As ObjectId In RetSpace

                If objid.IsValid AndAlso (Not objid.IsErased) Then
                    Dim entity As Autodesk.AutoCAD.DatabaseServices.Entity = TrAct.GetObject(objid, OpenMode.ForWrite)
                    entity.TransformBy(moveHeight)
                End If
            Next
        End If

        'Die referenzposuition auf die Mitte patschen
		'Hier aufpassen wenn RetSpace.IsDynamciBlock=True !!
		If RunToDo AndAlso (RetSpace IsNot Nothing) Then

            ' Every entity in the block definition is moved by minus PntZ0, which makes the block
            ' geometry relative to that base point. Setting the reference position to PntZ0 then
            ' puts it back in place. For example, with PntZ0 = (100, 200, 5), a point at (103,
            ' 200, 5) is stored as (3, 0, 0) and shown at its original location.
            Dim moveXY As Matrix3d = Matrix3d.Displacement(New Vector3d(-BaseItem.PntZ0.X, -BaseItem.PntZ0.Y, -BaseItem.PntZ0.Z))

            For Each objid As ObjectId In RetSpace

                Dim entity As Autodesk.AutoCAD.DatabaseServices.Entity = TrAct.GetObject(objid, OpenMode.ForWrite)
                entity.TransformBy(moveXY)

            Next

            ret.Position = BaseItem.PntZ0

        End If

        ' Also reached after a failed stage. In that case the reference exists but was not moved
        ' to PntZ0.
        Return ret

    End Function


End Class
