' Stand-in for the host CAD program's API (not the real library): colours (index or true colour).
Imports System.ComponentModel
Imports System.Globalization

Namespace Autodesk.AutoCAD.Colors

    ''' <summary>
    ''' Has only ByAci and ByColor, while the real ColorMethod also has ByLayer, ByBlock and further
    ''' methods.
    ''' </summary>
    Public Enum ColorMethod As Short
        ByAci = 1
        ByColor = 2
    End Enum

    ' Text form (settings, drawing files): "r,g,b" for a true colour, the index alone for an
    ' index colour, e.g. "250,170,60" or "253".
    <TypeConverter(GetType(HostStandIn.ColorTextConverter))>
    Public NotInheritable Class Color
        Inherits MarshalByRefObject

        ''' <summary>
        ''' These are friend fields in this stub, while the real Color exposes ColorMethod,
        ''' ColorIndex, Red, Green and Blue as public read-only properties, so code outside this
        ''' assembly cannot read them here.
        ''' </summary>
        Friend ReadOnly Method As ColorMethod
        Friend ReadOnly ColorIndex As Short
        Friend ReadOnly Red As Byte
        Friend ReadOnly Green As Byte
        Friend ReadOnly Blue As Byte

        Private Sub New(method As ColorMethod, index As Short, r As Byte, g As Byte, b As Byte)
            Me.Method = method
            ColorIndex = index
            Red = r
            Green = g
            Blue = b
        End Sub

        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            If method = ColorMethod.ByColor Then Throw New ArgumentException("An index colour needs an index colour method.")
            Return New Color(method, index, 0, 0, 0)
        End Function

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, 0, red, green, blue)
        End Function

        Friend Shared Function Parse(text As String) As Color
            Dim parts = text.Split(","c).Select(Function(s) s.Trim()).ToArray()
            If parts.Length = 3 Then
                Return FromRgb(Byte.Parse(parts(0), CultureInfo.InvariantCulture), Byte.Parse(parts(1), CultureInfo.InvariantCulture), Byte.Parse(parts(2), CultureInfo.InvariantCulture))
            End If
            Return FromColorIndex(ColorMethod.ByAci, Short.Parse(text.Trim(), CultureInfo.InvariantCulture))
        End Function

        ' Approximate screen colour (index colours 1-9 exactly, other indexes as grey).
        Friend Function ToDrawingColor() As System.Drawing.Color
            If Method = ColorMethod.ByColor Then Return System.Drawing.Color.FromArgb(Red, Green, Blue)
            Select Case ColorIndex
                Case 1 : Return System.Drawing.Color.FromArgb(255, 0, 0)
                Case 2 : Return System.Drawing.Color.FromArgb(255, 255, 0)
                Case 3 : Return System.Drawing.Color.FromArgb(0, 255, 0)
                Case 4 : Return System.Drawing.Color.FromArgb(0, 255, 255)
                Case 5 : Return System.Drawing.Color.FromArgb(0, 0, 255)
                Case 6 : Return System.Drawing.Color.FromArgb(255, 0, 255)
                Case 7 : Return System.Drawing.Color.FromArgb(255, 255, 255)
                Case 8 : Return System.Drawing.Color.FromArgb(128, 128, 128)
                Case 9 : Return System.Drawing.Color.FromArgb(192, 192, 192)
                Case Else : Return System.Drawing.Color.Gray
            End Select
        End Function

        Public Overrides Function ToString() As String
            If Method = ColorMethod.ByColor Then Return String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", Red, Green, Blue)
            Return ColorIndex.ToString(CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim c = TryCast(obj, Color)
            Return c IsNot Nothing AndAlso c.ToString() = ToString()
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return ToString().GetHashCode()
        End Function
    End Class

End Namespace

Namespace HostStandIn

    ' Lets application settings (My.Settings) store Color values as text.
    Public Class ColorTextConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return Autodesk.AutoCAD.Colors.Color.Parse(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is Autodesk.AutoCAD.Colors.Color Then Return value.ToString()
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

End Namespace
