' Holds project-wide settings and builds layer names, optionally prefixed with an application
' code.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2
	Partial Friend Class myProjectGlobalInfo

#Region "Properties"

		Public Property PolyRefArray As Point3d()

		Public Property scaleCorrection As Double = 1.0

#End Region

#Region "Global Settings properties"

		''' <summary>
		''' With the flag set, "APP" and "Rand" give "APP_Rand"; without it, only "Rand".
		''' </summary>
		Private Function getLayerName(AppPrefix As String, BaseName As String, UseAppPrefix As Boolean) As String

			Dim RetStr As String

			If UseAppPrefix Then
				RetStr = AppPrefix & "_" & BaseName
			Else
				RetStr = BaseName
			End If

			Return RetStr

		End Function

#End Region

	End Class


End Class
