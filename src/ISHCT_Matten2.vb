' Finds, erases and rebuilds the result drawings that belong to base blocks and roll blocks in the
' active AutoCAD drawing. A result entity is linked to its base block only through XData: the
' second item of its RESULTPOLY or RESULTBLOCK application data holds the base block's handle as
' hex text, and the lookup functions match that handle against the chosen base items. Roll blocks
' are found by a name prefix from the settings, then narrowed to a picked point by their two
' border curves. The break command chains these steps: pick a point, find exactly one roll,
' collect its old results, insert a new base block, erase the old results, then select the roll
' and regenerate its polylines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class ISHCT_Matten2

	Private Const RayMaxLength As Double = 10000.0
	Private Const ToleranceSegChordHeight As Double = 0.002

	''' <summary>
	''' A quarter turn in radians, about 1.5708.
	''' </summary>
	Private Shared pPiHalbe As Double = Math.PI / 2
	''' <summary>
	''' World XY plane through the origin; getRollsAtPoint projects roll borders onto it along Z, so
	''' distances there ignore elevation.
	''' </summary>
	Private Shared pPlaneXY As Plane = New Plane(Point3d.Origin, Vector3d.ZAxis)
	''' <summary>
	''' Set by BaseBlockAddedEventHandler to the last BlockReference it sees; stays ObjectId.Null
	''' until one arrives.
	''' </summary>
	Private Shared pBaseBlockBlRefAddedID As ObjectId = ObjectId.Null
	Private Shared pCenterLine2D_EventHandlerActive As Boolean = False
	Private Shared pCenterLine2D_DocumentLocked As Boolean = False

	''' <summary>
	''' Lets the user choose base blocks and erases all results linked to them, inside one locked
	''' transaction because objects are written.
	''' </summary>
	Friend Shared Sub deleteBaseBlockResults()
		Dim AcadDoc As Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc()
		Dim DocLock As DocumentLock = Nothing
		Dim TrAct As Transaction = Nothing
		Dim bOK As Boolean = True

		Try
			DocLock = AcadDoc.LockDocument()
			TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

			Dim BaseItems As List(Of myBaseBlockInfo) = Nothing

			If bOK Then
				BaseItems = myBaseBlockInfo.selectMultipleBaseBlocks(AcadDoc, TrAct)
				If BaseItems Is Nothing Then
					bOK = False
					ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Blöcke gewählt", True)
				End If
			End If

			If bOK Then bOK = deleteBaseBlockResults2(AcadDoc, TrAct, BaseItems)

			' Commits only when at least one result was erased; otherwise the transaction is
			' disposed uncommitted, which rolls it back.
			If bOK Then TrAct.Commit()

			' Runs only when no exception occurred, since the Catch skips it.
			Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

		Catch ex As Exception
			MsgBox("Fehler bei Löschen der Ergebnisdarstellung(en)" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
			bOK = False
		Finally
			If TrAct IsNot Nothing Then
				TrAct.Dispose()
				TrAct = Nothing
			End If
			If DocLock IsNot Nothing Then
				DocLock.Dispose()
				DocLock = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Returns True only if at least one valid, unerased result was erased, so the caller commits
	''' nothing when no results exist.
	''' </summary>
	Private Shared Function deleteBaseBlockResults2(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef BaseItems As List(Of myBaseBlockInfo)) As Boolean
		Dim RetVal As Boolean = False
		Dim ResultIds As ObjectIdCollection = getResultItemsByBaseBlocks(AcadDoc, TrAct, BaseItems)

		If ResultIds IsNot Nothing AndAlso ResultIds.Count > 0 Then
			For Each ResultId As ObjectId In ResultIds
				If ResultId.IsValid AndAlso Not ResultId.IsErased Then
					TrAct.GetObject(ResultId, OpenMode.ForWrite).Erase()
					RetVal = True
				End If
			Next
		End If

		Return RetVal
	End Function

	''' <summary>
	''' Scans every entity carrying either result XData and keeps those whose stored base handle
	''' equals the handle of one of BaseItems. The result is never Nothing, only empty; an entity
	''' may appear more than once if two base items share a handle.
	''' </summary>
	Friend Shared Function getResultItemsByBaseBlocks(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef BaseItems As List(Of myBaseBlockInfo)) As ObjectIdCollection
		Dim RetColl As New ObjectIdCollection()
		Dim SelSet As SelectionSet
		Dim AcadEd As Editor
		Dim DbObj As DBObject
		Dim XData As ResultBuffer
		Dim BaseHandle As Long

		If TrAct IsNot Nothing AndAlso BaseItems IsNot Nothing AndAlso BaseItems.Count > 0 Then
			AcadEd = AcadDoc.Editor
			SelSet = ISHAT_AcadFunctions.ISHAT_selectByEED(AcadEd, "TORTERIO_C3DMATTEN_RESULTPOLY,TORTERIO_C3DMATTEN_RESULTBLOCK")

			If SelSet IsNot Nothing AndAlso SelSet.Count > 0 Then
				For Each ObjId As ObjectId In SelSet.GetObjectIds()
					If ObjId.IsValid AndAlso Not ObjId.IsErased Then
						DbObj = TrAct.GetObject(ObjId, OpenMode.ForRead)
						' Polyline XData is checked first; the block XData is read only when the
						' entity has none.
						XData = DbObj.GetXDataForApplication("TORTERIO_C3DMATTEN_RESULTPOLY")
						If XData Is Nothing Then XData = DbObj.GetXDataForApplication("TORTERIO_C3DMATTEN_RESULTBLOCK")

						If XData IsNot Nothing Then
							' The second XData item holds the base block handle as a hex handle
							' string: "1267" becomes 4711. Non-hex text throws here.
							BaseHandle = CLng("&h" & XData.AsArray()(1).Value.ToString())

							For Each BaseItem As myBaseBlockInfo In BaseItems
								' Skips an entity whose own handle equals the stored handle, so a
								' base block tagged with its own handle is never collected as its
								' result.
								If DbObj.Handle.Value <> BaseHandle AndAlso BaseItem.pBlRefID.Handle.Value = BaseHandle Then
									' For a base item of direction type "PL", entities of exact
									' type Polyline are not collected; all other result types
									' still are.
									If BaseItem.DirectionType <> "PL" OrElse Not DbObj.GetType().Equals(GetType(Polyline)) Then
										RetColl.Add(DbObj.ObjectId)
									End If
								End If
							Next

							Debug.Print("")
						End If
					End If
				Next
			End If
		End If

		Return RetColl
	End Function

	''' <summary>
	''' Like getResultItemsByBaseBlocks for a single base item, but looks only at RESULTBLOCK XData
	''' and returns the first match, or ObjectId.Null when none is found.
	''' </summary>
	Friend Shared Function getResultItemsByBaseBlock_ROLL(ByRef AcadDoc As Document, ByRef TrAct As Transaction, ByRef BaseItem As myBaseBlockInfo) As ObjectId
		Dim RetId As ObjectId = Nothing

		If TrAct IsNot Nothing AndAlso BaseItem IsNot Nothing Then
			Dim SelSet As SelectionSet
			SelSet = ISHAT_AcadFunctions.ISHAT_selectByEED(AcadDoc.Editor, "TORTERIO_C3DMATTEN_RESULTBLOCK")

			If SelSet IsNot Nothing AndAlso SelSet.Count > 0 Then
				For Each ObjId As ObjectId In SelSet.GetObjectIds()
					If ObjId.IsValid AndAlso Not ObjId.IsErased Then
						Dim DbObj As DBObject = TrAct.GetObject(ObjId, OpenMode.ForRead)
						Dim XData As ResultBuffer = DbObj.GetXDataForApplication("TORTERIO_C3DMATTEN_RESULTBLOCK")

						If XData IsNot Nothing Then
							Dim BaseHandle As Long = CLng("&h" & XData.AsArray()(1).Value.ToString())

							If DbObj.Handle.Value <> BaseHandle AndAlso BaseItem.pBlRefID.Handle.Value = BaseHandle Then
								If BaseItem.DirectionType <> "PL" OrElse Not DbObj.GetType().Equals(GetType(Polyline)) Then
									RetId = DbObj.ObjectId
									Exit For
								End If
							End If

							Debug.Print("")
						End If
					End If
				Next
			End If
		End If

		Return RetId
	End Function

	''' <summary>
	''' Splits a roll at a picked point: the point must lie on exactly one roll, a base block is
	''' inserted there, the roll's old results are erased and its polylines are created again.
	''' </summary>
	Friend Shared Sub createBaseBlockAsBreak()
		Dim AcadDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument
		Dim DocLock As DocumentLock = Nothing
		Dim TrAct As Transaction = Nothing
		Dim bOK As Boolean = True

		' Clears the pickfirst selection; the last step sets it to the roll alone before
		' regeneration.
		If bOK Then AcadDoc.Editor.SetImpliedSelection(New ObjectId() {})

		Dim PickPnt As Point3d = Point3d.Origin

		If bOK Then
			If Not ISHAT_AcadFunctions.ISHAT_getPoint(AcadDoc, "Punkt für Rollenknick zeigen", PickPnt) Then
				ISHAT_AcadFunctions.ISHAT_SendMessage("Kein (gültiger) Punkt für Rollenknick gezeigt.", True)
				bOK = False
			End If
		End If

		Dim RollId As ObjectId = Nothing
		Dim ResultIds As ObjectIdCollection = Nothing

		If bOK Then
			' getRollsAtPoint returns Nothing instead of an empty collection, but both cases are
			' checked here.
			Dim RollIds As ObjectIdCollection = getRollsAtPoint(AcadDoc, PickPnt, False)

			If RollIds Is Nothing Then
				ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Rolle unter dieser Position gefunden.", True)
				bOK = False
			ElseIf RollIds.Count = 0 Then
				ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Rolle unter dieser Position gefunden.", True)
				bOK = False
			ElseIf RollIds.Count > 1 Then
				ISHAT_AcadFunctions.ISHAT_SendMessage("Mehr als eine Rolle unter dieser Position gefunden, Funktion gestoppt.", True)
				bOK = False
			Else
				RollId = RollIds(0)

				Try
					' This transaction only reads, so it runs without a document lock and is
					' disposed uncommitted.
					TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

					Dim RollBlRef As BlockReference = CType(TrAct.GetObject(RollId, OpenMode.ForRead), BlockReference)
					RollId = RollBlRef.ObjectId

					Dim BaseItems As New List(Of myBaseBlockInfo)
					BaseItems.Add(New myBaseBlockInfo(AcadDoc.Database, TrAct, RollBlRef.Name))

					' Result ids are gathered before the base block is inserted, so the later
					' erase step removes only results that existed at this point.
					ResultIds = getResultItemsByBaseBlocks(AcadDoc, TrAct, BaseItems)

				Catch ex As Exception
					MsgBox("Fehler bei Rollenknick (Rolle lesen)" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
					bOK = False
				Finally
					If TrAct IsNot Nothing Then
						TrAct.Dispose()
						TrAct = Nothing
					End If
				End Try
			End If
		End If

		If bOK Then
			Dim BaseItem As myBaseBlockInfo = myBaseBlockInfo.getBaseItemWithDefaults()
			' Any direction type other than GE… or KD… is replaced by "GE" for this block only; the
			' field is set, so the stored default type stays.
			If Not BaseItem.DirectionType.StartsWith("GE") AndAlso Not BaseItem.DirectionType.StartsWith("KD") Then BaseItem.pDirectionType = "GE"
			InsertBaseBlockManually(BaseItem, PickPnt.ToArray())
		End If

		If bOK Then
			Dim RollItem As myBaseBlockInfo = Nothing

			Try
				' Erasing writes to the database, so this step locks the document and commits.
				DocLock = AcadDoc.LockDocument()
				TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

				Dim RollBlRef As BlockReference = CType(TrAct.GetObject(RollId, OpenMode.ForRead), BlockReference)
				RollId = RollBlRef.ObjectId

				' Rebuilt from the roll's block name so that its pBlRefID is available for the
				' selection below.
				RollItem = New myBaseBlockInfo(AcadDoc.Database, TrAct, RollBlRef.Name)

				For Each ResultId As ObjectId In ResultIds
					If ResultId.IsValid AndAlso Not ResultId.IsErased Then TrAct.GetObject(ResultId, OpenMode.ForWrite).Erase()
				Next

				TrAct.Commit()

			Catch ex As Exception
				MsgBox("Fehler bei Rollenknick (alte Ergebnisse löschen)" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
				bOK = False
			Finally
				If TrAct IsNot Nothing Then
					TrAct.Dispose()
					TrAct = Nothing
				End If
				If DocLock IsNot Nothing Then
					DocLock.Dispose()
					DocLock = Nothing
				End If
			End Try

			If bOK Then
				' createPolysByBlock receives Nothing and works on this implied selection, which
				' holds the roll alone.
				AcadDoc.Editor.SetImpliedSelection(New ObjectId() {RollItem.pBlRefID})
				createPolysByBlock(Nothing)
			End If
		End If
	End Sub

	''' <summary>
	''' Prompts until the user picks a block whose name starts with the roll prefix, compared
	''' case-insensitively. Returns the pick result, or Nothing on cancel or on any exception; a
	''' non-roll block only gives a message and prompts again.
	''' </summary>
	Private Shared Function getRollAndPoint(ByRef AcadDoc As Document) As PromptEntityResult
		Dim RetVal As PromptEntityResult = Nothing
		Dim TrAct As Transaction = Nothing

		Try
			Dim PrEntOpt As New PromptEntityOptions("Position für Bahn-Knick/-Teilung")
			PrEntOpt.SetRejectMessage("Kein Block selektiert")
			PrEntOpt.AddAllowedClass(GetType(BlockReference), True)

			Do
				Try
					Dim PrEntRes As PromptEntityResult = AcadDoc.Editor.GetEntity(PrEntOpt)

					If PrEntRes IsNot Nothing AndAlso PrEntRes.Status = PromptStatus.OK AndAlso PrEntRes.ObjectId.IsValid Then
						' Started once on the first valid pick and reused for later picks; the
						' Finally disposes it.
						If TrAct Is Nothing Then TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

						Dim RollBlRef As BlockReference = CType(TrAct.GetObject(PrEntRes.ObjectId, OpenMode.ForRead), BlockReference)

						If RollBlRef.Name.ToUpper() Like My.Settings.Matten_DestBlockNamePrefix.ToUpper() & "*" Then
							RetVal = PrEntRes
							Exit Do
						End If

						ISHAT_AcadFunctions.ISHAT_SendMessage("Kein Rollenblock gewählt", True)

					ElseIf PrEntRes IsNot Nothing AndAlso PrEntRes.Status = PromptStatus.Cancel Then
						RetVal = Nothing
						Exit Do
					End If

				Catch ex As Exception
					ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Rollenblock-Auswahl.", True)
					RetVal = Nothing
					Exit Do
				End Try
			Loop

		Catch ex As Exception
			ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Rollenblock-Auswahl.", True)
			RetVal = Nothing
		Finally
			If TrAct IsNot Nothing Then
				TrAct.Dispose()
				TrAct = Nothing
			End If
		End Try

		Return RetVal
	End Function

	''' <summary>
	''' Collects rolls whose border strip contains the point. A roll is kept when the point lies
	''' inside its extents in XY and closer to both projected borders than the borders are apart.
	''' Any exception ends the scan with the rolls found so far; no match gives Nothing.
	''' </summary>
	Private Shared Function getRollsAtPoint(ByRef AcadDoc As Document, ByRef Pnt As Point3d, Optional stopAtFirstObj As Boolean = False) As ObjectIdCollection
		Dim RetColl As New ObjectIdCollection()
		Dim RollIds As ObjectIdCollection = findRollBlRefs(AcadDoc)
		Dim TrAct As Transaction
		Dim PntXY As Point3d

		If RollIds IsNot Nothing AndAlso RollIds.Count > 0 Then
			TrAct = Nothing

			Try
				TrAct = AcadDoc.Database.TransactionManager.StartTransaction()
				' Z is dropped because the borders are compared after projection onto the XY
				' plane.
				PntXY = New Point3d(Pnt.X, Pnt.Y, 0.0)

				For Each RollId As ObjectId In RollIds
					If RollId.IsValid AndAlso Not RollId.IsErased Then
						Dim RollBlRef As BlockReference = CType(TrAct.GetObject(RollId, OpenMode.ForRead), BlockReference)
						Dim RollExt As Extents3d = RollBlRef.GeometricExtents

						' A cheap bounding-box test in XY; only rolls passing it have their
						' borders cloned and projected.
						If Pnt.X >= RollExt.MinPoint.X AndAlso Pnt.X <= RollExt.MaxPoint.X AndAlso Pnt.Y >= RollExt.MinPoint.Y AndAlso Pnt.Y <= RollExt.MaxPoint.Y Then
							Dim Borders As DBObjectCollection = findRollBorders(TrAct, RollBlRef)

							If Borders IsNot Nothing Then
								' Clones are transformed into world coordinates, so the block
								' definition's own curves stay unchanged.
								Dim BorderFirst As Curve = CType(Borders(0).Clone(), Curve)
								Dim BorderSecond As Curve = CType(Borders(1).Clone(), Curve)

								BorderFirst.TransformBy(RollBlRef.BlockTransform)
								BorderSecond.TransformBy(RollBlRef.BlockTransform)

								' Width is the 3D distance between the two border start points,
								' taken before projection.
								Dim RollWidth As Double = BorderFirst.StartPoint.DistanceTo(BorderSecond.StartPoint)
								Dim ProjFirst As Curve = BorderFirst.GetProjectedCurve(pPlaneXY, Vector3d.ZAxis)
								Dim ProjSecond As Curve = BorderSecond.GetProjectedCurve(pPlaneXY, Vector3d.ZAxis)
								Dim DistFirst As Double = ProjFirst.GetClosestPointTo(PntXY, False).DistanceTo(PntXY)
								Dim DistSecond As Double = ProjSecond.GetClosestPointTo(PntXY, False).DistanceTo(PntXY)
								ProjFirst.Dispose()
								ProjSecond.Dispose()

								' With borders 2.0 apart, a point 0.5 from one and 1.5 from the
								' other passes; a point 2.5 from one and 0.5 from the other lies
								' outside the strip and fails.
								If DistFirst < RollWidth AndAlso DistSecond < RollWidth Then
									RetColl.Add(RollBlRef.ObjectId)
									If stopAtFirstObj Then
										Exit For
									End If
								End If

								If BorderFirst IsNot Nothing Then BorderFirst.Dispose()
								If BorderSecond IsNot Nothing Then BorderSecond.Dispose()
							End If
						End If
					End If
				Next

			Catch ex As Exception
			Finally
				If TrAct IsNot Nothing Then
					TrAct.Dispose()
					TrAct = Nothing
				End If
			End Try
		End If

		If RetColl IsNot Nothing AndAlso RetColl.Count = 0 Then RetColl = Nothing

		Return RetColl
	End Function

	''' <summary>
	''' Selects every block reference whose name starts with the roll prefix; gives Nothing when
	''' there is none or the selection throws.
	''' </summary>
	Friend Shared Function findRollBlRefs(ByRef AcadDoc As Document) As ObjectIdCollection
		Dim RetColl As ObjectIdCollection = Nothing

		Try
			Dim SelSet As SelectionSet
			SelSet = ISHAT_AcadFunctions.ISHAT_selectBlRefs(AcadDoc.Editor, My.Settings.Matten_DestBlockNamePrefix & "*", "*", True, False, "")

			If SelSet IsNot Nothing AndAlso SelSet.Count > 0 Then RetColl = New ObjectIdCollection(SelSet.GetObjectIds())

		Catch ex As Exception
		End Try

		Return RetColl
	End Function

	''' <summary>
	''' Returns the two border curves of a roll's block definition, opened in the caller's
	''' transaction, so they are usable only while it stays open.
	''' </summary>
	Friend Shared Function findRollBorders(ByRef TrAct As Transaction, ByRef RollBlRef As BlockReference) As DBObjectCollection
		Dim RetColl As New DBObjectCollection()
		Dim LayerRight As String = myProjectGlobalInfo.getglobalSettings().getLayerNamePoly3D_Right() & "*"
		Dim LayerLeft As String = myProjectGlobalInfo.getglobalSettings().getLayerNamePoly3D_Left() & "*"
		Dim RollBtr As BlockTableRecord = CType(TrAct.GetObject(RollBlRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

		For Each EntId As ObjectId In RollBtr
			' Like "*LINE" keeps every entity whose DXF name ends in LINE, which includes lines
			' and polylines.
			If EntId.IsValid AndAlso Not EntId.IsErased AndAlso EntId.ObjectClass.DxfName Like "*LINE" Then
				Dim EntCurve As Curve = TryCast(TrAct.GetObject(EntId, OpenMode.ForRead), Curve)
				If EntCurve IsNot Nothing AndAlso (EntCurve.Layer Like LayerRight OrElse EntCurve.Layer Like LayerLeft) Then RetColl.Add(EntCurve)
			End If
		Next

		' Exactly two borders are required; one, three or none give Nothing. Their order follows
		' the block definition, not left before right.
		If RetColl IsNot Nothing AndAlso Not RetColl.Count = 2 Then RetColl = Nothing

		Return RetColl
	End Function

	''' <summary>
	''' Keeps only the latest block reference; each new one overwrites the shared id.
	''' </summary>
	Private Shared Sub BaseBlockAddedEventHandler(sender As Object, e As ObjectEventArgs)
		If e IsNot Nothing AndAlso e.DBObject IsNot Nothing AndAlso TypeOf e.DBObject Is BlockReference Then pBaseBlockBlRefAddedID = e.DBObject.ObjectId
	End Sub

End Class
