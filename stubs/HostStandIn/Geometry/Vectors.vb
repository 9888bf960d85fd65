' Stand-in for the host CAD program's API (not the real library): points, vectors and scale factors.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property

        Public Function GetDistanceTo(p As Point2d) As Double
            Return Math.Sqrt((p.mX - mX) ^ 2 + (p.mY - mY) ^ 2)
        End Function

        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.mX - mX, p.mY - mY)
        End Function

        Public Function Add(v As Vector2d) As Point2d
            Return New Point2d(mX + v.X, mY + v.Y)
        End Function

        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return p.Add(v)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", mX, mY)
        End Function
    End Structure

    Public Structure Vector2d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double

        Public Sub New(x As Double, y As Double)
            mX = x
            mY = y
        End Sub

        ''' <summary>
        ''' X and Y are Friend in this stub, so code outside its assembly cannot read them; in
        ''' AutoCAD both properties of Vector2d are public.
        ''' </summary>
        Friend ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Friend ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        ' Direction angle measured counterclockwise from the X axis, in [0, 2*pi).
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(mY, mX)
                If a < 0 Then a += 2 * Math.PI
                If a >= 2 * Math.PI Then a = 0
                Return a
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY)
            End Get
        End Property

        ' Counterclockwise rotation by angle (radians).
        Public Function RotateBy(angle As Double) As Vector2d
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            Return New Vector2d(mX * c - mY * s, mX * s + mY * c)
        End Function

        Public Shared Operator *(v As Vector2d, f As Double) As Vector2d
            Return New Vector2d(v.mX * f, v.mY * f)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", mX, mY)
        End Function
    End Structure

    Public Structure Point3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.mX - mX) ^ 2 + (p.mY - mY) ^ 2 + (p.mZ - mZ) ^ 2)
        End Function

        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.mX - mX, p.mY - mY, p.mZ - mZ)
        End Function

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(mX, mY, mZ)
        End Function

        Public Function Add(v As Vector3d) As Point3d
            Return New Point3d(mX + v.X, mY + v.Y, mZ + v.Z)
        End Function

        Public Function ToArray() As Double()
            Return New Double() {mX, mY, mZ}
        End Function

        ' Coordinates of the point projected onto the plane, in the plane's own axes.
        Public Function Convert2d(plane As Plane) As Point2d
            Dim v = plane.Origin.GetVectorTo(Me)
            Return New Point2d(v.DotProduct(plane.XAxis), v.DotProduct(plane.YAxis))
        End Function

        ''' <summary>
        ''' Friend in this stub, unlike AutoCAD, where Point3d.TransformBy is public.
        ''' </summary>
        Friend Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me)
        End Function

        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return p.Add(v)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", mX, mY, mZ)
        End Function
    End Structure

    Public Structure Vector3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property

        ''' <summary>
        ''' XAxis and YAxis are Friend here, while AutoCAD exposes both as public shared properties,
        ''' like ZAxis.
        ''' </summary>
        Friend Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Friend Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
            End Get
        End Property

        Public Function Add(v As Vector3d) As Vector3d
            Return New Vector3d(mX + v.mX, mY + v.mY, mZ + v.mZ)
        End Function

        Public Function DivideBy(f As Double) As Vector3d
            Return New Vector3d(mX / f, mY / f, mZ / f)
        End Function

        Public Function Negate() As Vector3d
            Return New Vector3d(-mX, -mY, -mZ)
        End Function

        ' Angle between the two vectors, in [0, pi].
        Public Function GetAngleTo(v As Vector3d) As Double
            Return Math.Atan2(CrossProduct(v).Length, DotProduct(v))
        End Function

        ' Angle from this vector to v, counterclockwise about the reference vector, in [0, 2*pi).
        Public Function GetAngleTo(v As Vector3d, referenceVector As Vector3d) As Double
            Dim a = GetAngleTo(v)
            If a > 0 AndAlso CrossProduct(v).DotProduct(referenceVector) < 0 Then a = 2 * Math.PI - a
            Return a
        End Function

        ' Angle of the vector projected onto the plane, measured from the plane's X axis
        ' counterclockwise about its normal, in [0, 2*pi).
        Public Function AngleOnPlane(plane As Plane) As Double
            Return Convert2d(plane).Angle
        End Function

        ' Components of the vector along the plane's X and Y axes.
        Public Function Convert2d(plane As Plane) As Vector2d
            Return New Vector2d(DotProduct(plane.XAxis), DotProduct(plane.YAxis))
        End Function

        ''' <summary>
        ''' DotProduct, CrossProduct, GetNormal and TransformBy are Friend in this stub; AutoCAD's
        ''' Vector3d offers all four publicly.
        ''' </summary>
        Friend Function DotProduct(v As Vector3d) As Double
            Return mX * v.mX + mY * v.mY + mZ * v.mZ
        End Function

        Friend Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(mY * v.mZ - mZ * v.mY, mZ * v.mX - mX * v.mZ, mX * v.mY - mY * v.mX)
        End Function

        Friend Function GetNormal() As Vector3d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector3d(mX / l, mY / l, mZ / l)
        End Function

        Friend Function TransformBy(m As Matrix3d) As Vector3d
            Return m.ApplyVector(Me)
        End Function

        Public Shared Operator *(v As Vector3d, f As Double) As Vector3d
            Return New Vector3d(v.mX * f, v.mY * f, v.mZ * f)
        End Operator

        Public Shared Operator /(v As Vector3d, f As Double) As Vector3d
            Return v.DivideBy(f)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", mX, mY, mZ)
        End Function
    End Structure

    Public Structure Scale3d
        Private ReadOnly mX As Double
        Private ReadOnly mY As Double
        Private ReadOnly mZ As Double

        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            mX = x
            mY = y
            mZ = z
        End Sub

        ''' <summary>
        ''' The X, Y and Z factors are Friend here; AutoCAD's Scale3d makes them public.
        ''' </summary>
        Friend ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property

        Friend ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property

        Friend ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property
    End Structure

End Namespace
