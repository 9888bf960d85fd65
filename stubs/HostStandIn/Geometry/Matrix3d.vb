' Stand-in for the host CAD program's API (not the real library): the 4x4 transformation matrix.
Namespace Autodesk.AutoCAD.Geometry

    ' Row-major 4x4 matrix acting on column vectors (p' = M * p); A * B applies B first.
    ' The default value (Nothing) is the zero matrix.
    Public Structure Matrix3d
        Private m As Double()

        Private Sub New(values As Double())
            m = values
        End Sub

        Friend ReadOnly Property Element(row As Integer, col As Integer) As Double
            Get
                If m Is Nothing Then Return 0
                Return m(row * 4 + col)
            End Get
        End Property

        ''' <summary>
        ''' Identity is Friend here, while the library exposes Matrix3d.Identity publicly.
        ''' </summary>
        Friend Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        ' Rotation by angle (radians, counterclockwise looking against the axis) about the
        ' axis through center.
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal()
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim x = u.X, y = u.Y, z = u.Z
            Dim r = New Double() {
                t * x * x + c, t * x * y - s * z, t * x * z + s * y, 0,
                t * x * y + s * z, t * y * y + c, t * y * z - s * x, 0,
                t * x * z - s * y, t * y * z + s * x, t * z * z + c, 0,
                0, 0, 0, 1}
            Return About(center, New Matrix3d(r))
        End Function

        ''' <summary>
        ''' This three-factor scaling is a Friend helper of the stub; the library's public
        ''' Matrix3d.Scaling takes a single uniform factor and a center point.
        ''' </summary>
        Friend Shared Function Scaling(sx As Double, sy As Double, sz As Double, center As Point3d) As Matrix3d
            Return About(center, New Matrix3d(New Double() {sx, 0, 0, 0, 0, sy, 0, 0, 0, 0, sz, 0, 0, 0, 0, 1}))
        End Function

        ' The transform m (which keeps the origin fixed) moved so that it keeps center fixed.
        Private Shared Function About(center As Point3d, m As Matrix3d) As Matrix3d
            Dim cv = center.GetAsVector()
            Return Displacement(cv) * m * Displacement(cv.Negate())
        End Function

        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For r = 0 To 3
                For c = 0 To 3
                    a(r, c) = Element(r, c)
                Next
                a(r, r + 4) = 1
            Next
            For col = 0 To 3
                Dim piv = col
                For r = col + 1 To 3
                    If Math.Abs(a(r, col)) > Math.Abs(a(piv, col)) Then piv = r
                Next
                If Math.Abs(a(piv, col)) < 1.0E-300 Then Throw New InvalidOperationException("Matrix3d is singular.")
                If piv <> col Then
                    For c = 0 To 7
                        Dim tmp = a(col, c)
                        a(col, c) = a(piv, c)
                        a(piv, c) = tmp
                    Next
                End If
                Dim d = a(col, col)
                For c = 0 To 7
                    a(col, c) /= d
                Next
                For r = 0 To 3
                    If r <> col AndAlso a(r, col) <> 0 Then
                        Dim f = a(r, col)
                        For c = 0 To 7
                            a(r, c) -= f * a(col, c)
                        Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For r = 0 To 3
                For c = 0 To 3
                    res(r * 4 + c) = a(r, c + 4)
                Next
            Next
            Return New Matrix3d(res)
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim res(15) As Double
            For r = 0 To 3
                For c = 0 To 3
                    Dim sum = 0.0
                    For k = 0 To 3
                        sum += a.Element(r, k) * b.Element(k, c)
                    Next
                    res(r * 4 + c) = sum
                Next
            Next
            Return New Matrix3d(res)
        End Operator

        Friend Function Apply(p As Point3d) As Point3d
            Dim x = Element(0, 0) * p.X + Element(0, 1) * p.Y + Element(0, 2) * p.Z + Element(0, 3)
            Dim y = Element(1, 0) * p.X + Element(1, 1) * p.Y + Element(1, 2) * p.Z + Element(1, 3)
            Dim z = Element(2, 0) * p.X + Element(2, 1) * p.Y + Element(2, 2) * p.Z + Element(2, 3)
            Dim w = Element(3, 0) * p.X + Element(3, 1) * p.Y + Element(3, 2) * p.Z + Element(3, 3)
            If w <> 0 AndAlso w <> 1 Then Return New Point3d(x / w, y / w, z / w)
            Return New Point3d(x, y, z)
        End Function

        Friend Function ApplyVector(v As Vector3d) As Vector3d
            Return New Vector3d(Element(0, 0) * v.X + Element(0, 1) * v.Y + Element(0, 2) * v.Z,
                                Element(1, 0) * v.X + Element(1, 1) * v.Y + Element(1, 2) * v.Z,
                                Element(2, 0) * v.X + Element(2, 1) * v.Y + Element(2, 2) * v.Z)
        End Function
    End Structure

End Namespace
