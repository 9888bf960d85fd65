' Holds one station along a mat path with right and left 3D cross-section polylines. It divides
' each polyline into points at the base item's segment width and derives a midpoint lying on the
' terrain surface. Segment points are computed lazily on the first read of SegPointsR or
' SegPointsL and then cached. getPntM reads the last point of each side, so calling it triggers
' that division. The midpoint is evaluated once and then only returned; PntM exposes it without
' computing it. The other properties expose point collections, 3D lengths and settable normalized
' lengths toward the previous segment line.
Partial Public Class ISHCT_Matten2

    Partial Friend Class mySegmentStation

        ''' <summary>
        ''' Fallback point: getPntM uses it for any side whose segment point collection is empty.
        ''' </summary>
        Private pPnt3D As Autodesk.AutoCAD.Geometry.Point3d
        ''' <summary>
        ''' Supplies pSegDistWidth, the spacing for both sides. It and the two cross-section
        ''' polylines must be set before SegPointsR or SegPointsL is first read.
        ''' </summary>
        Private pBaseItem As myBaseBlockInfo

        Private pPntM As Autodesk.AutoCAD.Geometry.Point3d
        Private pCrossSection3DR As Autodesk.AutoCAD.DatabaseServices.Polyline3d
        Private pCrossSection3DL As Autodesk.AutoCAD.DatabaseServices.Polyline3d

        Private pSegPointsL As Autodesk.AutoCAD.Geometry.Point3dCollection
        Private pSegPointsR As Autodesk.AutoCAD.Geometry.Point3dCollection


        Private pPointsToPrevSegLineC As Autodesk.AutoCAD.Geometry.Point3dCollection

        Friend ReadOnly Property SegPointsR As Autodesk.AutoCAD.Geometry.Point3dCollection
            Get
                If pSegPointsR Is Nothing Then
                    pSegPointsR = New Autodesk.AutoCAD.Geometry.Point3dCollection
                    'Segment Teilungspunkte berechnen
                    Dim bSegAbstandMindest As Double = Me.pBaseItem.pSegDistWidth

                    ' With a width of 0.5 and a length of 1.7, the loop places points at 0.5, 1.0
                    ' and 1.5, and the last-point step adds 1.7, giving four points. The 0.001
                    ' margin keeps the loop from reaching the end itself. For a length of 1.0, the
                    ' result is 0.5 then 1.0, not 1.0 twice. Distance 0 is never included.
                    Dim bPointPosMax As Double = Me.pCrossSection3DR.Length - 0.001
                    Dim bStep As Double = Me.pBaseItem.pSegDistWidth
                    For bPointPosCur As Double = bSegAbstandMindest To bPointPosMax Step bStep
                        pSegPointsR.Add(Me.pCrossSection3DR.GetPointAtDist(bPointPosCur))
                    Next
                    'letzter Punkt
                    If Me.pCrossSection3DR.Length > 0 Then
                        ' Rounding to 6 decimals can push the distance past the real length. In
                        ' that case it is pulled back to 0.99999 of the length so it stays on the
                        ' polyline.
                        Dim bLastPnt As Double = System.Math.Round(Me.pCrossSection3DR.Length, 6)
                        If bLastPnt > Me.pCrossSection3DR.Length Then
                            If Me.pCrossSection3DR.Length - bLastPnt < 0.00001 Then
                                bLastPnt = Me.pCrossSection3DR.Length * 0.99999
                            End If
                        End If
                        ' If GetPointAtDist still throws at the end, the point is taken at a
                        ' distance shortened by ToleranceAngle instead.
                        Try
                            pSegPointsR.Add(Me.pCrossSection3DR.GetPointAtDist(bLastPnt))
                        Catch ex As Exception
                            pSegPointsR.Add(Me.pCrossSection3DR.GetPointAtDist(bLastPnt - TORTERIO.ISHCT_Matten2.ToleranceAngle))
                        End Try
                    End If
                End If
                Return Me.pSegPointsR
            End Get
        End Property

        Friend ReadOnly Property SegPointsL As Autodesk.AutoCAD.Geometry.Point3dCollection
            Get
                ' Mirrors SegPointsR on the left polyline. A length of 0 yields an empty
                ' collection on either side, because the loop does not run and no last point is
                ' added.
                If pSegPointsL Is Nothing Then
                    pSegPointsL = New Autodesk.AutoCAD.Geometry.Point3dCollection
                    'Segment Teilungspunkte berechnen
                    Dim bSegAbstandMindest As Double = Me.pBaseItem.pSegDistWidth

                    Dim bPointPosMax As Double = Me.pCrossSection3DL.Length - 0.001
                    Dim bStep As Double = Me.pBaseItem.pSegDistWidth
                    For bPointPosCur As Double = bSegAbstandMindest To bPointPosMax Step bStep
                        pSegPointsL.Add(Me.pCrossSection3DL.GetPointAtDist(bPointPosCur))
                    Next
                    'letzter Punkt
                    If Me.pCrossSection3DL.Length > 0 Then
                        Dim bLastPnt As Double = System.Math.Round(Me.pCrossSection3DL.Length, 6)
                        If bLastPnt > Me.pCrossSection3DL.Length Then
                            If Me.pCrossSection3DL.Length - bLastPnt < 0.00001 Then
                                bLastPnt = Me.pCrossSection3DL.Length * 0.99999
                            End If
                        End If
                        Try
                            pSegPointsL.Add(Me.pCrossSection3DL.GetPointAtDist(bLastPnt))
                        Catch ex As Exception
                            pSegPointsL.Add(Me.pCrossSection3DL.GetPointAtDist(bLastPnt - TORTERIO.ISHCT_Matten2.ToleranceAngle))
                        End Try
                    End If
                End If
                Return Me.pSegPointsL
            End Get
        End Property

        Friend Function getPntM(ByRef Surf As Autodesk.Civil.DatabaseServices.Surface) As Autodesk.AutoCAD.Geometry.Point3d
            Dim bPntSeiteR As Autodesk.AutoCAD.Geometry.Point3d = Me.pPnt3D
            Dim bPntSeiteL As Autodesk.AutoCAD.Geometry.Point3d = Me.pPnt3D

            ' The midpoint is computed only once per instance. Later calls return the stored point
            ' even if a different surface is passed.
            If Not Me.pPntM_evaluated Then
                If Not Me.SegPointsR Is Nothing AndAlso Me.SegPointsR.Count > 0 Then
                    bPntSeiteR = Me.SegPointsR.Item(Me.SegPointsR.Count - 1)
                End If

                If Not Me.SegPointsL Is Nothing AndAlso Me.SegPointsL.Count > 0 Then
                    bPntSeiteL = Me.SegPointsL.Item(Me.SegPointsL.Count - 1)
                End If
                ' Uses the outer end of each cross-section, halfway between them in XY. The Z of
                ' 0.0 is only a placeholder until the surface height replaces it.
                Dim bPntM As New Autodesk.AutoCAD.Geometry.Point3d((bPntSeiteR.X + bPntSeiteL.X) / 2.0,
                                                                   (bPntSeiteR.Y + bPntSeiteL.Y) / 2.0,
                                                                   0.0)
                Dim bZdgm As Double = TORTERIO.ISHCT_CivilFunctions.ISHCT_getDgmZ(Surf, bPntM, True)
                Me.pPntM = New Autodesk.AutoCAD.Geometry.Point3d(bPntM.X, bPntM.Y, bZdgm)
                Me.pPntM_evaluated = True
            End If

            Return Me.pPntM
        End Function
        ''' <summary>
        ''' Returns the stored point without evaluating it. getPntM is what fills it in this code,
        ''' so call getPntM before relying on this value.
        ''' </summary>
        Friend ReadOnly Property PntM As Autodesk.AutoCAD.Geometry.Point3d
            Get
                Return Me.pPntM
            End Get
        End Property

        Friend ReadOnly Property PointsToPrevSegLineC As Autodesk.AutoCAD.Geometry.Point3dCollection
            Get
                Return Me.pPointsToPrevSegLineC
            End Get
        End Property
        Friend ReadOnly Property PointsToPrevSegLineR As Autodesk.AutoCAD.Geometry.Point3dCollection()
            Get
                Return Me.pPointsToPrevSegLineR
            End Get
        End Property
        Friend ReadOnly Property PointsToPrevSegLineL As Autodesk.AutoCAD.Geometry.Point3dCollection()
            Get
                Return Me.pPointsToPrevSegLineL
            End Get
        End Property

        Friend ReadOnly Property Len3DtoPrevSegLineC As Double
            Get
                Return Me.pLen3DtoPrevSegLineC
            End Get
        End Property
        Friend ReadOnly Property Len3DtoPrevSegLineR As Double()
            Get
                Return Me.pLen3DtoPrevSegLineR
            End Get
        End Property
        Friend ReadOnly Property Len3DtoPrevSegLineL As Double()
            Get
                Return Me.pLen3DtoPrevSegLineL
            End Get
        End Property

        ''' <summary>
        ''' Plain storage: nothing here computes the normalized values, so they hold whatever was
        ''' last assigned.
        ''' </summary>
        Friend Property Len3DtoPrevSegLineNormalizedC As Double
            Get
                Return Me.pLen3DtoPrevSegLineNormalizedC
            End Get
            Set(value As Double)
                Me.pLen3DtoPrevSegLineNormalizedC = value
            End Set
        End Property
        Friend Property Len3DtoPrevSegLineNormalizedR As Double()
            Get
                Return Me.pLen3DtoPrevSegLineNormalizedR
            End Get
            Set(value As Double())
                Me.pLen3DtoPrevSegLineNormalizedR = value
            End Set
        End Property
        Friend Property Len3DtoPrevSegLineNormalizedL As Double()
            Get
                Return Me.pLen3DtoPrevSegLineNormalizedL
            End Get
            Set(value As Double())
                Me.pLen3DtoPrevSegLineNormalizedL = value
            End Set
        End Property
    End Class

End Class
