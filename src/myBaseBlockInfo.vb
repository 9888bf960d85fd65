' Carries the data of one base block as plain arrays and nullable numbers, with helpers that turn
' the stored location and direction into AutoCAD points and vectors. The shared
' Result_CalculatedSurface properties hold a single calculated result for all instances, so each
' new calculation overwrites the last one.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports TORTERIOAcadConn.Document

Partial Public Class ISHCT_Matten2

	Partial Friend Class myBaseBlockInfo

#Region "Enumerator"
		Enum enInsertOptions
			MoveUp
			MoveDown
			Text_moveLeft
			Text_moveRight
		End Enum
#End Region

#Region "Class definitions"

#Region "Property definitions"

#Region "Static"

		''' <summary>
		''' Shared, so one value is kept for the whole application rather than per base block.
		''' </summary>
		Public Shared Property Result_CalculatedSurface_Radius As Double

		Public Shared Property Result_CalculatedSurface_Side As Double
		Public Shared Property Result_CalculatedSurface_Center As Double()
		Public Shared Property Result_CalculatedSurface_Rot As Double()
		Public Shared Property Result_CalculatedSurface_StartPnt As Double()
		Public Shared Property Result_CalculatedSurface_EndPnt As Double()
#End Region

#Region "Non Static"

		Public Property EasySurfaceHandle As System.Nullable(Of Int64) = Nothing
		Public Property EasySurfaceReferences As System.Nullable(Of Int64)()
		Public Property TargetBlkDwgName As String = Nothing
		Public Property BaseSide As String = Nothing
		Public Property BaseBlkRefName As String = Nothing
		''' <summary>
		''' Nothing assigned to a Double gives 0.0, so BaseElevation, Tick and Ratio start at zero,
		''' not unset.
		''' </summary>
		Public Property BaseElevation As Double = Nothing
		Public Property BaseRef As String = Nothing
		Public Property Tick As Double = Nothing
		Public Property Ratio As Double = Nothing
		Public Property PolyRefArray As Double()()
		Public Property Direction As Double()
		Public Property Location As Double()
		''' <summary>
		''' Nullable, so a missing rotation can be told apart from a rotation of 0.
		''' </summary>
		Public Property Rotation As System.Nullable(Of Double)
		Public Property BaseBlock_AttrInserted_handle As System.Nullable(Of Int64)
#End Region
#End Region


#Region "Functions"

#Region "Shared functions"

#Region "selectBaseBlock"


#End Region

#Region "getParent/ChildBaseOfSelSubD"


#End Region

#Region "helper functions"


		''' <summary>
		''' Lifts a 2D point to the given elevation: (3, 4) at elevation 12 gives (3, 4, 12).
		''' </summary>
		Public Shared Function createBasePoint3d(ByVal inPnt As Point2d, ByVal BaseElevation As Double) As Point3d
			Return New Point3d(inPnt.X, inPnt.Y, BaseElevation)
		End Function

#End Region


#End Region


#Region "Non shared functions"

#Region "string representation"


#End Region

		''' <summary>
		''' The flag is not used; Location needs at least two elements, or an
		''' IndexOutOfRangeException is thrown.
		''' </summary>
		Public Function toPoint2d(ByVal arrLocOnly2d As Boolean) As Point2d
			Return New Point2d(Me.Location(0), Me.Location(1))
		End Function

		''' <summary>
		''' Needs at least three elements in Location; the flag is ignored.
		''' </summary>
		Public Function toPoint3d(ByVal arrLocOnly2d As Boolean) As Point3d
			Return New Point3d(Me.Location(0), Me.Location(1), Me.Location(2))
		End Function

		Public Function toVector2d(ByVal arrLocOnly2d As Boolean) As Vector2d
			Return New Vector2d(Me.Direction(0), Me.Direction(1))
		End Function

		''' <summary>
		''' Needs at least three elements in Direction; the flag is ignored.
		''' </summary>
		Public Function toVector3d(ByVal arrLocOnly2d As Boolean) As Vector3d
			Return New Vector3d(Me.Direction(0), Me.Direction(1), Me.Direction(2))
		End Function

		Public Class myResultInfo
			Public Property clayer As myLayer
		End Class

#End Region

#End Region

#End Region

	End Class

End Class
