' Shared helpers for an AutoCAD .NET add-in. They cover the active document and command line,
' layer and block table lookups, layer creation, prompt- and filter-based selection of curves and
' block references, block insertion with attributes, attribute values, curve intersection and
' sampling, breaking polylines, and marking entities with extended data. Most members work inside
' a Transaction the caller opens and commits, and they write nothing to the drawing on their own.
' ISHAT_getLayerNames, ISHAT_getBlockNames, ISHAT_getBlockDefAttributes(String),
' ISHAT_regEEDAppNames and ISHAT_breakPoly start their own transaction on the database they use.
' Failures are handled in three ways: some members rethrow wrapped in a new exception with a
' German message, some report through ISHAT_SendMessage and return Nothing, and some swallow the
' error and return Nothing or Null.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports System.IO
Imports Utils = Autodesk.AutoCAD.Internal.Utils


''' <summary>
''' The class has no fields, so nothing is kept between calls; every editor, database and
''' transaction comes from a parameter or from the active document at call time.
''' </summary>
Public Class ISHAT_AcadFunctions

#Region "Acad Document"

    ''' <summary>
    ''' Looks up the active editor on every call. ISHAT_getActiveAcadDocED throws when no document
    ''' is active, so that case reaches the caller as a rethrown exception rather than as False.
    ''' </summary>
    Friend Shared Function ISHAT_SendMessage(ByVal MsgStr As String,
                                             Optional ByVal SendVbNewline As Boolean = True) As Boolean
        Dim ret As Boolean = True

        Try
            Dim AcadDocED As Editor = ISHAT_getActiveAcadDocED()
            If AcadDocED IsNot Nothing Then
                ret = ISHAT_SendMessage(AcadDocED, MsgStr, SendVbNewline)
            Else
                ret = False
            End If

        Catch ex As Exception
            ret = False
            Throw New Exception("Unbekannter Fehler in Funktion: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.ISHAT_SendMessage'", ex)
        End Try

        Return ret
    End Function

    Friend Shared Function ISHAT_SendMessage(ByRef AcadDocED As Editor,
                                             ByVal MsgStr As String,
                                             Optional ByVal SendVbNewline As Boolean = True) As Boolean
        Dim ret As Boolean = True

        Try
            If AcadDocED IsNot Nothing Then
                Dim MsgOutStr As String = MsgStr
                ' The newline is added only when it is requested and not already there. For
                ' example, "Fertig" is written as "Fertig" plus vbNewLine, while a text that
                ' already ends in vbNewLine is written unchanged.
                If Not MsgStr.EndsWith(vbNewLine) AndAlso SendVbNewline Then MsgOutStr &= vbNewLine
                AcadDocED.WriteMessage(MsgOutStr)
                ' Pumps the Windows message queue so the command line repaints at once, which
                ' matters when messages are written during a long loop inside one command.
                System.Windows.Forms.Application.DoEvents()
            Else
                ret = False
            End If
        Catch ex As Exception
            ret = False
            Throw New Exception("Unbekannter Fehler in Funktion: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.ISHAT_SendMessage'", ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns the MDI active document. When there is none, the inner exception is caught and
    ''' wrapped again, so callers get an exception and never Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_getActiveAcadDoc() As Document
        Dim ret As Document = Nothing

        Try
            Dim AcadDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If AcadDoc IsNot Nothing Then
                ret = AcadDoc
            Else
                ret = Nothing
                Throw New Exception("Fehler bei Auswertung 'aktives Dokument' in Function: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.AN_getActiveAcadDoc'")
            End If
        Catch ex As Exception
            ret = Nothing
            Throw New Exception("Unbekannter Fehler in Funktion: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.AN_getActiveAcadDoc'", ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Gets the editor of the active document, with the same throwing behaviour as
    ''' ISHAT_getActiveAcadDoc.
    ''' </summary>
    Friend Shared Function ISHAT_getActiveAcadDocED() As Editor
        Dim ret As Editor = Nothing

        Try
            Dim AcadDoc As Document = ISHAT_getActiveAcadDoc()
            If AcadDoc IsNot Nothing Then
                ret = AcadDoc.Editor()
            Else
                ret = Nothing
                Throw New Exception("Fehler bei Auswertung 'aktives Dokument' in Function: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.AN_getActiveAcadDocED'")
            End If
        Catch ex As Exception
            ret = Nothing
            Throw New Exception("Unbekannter Fehler in Funktion: 'TORTERIO_CivilTools.TORTERIO_CivilTools_AcadFunctions.AN_getActiveAcadDocED'", ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Gives the ActiveX COM document for code that uses the Interop types. AcadDoc must not be
    ''' Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_getAcadDocCOM(ByRef AcadDoc As Document) As AcadDocument
        Return AcadDoc.GetAcadDocument
    End Function

#End Region

#Region "Modelspace"

    ''' <summary>
    ''' Opens the block table read-only and returns the model space record in the requested mode.
    ''' Any failure is swallowed and gives Nothing, so callers must check the result before using
    ''' it.
    ''' </summary>
    Friend Shared Function ISHAT_getModelSpace(ByRef AcadDocDB As Database,
                                               ByRef TrAct As Transaction,
                                               ByVal OpenMode As OpenMode) As BlockTableRecord
        Dim ret As BlockTableRecord = Nothing

        Try
            Dim BlTbl As BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, OpenMode.ForRead, False)
            ret = TrAct.GetObject(BlTbl("*MODEL_SPACE"), OpenMode, False)
        Catch ex As Exception

        End Try

        Return ret
    End Function


#End Region

#Region "Layer"

    Friend Shared Function ISHAT_getLayerNames() As List(Of String)
        Dim ret As New List(Of String)
        Dim AcadDocDB As Database = ISHAT_getActiveAcadDoc.Database
        Dim TrAct As Transaction = Nothing

        Try
            ' The transaction is only read through and is never committed; disposing it in Finally
            ' ends it without changing the drawing.
            TrAct = AcadDocDB.TransactionManager.StartTransaction
            Dim LayTbl As LayerTable = TrAct.GetObject(AcadDocDB.LayerTableId, OpenMode.ForRead)
            For Each LayObjID As ObjectId In LayTbl
                If LayObjID.IsValid AndAlso Not LayObjID.IsErased Then
                    Dim LayTblRec As LayerTableRecord = TrAct.GetObject(LayObjID, OpenMode.ForRead)
                    ret.Add(LayTblRec.Name)
                End If
            Next
        Catch ex As Exception
            ' On failure the caller gets Nothing, not a partial list, and a message appears on the
            ' command line.
            ret = Nothing
            ISHAT_SendMessage("Fehler bei der Auswertung der Layer")
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns an existing layer opened in the requested mode, or, when createIfNotExists is True,
    ''' creates one with the given properties. The caller's transaction must be committed for a new
    ''' layer to persist. The table is always opened for write, even when the layer already exists.
    ''' </summary>
    Public Shared Function ISHAT_createLayer(ByRef TrAct As Transaction,
                                             ByRef AcadDocDB As Database,
                                             ByVal LayerName As String,
                                             ByVal OpenMode As OpenMode,
                                             Optional ByVal ColorIndex As Short = 7,
                                             Optional ByVal TrueColor As Integer = -1,
                                             Optional ByVal LineWidth As Double = 0,
                                             Optional ByVal LineType As String = "",
                                             Optional ByVal Plotable As Boolean = True,
                                             Optional ByVal createIfNotExists As Boolean = True,
                                             Optional ByVal Transparency As Short = 0) As LayerTableRecord
        Dim ret As LayerTableRecord = Nothing

        ' A Nothing, empty or blank name throws at once. Exceptions inside the Try are rethrown
        ' wrapped as "Fehler beim Erstellen eines Layers".
        If LayerName IsNot Nothing AndAlso LayerName.Trim.Length > 0 Then
            Try
                Dim LayTbl As LayerTable = CType(TrAct.GetObject(AcadDocDB.LayerTableId, OpenMode.ForWrite, False), LayerTable)
                If LayTbl IsNot Nothing Then
                    If LayTbl.Has(LayerName) Then
                        Dim LayID As ObjectId = LayTbl(LayerName)
                        ' When the table reports the name but the id found is erased, the loop
                        ' below looks for a live record with the same name, compared
                        ' case-insensitively through ToUpper.
                        If LayID.IsValid AndAlso Not LayID.IsErased Then
                            ret = TrAct.GetObject(LayID, OpenMode, False)
                        Else
                            For Each LayID In LayTbl
                                If LayID.IsValid AndAlso Not LayID.IsErased Then
                                    Dim TmpLayTblRec As LayerTableRecord = TrAct.GetObject(LayID, OpenMode.ForRead)
                                    If TmpLayTblRec IsNot Nothing AndAlso TmpLayTblRec.Name.ToUpper = LayerName.ToUpper Then
                                        ret = TmpLayTblRec
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                    If ret Is Nothing Then
                        If createIfNotExists Then
                            Dim LayTblRec As New LayerTableRecord
                            LayTblRec.Name = LayerName
                            ' TrueColor takes precedence over ColorIndex. A negative TrueColor,
                            ' which is the default -1, falls back to the ACI index, and ColorIndex
                            ' 0 or less leaves the record's default color.
                            If TrueColor >= 0 Then
                                ' Each byte is masked out and divided down; "/" is floating-point
                                ' division, but the masked values divide exactly. For example,
                                ' &H123456 gives red &H12 = 18, green &H34 = 52 and blue &H56 =
                                ' 86.
                                Dim red As Byte = CByte(((TrueColor And &HFF0000) / 256) / 256)
                                Dim green As Byte = CByte(((TrueColor And &HFF00) / 256))
                                Dim blue As Byte = CByte(TrueColor And &HFF)
                                LayTblRec.Color = Color.FromRgb(red, green, blue)
                            ElseIf ColorIndex > 0 Then
                                LayTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, ColorIndex)
                            End If
                            LayTblRec.LineWeight = LineWidth
                            LayTblRec.IsPlottable = Plotable
                            If Not String.IsNullOrEmpty(LineType) Then
                                Dim LineTypTable As LinetypeTable = TrAct.GetObject(AcadDocDB.LinetypeTableId, OpenMode.ForRead)
                                If LineTypTable.Has(LineType) Then
                                    Dim LineTypID As ObjectId = LineTypTable(LineType)
                                    LayTblRec.LinetypeObjectId = LineTypID
                                End If
                            End If
                            ' The record is added to the table before it is registered with the
                            ' transaction; the transaction takes the new object only once it has
                            ' an owner.
                            LayTbl.Add(LayTblRec)
                            TrAct.AddNewlyCreatedDBObject(LayTblRec, True)
                            LayTblRec.IsFrozen = False
                            ret = LayTblRec
                            ' Transparency is a percentage from 0 to 90 and is converted to an
                            ' alpha value where 255 is opaque. For example, 50 gives Fix(255 * 50
                            ' / 100) = Fix(127.5) = 127, and the default 0 gives 255. Values
                            ' outside 0 to 90 leave the layer's transparency unset.
                            If Transparency >= 0 AndAlso Transparency <= 90 Then
                                LayTblRec.Transparency = New Transparency(CByte(Fix(255 * (100 - Transparency) / 100)))
                            End If
                        Else
                            ret = Nothing
                        End If
                    End If
                    LayTbl = Nothing
                Else
                    Throw New Exception("Zugriff auf LayerTable fehlerhaft.")
                End If
            Catch ex As Exception
                Throw New Exception("Fehler beim Erstellen eines Layers", ex)
            End Try
        Else
            Throw New Exception("Kein Layername angegeben.")
        End If

        Return ret
    End Function

#End Region

#Region "BlockReferenzen"

    ''' <summary>
    ''' Collects the names of named, user-defined blocks. Anonymous blocks, proxies and layout
    ''' blocks such as model and paper space are skipped. When MustHaveAttributes is True, a block
    ''' qualifies only if it has at least one non-constant attribute definition.
    ''' </summary>
    Friend Shared Function ISHAT_getBlockNames(ByVal MustHaveAttributes As Boolean) As List(Of String)
        Dim ret As New List(Of String)
        Dim AcadDocDB As Database = ISHAT_getActiveAcadDoc.Database
        Dim TrAct As Transaction = Nothing

        Try
            TrAct = AcadDocDB.TransactionManager.StartTransaction
            Dim BlTbl As BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, OpenMode.ForRead)
            For Each BlID As ObjectId In BlTbl
                If BlID.IsValid AndAlso Not BlID.IsErased Then
                    Dim BlTblRec As BlockTableRecord = TrAct.GetObject(BlID, OpenMode.ForRead)
                    If Not BlTblRec.IsAnonymous AndAlso Not BlTblRec.IsAProxy AndAlso Not BlTblRec.IsLayout Then
                        If Not MustHaveAttributes Then
                            ret.Add(BlTblRec.Name)
                        Else
                            ' The private overload returns Nothing rather than an empty collection
                            ' when nothing matches, so both checks are needed.
                            Dim BlAtts As DBObjectCollection = ISHAT_getBlockDefAttributes(TrAct, BlTblRec, True)
                            If BlAtts IsNot Nothing AndAlso BlAtts.Count > 0 Then
                                ret.Add(BlTblRec.Name)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ret = Nothing
            ISHAT_SendMessage("Fehler bei der Auswertung der Blocknamen")
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Finds a block definition opened read-only and throws when the name is not found or when a
    ''' parameter is Nothing. This is unlike the four-parameter overload, which returns Nothing when
    ''' the block is missing.
    ''' </summary>
    Friend Shared Function ISHAT_getBlockDef(ByRef TrAct As Transaction,
                                             ByRef AcadDocDB As Database,
                                             ByVal BlockName As String) As BlockTableRecord

        Dim ret As BlockTableRecord = Nothing

        If TrAct IsNot Nothing AndAlso AcadDocDB IsNot Nothing Then
            Dim BlTbl As BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, OpenMode.ForRead)

            ' When the table reports the name but its id is erased, a live record with a
            ' case-insensitively equal name is looked for instead.
            If BlTbl.Has(BlockName) Then
                Dim BlDefID As ObjectId = BlTbl(BlockName)
                If BlDefID.IsValid AndAlso Not BlDefID.IsErased Then
                    ret = TrAct.GetObject(BlDefID, OpenMode.ForRead)
                Else
                    For Each BlID As ObjectId In BlTbl
                        If BlID.IsValid AndAlso Not BlID.IsErased Then
                            Dim BlTblRec As BlockTableRecord = TrAct.GetObject(BlID, OpenMode.ForRead)
                            If BlTblRec.Name.ToUpper = BlockName.ToUpper Then
                                ret = BlTblRec
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            If ret Is Nothing Then
                Throw New Exception("kein Block mit Name '" & BlockName & "' in Datenbank vorhanden 'ISHAT_getBlockDef'")
            End If
        Else
            Throw New Exception("Unzureichende Parameter in Funktion 'ISHAT_getBlockDef'")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns the tags of the block's non-constant attribute definitions, and an empty list when
    ''' there are none. A missing block makes ISHAT_getBlockDef throw, which ends here as Nothing
    ''' plus a command-line message.
    ''' </summary>
    Friend Shared Function ISHAT_getBlockDefAttributes(ByVal BlockName As String) As List(Of String)
        Dim ret As New List(Of String)
        Dim AcadDocDB As Database = ISHAT_getActiveAcadDoc.Database
        Dim TrAct As Transaction = Nothing

        Try
            TrAct = AcadDocDB.TransactionManager.StartTransaction
            Dim BlTblRec As BlockTableRecord = ISHAT_getBlockDef(TrAct, AcadDocDB, BlockName)
            If BlTblRec IsNot Nothing Then
                Dim Attribs As DBObjectCollection = ISHAT_getBlockDefAttributes(TrAct, BlTblRec, True)
                If Attribs IsNot Nothing AndAlso Attribs.Count > 0 Then
                    For Each Obj As DBObject In Attribs
                        ' The implicit conversion holds because the private overload only collects
                        ' objects opened from ATTDEF entries.
                        Dim AttDef As AttributeDefinition = Obj
                        ret.Add(AttDef.Tag)
                    Next
                End If
            End If
        Catch ex As Exception
            ret = Nothing
            ISHAT_SendMessage("Fehler bei der Abfrage der Blockattribute, in Funktion 'ISHAT_getBlockDefAttributes'")
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Collects the attribute definitions of one block definition, optionally skipping constant
    ''' ones. An empty result is disposed and returned as Nothing, and a Nothing argument throws.
    ''' </summary>
    Private Shared Function ISHAT_getBlockDefAttributes(ByRef TrAct As Transaction,
                                                        ByRef BlTabRec As BlockTableRecord,
                                                        ByVal OnlyNonConstantAttributes As Boolean) As DBObjectCollection
        Dim ret As New DBObjectCollection

        If TrAct IsNot Nothing AndAlso BlTabRec IsNot Nothing Then
            For Each ElemID As ObjectId In BlTabRec
                If ElemID.IsValid AndAlso Not ElemID.IsErased Then
                    ' Checking the DXF class name on the ObjectId avoids opening entities that are
                    ' not attribute definitions.
                    If ElemID.ObjectClass.DxfName.ToUpper = "ATTDEF" Then
                        Dim AttDef As AttributeDefinition = TrAct.GetObject(ElemID, OpenMode.ForRead)
                        If OnlyNonConstantAttributes Then
                            If Not AttDef.Constant Then
                                ret.Add(AttDef)
                            End If
                        Else
                            ret.Add(AttDef)
                        End If
                    End If
                End If
            Next
        Else
            Throw New Exception("Unzureichende Parameter in Funktion 'ISHAT_getBlockDefAttributes'")
        End If
        If ret.Count = 0 Then
            ret.Dispose()
            ret = Nothing
        End If

        Return ret
    End Function


#End Region

#Region "Polylinien"

    Friend Shared Function ISHAT_getCurvesByLayer(ByRef Editor As Editor,
                                                  ByVal LayerNames As String,
                                                  ByVal ModelSpaceOnly As Boolean) As SelectionSet
        Dim ret As SelectionSet = Nothing
        ' LayerNames is used as a layer-name pattern in the selection filter, so wildcards and
        ' comma-separated lists work; an empty or blank value becomes "*" for all layers. Nothing
        ' throws on Trim.
        Dim LayerFilter As String = LayerNames.Trim
        If LayerFilter.Length = 0 Then LayerFilter = "*"

        Dim SelSetResult As PromptSelectionResult
        Dim SelSetFilterBuf As New ResultBuffer
        ' Group code 410 set to "Model" keeps the selection to model space entities.
        If ModelSpaceOnly Then SelSetFilterBuf.Add(New TypedValue(DxfCode.LayoutName, "Model"))
        SelSetFilterBuf.Add(New TypedValue(DxfCode.Start, "POLYLINE,LWPOLYLINE,3DPOLYLINE,LINE,ARC,CIRCLE"))
        SelSetFilterBuf.Add(New TypedValue(DxfCode.LayerName, LayerFilter))
        Dim SelSetOpts As New PromptSelectionOptions
        Dim SelSetFilter As New SelectionFilter(SelSetFilterBuf.AsArray)

        ' SelectAll does not prompt the user. When nothing matches, the status is not OK and
        ' Nothing is returned instead of an empty set.
        SelSetResult = Editor.SelectAll(SelSetFilter)
        If SelSetResult.Status = PromptStatus.OK AndAlso SelSetResult.Value IsNot Nothing AndAlso SelSetResult.Value.Count > 0 Then
            ret = SelSetResult.Value
        Else
            ret = Nothing
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Prompts for one curve-type entity and returns its id, or ObjectId.Null when the user
    ''' cancels. Passing True to AddAllowedClass allows only the listed classes exactly, not classes
    ''' derived from them.
    ''' </summary>
    Friend Shared Function ISHAT_selectCurveSingle(ByRef Editor As Editor,
                                                   ByVal MsgTxt As String) As ObjectId
        Dim ret As ObjectId = ObjectId.Null

        Dim PromptEntOpt As New PromptEntityOptions(vbNewLine & MsgTxt)
        PromptEntOpt.SetRejectMessage("Ungültiger Elementtyp, nur Linienzüge zulässig (Linie, Polylinie, ...)")
        PromptEntOpt.AddAllowedClass(GetType(Line), True)
        PromptEntOpt.AddAllowedClass(GetType(Circle), True)
        PromptEntOpt.AddAllowedClass(GetType(Arc), True)
        PromptEntOpt.AddAllowedClass(GetType(Polyline), True)
        PromptEntOpt.AddAllowedClass(GetType(Polyline2d), True)
        PromptEntOpt.AddAllowedClass(GetType(Polyline3d), True)
        PromptEntOpt.AddAllowedClass(GetType(Spline), True)
        ' Moves keyboard focus to the drawing so the prompt can be answered even when the call
        ' starts from a dialog or palette.
        Utils.SetFocusToDwgView()
        Dim PromptEntRes As PromptEntityResult = Editor.GetEntity(PromptEntOpt)
        If PromptEntRes IsNot Nothing AndAlso PromptEntRes.Status = PromptStatus.OK AndAlso PromptEntRes.ObjectId.IsValid Then
            ret = PromptEntRes.ObjectId
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Selects curves either all at once with a filter or through a user prompt, limited by a layer
    ''' pattern and optionally to model space. Exceptions in either path are swallowed and give
    ''' Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_selectCurves(ByRef Editor As Editor,
                                              ByVal LayerNameFilter As String,
                                              ByVal ModelSpaceOnly As Boolean,
                                              Optional ByVal MsgTxt As String = "",
                                              Optional ByVal selectAll As Boolean = False) As SelectionSet
        Dim ret As SelectionSet = Nothing
        Dim LayerFilter As String = LayerNameFilter.Trim
        If LayerFilter.Length = 0 Then LayerFilter = "*"

        Dim SelSetFilterBuf As New ResultBuffer
        If ModelSpaceOnly Then SelSetFilterBuf.Add(New TypedValue(DxfCode.LayoutName, "Model"))
        ' "*POLYLINE" matches every DXF entity name ending in POLYLINE, so the old, lightweight
        ' and 3D polyline types are all included.
        SelSetFilterBuf.Add(New TypedValue(DxfCode.Start, "*POLYLINE,LINE,ARC,CIRCLE,SPLINE"))
        SelSetFilterBuf.Add(New TypedValue(DxfCode.LayerName, LayerFilter))
        Dim SelSetFilter As New SelectionFilter(SelSetFilterBuf.AsArray)

        If selectAll Then
            Try
                Dim SelSetResult As PromptSelectionResult = Editor.SelectAll(SelSetFilter)
                If SelSetResult.Status = PromptStatus.OK AndAlso SelSetResult.Value IsNot Nothing AndAlso SelSetResult.Value.Count > 0 Then
                    ret = SelSetResult.Value
                Else
                    ret = Nothing
                End If
            Catch ex As Exception
            End Try
        Else
            Dim SelSetOpts As New PromptSelectionOptions
            If MsgTxt.Trim.Length > 0 Then SelSetOpts.MessageForAdding = MsgTxt
            ' AllowDuplicates False keeps an entity picked twice from being in the set twice.
            SelSetOpts.AllowDuplicates = False
            Try
                ' The SelectionAdded handler is attached only for the duration of this prompt; the
                ' Finally removes it so it does not stay attached to the editor for later
                ' selections.
                AddHandler Editor.SelectionAdded, AddressOf ISHAT_selectCurves_selectionAddedEvent
                Utils.SetFocusToDwgView()
                Dim SelSetResult As PromptSelectionResult = Editor.GetSelection(SelSetOpts, SelSetFilter)
                If SelSetResult.Status = PromptStatus.OK AndAlso SelSetResult.Value IsNot Nothing AndAlso SelSetResult.Value.Count > 0 Then
                    ret = SelSetResult.Value
                Else
                    ret = Nothing
                End If
            Catch ex As Exception
            Finally
                Try
                    RemoveHandler Editor.SelectionAdded, AddressOf ISHAT_selectCurves_selectionAddedEvent
                Catch ex As Exception
                End Try
            End Try
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Handler for Editor.SelectionAdded during ISHAT_selectCurves. It opens each entity of the
    ''' current selection as a Curve inside a single open-close transaction.
    ''' </summary>
    Private Shared Sub ISHAT_selectCurves_selectionAddedEvent(sender As Object, e As SelectionAddedEventArgs)
        Dim SelSet As SelectionSet = e.AddedObjects
        Dim TrAct As Transaction = Nothing

        Dim ListOfRemovalIndexes As New List(Of Integer)

        Try
            For Each ObjID As ObjectId In e.Selection.GetObjectIds
                ' The open-close transaction is started lazily from the database of the first id,
                ' so a selection with no entities opens none.
                If TrAct Is Nothing Then TrAct = ObjID.Database.TransactionManager.StartOpenCloseTransaction
                Dim ObjCurve As Curve = TryCast(TrAct.GetObject(ObjID, OpenMode.ForRead), Curve)
                If ObjCurve IsNot Nothing AndAlso ObjCurve.StartParam < ObjCurve.EndParam Then
                    ObjCurve.Dispose()
                    ObjCurve = Nothing
                Else
                    ObjCurve.Dispose()
                    ObjCurve = Nothing
                End If
            Next

            ' e.Remove takes indexes into the objects added by this event.
            If ListOfRemovalIndexes.Count > 0 Then
                For Each Idx As Integer In ListOfRemovalIndexes
                    e.Remove(Idx)
                Next
            End If

        Catch
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "Polylinien Schneiden"

    ''' <summary>
    ''' Opens both entities in one open-close transaction on the first entity's database and
    ''' intersects them as curves. Invalid or erased ids, non-curve entities, errors and empty
    ''' results all give Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_getIntersectionPnts2D(ByVal ObjID1 As ObjectId,
                                                       ByVal ObjID2 As ObjectId) As Point3dCollection
        Dim ret As Point3dCollection = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            If ObjID1.IsValid AndAlso Not ObjID1.IsErased AndAlso ObjID2.IsValid AndAlso Not ObjID2.IsErased Then
                Dim Db As Database = ObjID1.Database
                TrAct = Db.TransactionManager.StartOpenCloseTransaction
                Dim Curve1 As Curve = TryCast(TrAct.GetObject(ObjID1, OpenMode.ForRead), Curve)
                If Curve1 IsNot Nothing Then
                    Dim Curve2 As Curve = TryCast(TrAct.GetObject(ObjID2, OpenMode.ForRead), Curve)
                    If Curve2 IsNot Nothing Then
                        ret = ISHAT_getIntersectionPnts2D(Curve1, Curve2)
                    End If
                End If
            End If
        Catch
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        ' The points are Point3d values in a collection, so they stay usable after the transaction
        ' is disposed. An empty collection is disposed and replaced by Nothing.
        If ret IsNot Nothing AndAlso ret.Count = 0 Then
            ret.Dispose()
            ret = Nothing
        End If

        Return ret
    End Function

    ''' <summary>
    ''' OnBothOperands keeps only points lying on both curves as drawn, without extending either
    ''' one. Any exception from IntersectWith is swallowed and gives Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_getIntersectionPnts2D(ByRef Curve1 As Curve,
                                                       ByRef Curve2 As Curve) As Point3dCollection

        Dim ret As Point3dCollection = Nothing

        Dim IntPntColl As New Point3dCollection

        Try
            ' The overload with a Plane computes apparent intersections of the curves projected
            ' onto that plane, so curves at different elevations can still return points. The two
            ' zero GS markers mean whole entities are intersected.
            Curve1.IntersectWith(Curve2, Intersect.OnBothOperands, New Plane, IntPntColl, 0L, 0L)
            If IntPntColl.Count > 0 Then
                ret = IntPntColl
            Else
                IntPntColl.Dispose()
                IntPntColl = Nothing
            End If
        Catch
        Finally
        End Try

        Return ret
    End Function

#End Region

#Region "Block als Direktobjekt"

    ''' <summary>
    ''' Finds a block definition opened in the requested mode and returns Nothing when the name is
    ''' absent. Errors are rethrown with the block name but without the inner exception.
    ''' </summary>
    Friend Shared Function ISHAT_getBlockDef(ByRef TrAct As Transaction,
                                             ByRef AcadDocDB As Database,
                                             ByVal BlName As String,
                                             ByVal OpenMode As OpenMode) As BlockTableRecord
        Dim ret As BlockTableRecord = Nothing

        Try
            Dim BlTbl As BlockTable = TrAct.GetObject(AcadDocDB.BlockTableId, OpenMode.ForRead)
            If BlTbl.Has(BlName) Then
                Dim BtrID As ObjectId = BlTbl(BlName)
                If BtrID.IsValid AndAlso Not BtrID.IsErased Then
                    ' When the table's id for the name is erased, the loop opens records in the
                    ' requested mode, ForWrite included, until a live record with a
                    ' case-insensitively equal name is found.
                    ret = TrAct.GetObject(BtrID, OpenMode)
                Else
                    For Each BtrTmpID As ObjectId In BlTbl
                        If BtrTmpID.IsValid AndAlso Not BtrTmpID.IsErased Then
                            Dim TmpBtr As BlockTableRecord = TrAct.GetObject(BtrTmpID, OpenMode)
                            If TmpBtr.Name.ToUpper = BlName.ToUpper Then
                                ret = TmpBtr
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Fehler bei der Abfrage von BlockTableRecord (Blockname: '" & BlName & "')")
        End Try

        Return ret
    End Function

#End Region

#Region "Blockinsert"

    ''' <summary>
    ''' Creates a block reference in Space, sets its scale, rotation and annotation scale, and adds
    ''' one attribute reference for each attribute definition. The caller must have Space open for
    ''' write and commit TrAct afterwards.
    ''' </summary>
    Friend Shared Function ISHAT_insertBlockRef(ByRef TrAct As Transaction,
                                                ByRef Space As BlockTableRecord,
                                                ByRef BlDef As BlockTableRecord,
                                                ByRef Pnt As Point3d,
                                                ByVal BlScale As Scale3d,
                                                ByVal Rot As Double) As BlockReference
        Dim ret As BlockReference = Nothing

        Try
            ' The reference is appended to Space before its properties are set, so it already
            ' belongs to Space's database when the annotation scale is looked up through
            ' Space.Database.
            Dim BlRef As New BlockReference(Pnt, BlDef.ObjectId)
            Space.AppendEntity(BlRef)
            BlRef.ScaleFactors = BlScale
            BlRef.Rotation = Rot
            ' For an annotative block, the current annotation scale (CANNOSCALE) is added as a
            ' context. A failure here is only reported, and the insertion goes on.
            If BlDef.Annotative = AnnotativeStates.True Then
                Try
                    Dim ocm As ObjectContextManager = Space.Database.ObjectContextManager
                    Dim occ As ObjectContextCollection = ocm.GetContextCollection("ACDB_ANNOTATIONSCALES")
                    BlRef.AddContext(occ.GetContext(Space.Database.Cannoscale.Name))
                Catch ex As Exception
                    ISHAT_SendMessage("BlockReference konnte nicht auf 'beschriftungsmaßstabsabhaengig' umgestellt werden (Funktion: 'ISHAT_insertBlockRef')" & vbNewLine & ex.Message)
                End Try
            End If

            'Attribute einfügen (wurden noch nicht au Vorhandensein/Konstante Werte untersucht)
            For Each ElemID As ObjectId In BlDef
                ' Attribute definitions are found by DXF name. Constant definitions get references
                ' too, since no Constant check is made.
                If ElemID.IsValid AndAlso Not ElemID.IsErased AndAlso ElemID.ObjectClass.DxfName = "ATTDEF" Then
                    Dim AttDef As AttributeDefinition = TrAct.GetObject(ElemID, OpenMode.ForRead)
                    Dim Att As New AttributeReference
                    ' BlockTransform already includes the position, scale and rotation set above;
                    ' that is why those are assigned before this loop, so the attributes land
                    ' where the block was placed.
                    Att.SetAttributeFromBlock(AttDef, BlRef.BlockTransform)
                    BlRef.AttributeCollection.AppendAttribute(Att)
                    TrAct.AddNewlyCreatedDBObject(Att, True)
                End If
            Next

            ' The block reference is registered with the transaction only after its attributes are
            ' appended.
            TrAct.AddNewlyCreatedDBObject(BlRef, True)

            ret = BlRef
        Catch ex As Exception
            Throw New Exception("BlockReference konnte nicht erzeugt werden (Funktion: 'ISHAT_insertBlockRef')" & vbNewLine & ex.Message)
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Inserts a block by name. A definition already in the drawing is used through
    ''' ISHAT_insertBlockRef; otherwise a matching DWG file in the symbol folder is inserted.
    ''' Returns the new id, or throws with a message naming the block.
    ''' </summary>
    Friend Shared Function ISHAT_insertBlock(ByRef Space As BlockTableRecord,
                                             ByRef TrAct As Transaction,
                                             ByVal BlockName As String,
                                             ByVal InsPnt As Point3d,
                                             ByVal Rot As Double,
                                             ByVal Scale As Scale3d) As ObjectId
        Dim ret As ObjectId = ObjectId.Null

        Try
            ' When this lookup returns Nothing, the block is searched for as a file.
            Dim BlTblRec As BlockTableRecord = TORTERIOAcadConn.TORTERIOAcTools.getBlockDef(TrAct, Space.Database, BlockName, OpenMode.ForRead)
            If BlTblRec Is Nothing Then
                ' The path is relative to the assembly's folder: two levels up, then
                ' Symbols\TORTERIO_CivilTools, searched with all subfolders. Example:
                ' BlockName "ABC" looks for ABC.DWG, and the first hit wins when several
                ' subfolders hold that name.
                Dim SymbolPath As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "..\..\Symbols\TORTERIO_CivilTools")
                Dim BlockFileName As String = BlockName
                ' The extension test is case-insensitive, so "ABC" becomes "ABC.DWG" while
                ' "abc.dwg" stays as given.
                If Not BlockFileName.ToUpper.EndsWith(".DWG") Then
                    BlockFileName &= ".DWG"
                End If

                Dim SymbolFiles As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(
                    SymbolPath,
                    Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories,
                    BlockFileName
                )
                If SymbolFiles IsNot Nothing AndAlso SymbolFiles.Count > 0 Then
                    Dim SymbolFilePath As String = SymbolFiles(0)
                    ' Space may come in read-only; it is upgraded to write before the insertion
                    ' appends to it.
                    If Not Space.IsWriteEnabled Then Space.UpgradeOpen()
                    ' The reference from the file is placed on the drawing's current layer
                    ' (CLAYER).
                    ret = TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert(TrAct, Space, SymbolFilePath, InsPnt, Space.Database.Clayer, Scale, Rot, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                Else
                    Throw New Exception("BlockReference konnte nicht eingefügt werden (Funktion: 'ISHAT_insertBlock', Blockname '" & BlockName & "' nicht gefunden)")
                End If
            Else
                Dim BlRef As BlockReference = ISHAT_insertBlockRef(TrAct, Space, BlTblRec, InsPnt, Scale, Rot)
                If BlRef IsNot Nothing Then ret = BlRef.ObjectId
            End If
        Catch ex As Exception
            Throw New Exception("BlockReference konnte nicht eingefügt werden (Funktion: 'ISHAT_insertBlock', Blockname '" & BlockName & "')" & vbNewLine & ex.Message)
        End Try

        Return ret
    End Function

#End Region

#Region "Blockattributwert abfragen/setzen"

    ''' <summary>
    ''' Returns the text of the first attribute whose tag matches AttTagStr case-insensitively, or
    ''' "" when the reference has no attributes or no tag matches. AttTagStr must not be Nothing.
    ''' </summary>
    Friend Shared Function ISHAT_getBlockAttValue(ByRef TrAct As Transaction,
                                                  ByRef BlRef As BlockReference,
                                                  ByVal AttTagStr As String) As String
        Dim ret As String = ""

        If TrAct IsNot Nothing AndAlso BlRef IsNot Nothing AndAlso BlRef.AttributeCollection IsNot Nothing AndAlso BlRef.AttributeCollection.Count > 0 AndAlso AttTagStr.Trim.Length > 0 Then
            For Each AttID As ObjectId In BlRef.AttributeCollection
                If AttID.IsValid AndAlso Not AttID.IsErased Then
                    Dim AttRef As AttributeReference = TrAct.GetObject(AttID, OpenMode.ForRead)
                    If AttRef.Tag.ToUpper = AttTagStr.ToUpper Then
                        ret = AttRef.TextString
                        Exit For
                    End If
                End If
            Next
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Writes Value into the first attribute whose trimmed tag matches case-insensitively. It
    ''' returns True whenever the tag is found, even if the text was already equal, and False when
    ''' it is not found.
    ''' </summary>
    Friend Shared Function ISHAT_setBlockAttValue(ByRef TrAct As Transaction,
                                                  ByRef BlRef As BlockReference,
                                                  ByVal AttTagStr As String,
                                                  ByVal Value As String,
                                                  ByVal isNumeric As Boolean,
                                                  ByVal DecStr As String) As Boolean
        Dim ret As Boolean = False

        If TrAct IsNot Nothing AndAlso BlRef IsNot Nothing AndAlso BlRef.AttributeCollection IsNot Nothing AndAlso BlRef.AttributeCollection.Count > 0 AndAlso AttTagStr.Trim.Length > 0 Then
            For Each AttID As ObjectId In BlRef.AttributeCollection
                If AttID.IsValid AndAlso Not AttID.IsErased Then
                    Dim AttRef As AttributeReference = TrAct.GetObject(AttID, OpenMode.ForRead)
                    If AttRef.Tag.Trim.ToUpper = AttTagStr.Trim.ToUpper Then
                        ' The attribute is reopened for write only when the text differs, so an
                        ' unchanged attribute is not modified. The comparison uses Value before
                        ' any decimal replacement.
                        If AttRef.TextString <> Value Then
                            AttRef = TrAct.GetObject(AttID, OpenMode.ForWrite)
                            If isNumeric Then
                                ' For numeric values every "." is replaced by DecStr. For example,
                                ' "12.50" with DecStr "," is stored as "12,50".
                                AttRef.TextString = Replace(Value, ".", DecStr)
                            Else
                                AttRef.TextString = Value
                            End If
                        End If
                        ret = True
                        Exit For
                    End If
                End If
            Next
        End If

        Return ret
    End Function

#End Region

#Region "Blockobjekt auswählen"

    ''' <summary>
    ''' Prompts for one block reference and returns its id. Cancel, Enter or an error gives
    ''' ObjectId.Null, and errors are also reported on the command line.
    ''' </summary>
    Friend Shared Function ISHAT_selectBlRef(ByRef AcadDocED As Editor) As ObjectId
        Dim ret As ObjectId = ObjectId.Null
        Try

            Dim PromptEntOpt As New PromptEntityOptions("Block wählen: ")
            ' AllowNone lets the user press Enter; the status is then not OK, and the prompt ends
            ' with ObjectId.Null.
            PromptEntOpt.AllowNone = True
            PromptEntOpt.SetRejectMessage("Das gewählte Element ist kein Block-Objekt.")
            PromptEntOpt.AddAllowedClass(GetType(BlockReference), True)
            Dim PromptEntRes As PromptEntityResult = AcadDocED.GetEntity(PromptEntOpt)
            If PromptEntRes IsNot Nothing AndAlso PromptEntRes.Status = PromptStatus.OK AndAlso PromptEntRes.ObjectId.IsValid Then
                ret = PromptEntRes.ObjectId
            Else
                ret = ObjectId.Null
            End If
        Catch ex As Exception
            ISHAT_SendMessage("Fehler bei Auswahl eines Blocks in Funktion 'ISHAT_AcadFunctions.ISHAT_selectBlRef'" & vbNewLine & ex.Message)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Keeps prompting until a block reference whose uppercased name matches the BlockName pattern
    ''' is picked, or until the user cancels or presses Enter. Returns ObjectId.Null in those cases.
    ''' </summary>
    Friend Shared Function ISHAT_selectBlRef(ByRef AcadDocED As Editor,
                                             ByVal BlockName As String) As ObjectId
        Dim ret As ObjectId = ObjectId.Null
        Dim TrAct As Transaction = Nothing
        Try

            Dim PromptEntOpt As New PromptEntityOptions("Block wählen: ")
            PromptEntOpt.AllowNone = True
            PromptEntOpt.SetRejectMessage("Das gewählte Element ist kein Block-Objekt.")
            PromptEntOpt.AddAllowedClass(GetType(BlockReference), True)
            While True
                Dim PromptEntRes As PromptEntityResult = AcadDocED.GetEntity(PromptEntOpt)
                If PromptEntRes IsNot Nothing AndAlso PromptEntRes.Status = PromptStatus.OK AndAlso PromptEntRes.ObjectId.IsValid Then
                    If TrAct Is Nothing Then
                        ' A single read-only transaction is started on the first pick and reused
                        ' for the rest of the picks; it is disposed, not committed, in Finally.
                        TrAct = AcadDocED.Document.Database.TransactionManager.StartTransaction
                    End If
                    Dim Blk As BlockReference = TryCast(TrAct.GetObject(PromptEntRes.ObjectId, OpenMode.ForRead), BlockReference)
                    ' The name is uppercased but BlockName is not, and Like compares the pattern
                    ' as given. For example, the pattern "ABC*" matches a block named "abc_1",
                    ' because it is tested as "ABC_1".
                    If Blk IsNot Nothing AndAlso Blk.Name.ToUpper Like BlockName Then
                        ret = PromptEntRes.ObjectId
                        Exit While
                    End If
                    ISHAT_SendMessage("Kein gültiger Block (zulässig: '" & BlockName & "')")
                Else
                    ret = ObjectId.Null
                    Exit While
                End If
            End While
        Catch ex As Exception
            ISHAT_SendMessage("Fehler bei Auswahl eines Blocks in Funktion 'ISHAT_AcadFunctions.ISHAT_selectBlRef'" & vbNewLine & ex.Message)
        Finally
            If TrAct IsNot Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        Return ret
    End Function

#End Region

#Region "BlockObjekte suchen"

    ''' <summary>
    ''' Builds an INSERT filter with optional block-name and layer patterns and an optional
    ''' model-space limit. It then selects either everything that matches or through a prompt, and
    ''' returns Nothing on cancel, on no match or on any error.
    ''' </summary>
    Public Shared Function ISHAT_selectBlRefs(ByRef Editor As Editor,
                                              ByVal BlockNames As String,
                                              ByVal LayerName As String,
                                              ByVal ModelSpaceOnly As Boolean,
                                              ByVal SelectManual As Boolean,
                                              ByVal MsgText As String) As SelectionSet
        Dim ret As SelectionSet = Nothing

        Try
            Dim SelSetResult As PromptSelectionResult
            Dim SelSetFilterBuf As New ResultBuffer

            SelSetFilterBuf.Add(New TypedValue(DxfCode.Start, "INSERT"))
            If ModelSpaceOnly Then SelSetFilterBuf.Add(New TypedValue(DxfCode.LayoutName, "Model"))
            If BlockNames IsNot Nothing AndAlso BlockNames.Trim.Length > 0 Then
                ' A ".DWG" suffix is removed, and the names are then uppercased. For example,
                ' "abc.dwg" becomes "ABC", so file names can be passed as block names.
                If Not BlockNames.ToUpper.IndexOf(".DWG") < 0 Then
                    BlockNames = BlockNames.ToUpper.Replace(".DWG", "")
                End If
                ' A plain "*" adds no block-name condition, and likewise "*" for the layer below,
                ' so such a filter is simply left out.
                If BlockNames <> "*" Then
                    SelSetFilterBuf.Add(New TypedValue(DxfCode.BlockName, BlockNames))
                End If
            End If
            If LayerName IsNot Nothing AndAlso LayerName.Trim.Length > 0 Then
                If LayerName.Trim <> "*" Then
                    SelSetFilterBuf.Add(New TypedValue(DxfCode.LayerName, LayerName))
                End If
            End If
            Dim SelSetFilter As New SelectionFilter(SelSetFilterBuf.AsArray)

            If Not SelectManual Then
                SelSetResult = Editor.SelectAll(SelSetFilter)
            Else
                Utils.SetFocusToDwgView()
                Dim SelSetOpts As New PromptSelectionOptions
                If MsgText IsNot Nothing AndAlso MsgText.Length > 0 Then
                    SelSetOpts.MessageForAdding = MsgText
                End If
                SelSetResult = Editor.GetSelection(SelSetOpts, SelSetFilter)
            End If

            ' An OK result still comes back as the SelectionSet, even if Value could be empty.
            If SelSetResult IsNot Nothing AndAlso SelSetResult.Status = PromptStatus.OK Then ret = SelSetResult.Value
        Catch
        Finally
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Selects every entity that carries extended data registered under EEDAppName, without
    ''' prompting. Returns Nothing when nothing matches or on error.
    ''' </summary>
    Public Shared Function ISHAT_selectByEED(ByRef Editor As Editor,
                                             ByVal EEDAppName As String) As SelectionSet
        Dim ret As SelectionSet = Nothing

        Try
            Dim SelSetResult As PromptSelectionResult
            Dim SelSetFilterBuf As New ResultBuffer

            SelSetFilterBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, EEDAppName))
            Dim SelSetFilter As New SelectionFilter(SelSetFilterBuf.AsArray)

            SelSetResult = Editor.SelectAll(SelSetFilter)

            If SelSetResult IsNot Nothing AndAlso SelSetResult.Status = PromptStatus.OK Then
                ret = SelSetResult.Value
            End If

        Catch
        Finally
        End Try

        Return ret
    End Function

#End Region

#Region "Blockreferenzen bewegen"

    ''' <summary>
    ''' Moves a block reference together with its attribute references. BlRef must already be open
    ''' for write, and every attribute reference is opened for write through TrAct.
    ''' </summary>
    Public Shared Function ISHAT_moveBlockRef(ByRef TrAct As Transaction,
                                              ByRef BlRef As BlockReference,
                                              ByVal NewInsPnt As Point3d) As Boolean
        Dim ret As Boolean = False

        If TrAct IsNot Nothing AndAlso BlRef IsNot Nothing Then
            Dim CurrInsPnt As Point3d = BlRef.Position
            ' The displacement is the new position minus the old one. For example, moving from
            ' (10,5,0) to (12,8,0) gives the vector (2,3,0).
            Dim MoveVect As New Vector3d(NewInsPnt.X - CurrInsPnt.X,
                                         NewInsPnt.Y - CurrInsPnt.Y,
                                         NewInsPnt.Z - CurrInsPnt.Z)
            BlRef.Position = NewInsPnt

            ' Attribute references are separate entities that do not follow a change of Position,
            ' so each one gets the same displacement.
            If BlRef.AttributeCollection IsNot Nothing AndAlso BlRef.AttributeCollection.Count > 0 Then
                Dim MoveMtx As Matrix3d = Matrix3d.Displacement(MoveVect)
                For Each AttID As ObjectId In BlRef.AttributeCollection
                    Dim Attrib As Entity = TrAct.GetObject(AttID, OpenMode.ForWrite)
                    Attrib.TransformBy(MoveMtx)
                Next
            End If
            ret = True

        End If

        Return ret
    End Function


#End Region

#Region "Polylinien um X-BlockPositionen ergänzen"

    ''' <summary>
    ''' Samples a curve into points along it using the chord height, then drops consecutive points
    ''' closer than Tolerance. Returns Nothing for a Nothing curve, a chord height of 0 or less,
    ''' samples whose ends do not meet the curve's ends, or any error.
    ''' </summary>
    Public Shared Function ISHAT_getCurveSegmentationPoints(ByRef Curve As Curve,
                                                            ByVal ChordHeight As Double,
                                                            ByVal Tolerance As Double) As Point3dCollection
        Dim ret As Point3dCollection = Nothing

        If Curve IsNot Nothing AndAlso ChordHeight > 0 Then
            Dim AllPnts() As PointOnCurve3d = Nothing
            Try

                Dim isSamplingValid As Boolean = False
                ' The first try samples over the distance range of the curve.
                AllPnts = Curve.GetGeCurve.GetNewSamplePoints(Curve.GetDistanceAtParameter(Curve.StartParam), Curve.GetDistanceAtParameter(Curve.EndParam), ChordHeight)
                Dim TmpPnt As Point3d
                If AllPnts IsNot Nothing Then
                    TmpPnt = AllPnts(0).GetPoint
                    ' A sampling counts as valid only if its first and last points lie within
                    ' 0.0001 of the curve's start and end points.
                    If TmpPnt.DistanceTo(Curve.StartPoint) <= 0.0001 Then
                        TmpPnt = AllPnts(AllPnts.GetUpperBound(0)).GetPoint
                        If TmpPnt.DistanceTo(Curve.EndPoint) <= 0.0001 Then
                            isSamplingValid = True
                        End If
                    End If
                End If
                ' If the distance-based range did not fit, sampling is tried again over the raw
                ' parameter range, and the same end-point test is applied.
                If Not isSamplingValid Then
                    AllPnts = Curve.GetGeCurve.GetNewSamplePoints(Curve.StartParam, Curve.EndParam, ChordHeight)
                    TmpPnt = AllPnts(0).GetPoint
                    If TmpPnt.DistanceTo(Curve.StartPoint) <= 0.0001 Then
                        TmpPnt = AllPnts(AllPnts.GetUpperBound(0)).GetPoint

                        If TmpPnt.DistanceTo(Curve.EndPoint) <= 0.0001 Then
                            isSamplingValid = True
                        End If
                    End If
                End If

                If isSamplingValid Then
                    Dim IdxPnt = 0
                    Dim IdxPntMax = AllPnts.GetUpperBound(0)
                    For Each Pnt As PointOnCurve3d In AllPnts
                        ' Interior points are thinned with Tolerance, while the last point is
                        ' added with tolerance 0, so it is kept unless it falls exactly on the
                        ' previous point. For example, with Tolerance 0.01, samples at x = 0,
                        ' 0.005 and 5 keep 0 and 5.
                        If IdxPnt < IdxPntMax Then
                            addToPntToColl(Pnt.Point, ret, Tolerance)
                        Else
                            addToPntToColl(Pnt.Point, ret, 0)
                        End If
                        IdxPnt += 1
                    Next
                Else
                    ret = Nothing
                End If

            Catch
                ret = Nothing
            End Try
        ElseIf Curve Is Nothing Then
            ret = Nothing
        ElseIf Not Curve.IsPlanar Then
            ret = Nothing
        ElseIf ChordHeight <= 0 Then
            ret = Nothing
        End If

        If ret IsNot Nothing AndAlso ret.Count = 0 Then
            ret.Dispose()
            ret = Nothing
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Creates the collection on the first point and adds Pnt only when it is farther than
    ''' Tolerance from the last point added. The comparison is only against that last point, not
    ''' against all points.
    ''' </summary>
    Private Shared Sub addToPntToColl(ByRef Pnt As Point3d,
                                      ByRef DestPntColl As Point3dCollection,
                                      ByVal Tolerance As Double)
        If DestPntColl Is Nothing Then DestPntColl = New Point3dCollection
        If DestPntColl.Count = 0 Then
            DestPntColl.Add(Pnt)
        ElseIf DestPntColl.Item(DestPntColl.Count - 1).DistanceTo(Pnt) > Tolerance Then
            DestPntColl.Add(Pnt)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Prompts for a point and writes it into RetPoint, which is in the current UCS as the editor
    ''' returns it. On cancel or error it returns False and leaves RetPoint as it was.
    ''' </summary>
    Public Shared Function ISHAT_getPoint(ByRef AcadDoc As Document,
                                 ByVal MsgStr As String,
                                 ByRef RetPoint As Point3d) As Boolean
        Dim ret As Boolean = False

        Try
            Utils.SetFocusToDwgView()
            Dim PromptPointRes As PromptPointResult = AcadDoc.Editor.GetPoint(MsgStr)
            If PromptPointRes IsNot Nothing AndAlso PromptPointRes.Status = PromptStatus.OK Then
                RetPoint = PromptPointRes.Value
                ret = True
            End If
        Catch ex As Exception
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Registers each name in AppNames that is missing from the RegApp table, all in one
    ''' transaction that is committed at the end. Any failure discards all of the additions and
    ''' writes a message; a Nothing database does nothing.
    ''' </summary>
    Public Shared Sub ISHAT_regEEDAppNames(ByRef AcadDocDB As Database,
                                           ByVal ParamArray AppNames() As String)
        If AcadDocDB IsNot Nothing Then
            Dim TrAct As Transaction = Nothing

            Try
                TrAct = AcadDocDB.TransactionManager.StartTransaction
                Dim RegAppTblRec As RegAppTableRecord
                Dim RegAppTbl As RegAppTable = TrAct.GetObject(AcadDocDB.RegAppTableId, OpenMode.ForWrite, False)
                For Each AppName As String In AppNames
                    If Not RegAppTbl.Has(AppName) Then
                        RegAppTblRec = New RegAppTableRecord
                        RegAppTblRec.Name = AppName
                        RegAppTbl.Add(RegAppTblRec)
                        TrAct.TransactionManager.AddNewlyCreatedDBObject(RegAppTblRec, True)
                    End If
                Next
                TrAct.Commit()
            Catch ex As Exception
                ISHAT_SendMessage("Could not register EED-AppName in Drawing (ISHAT_AcadFunctions.RegisterEEDAppNames).")
            Finally
                If TrAct IsNot Nothing Then
                    TrAct.Dispose()
                    TrAct = Nothing
                End If
            End Try


        End If
    End Sub

    ''' <summary>
    ''' A comma is read as a decimal point, and Val ignores the culture, stops at the first
    ''' character it cannot read and gives 0 for text that is not a number. For example, "3,5" gives
    ''' 3.5, and "1.234,5" gives 1.234.
    ''' </summary>
    Friend Shared Function toDouble(ByVal Str As String) As Double
        Return Val(Str.Trim.Replace(",", "."))
    End Function

    Friend Shared Function toInt(ByVal Str As String) As Integer
        Return CInt(Val(Str.Trim.Replace(",", ".")))
    End Function


    ''' <summary>
    ''' Repeatedly lets the user pick a polyline and one or two points on it, then breaks the
    ''' polyline there. It returns "" or the message of the last failure that ended the loop.
    ''' </summary>
    Friend Shared Function ISHAT_breakPoly() As String
        Dim ret As String = ""
        Dim SplitRadTol As Double = 0.0001

        Dim AcadDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim AcadDocED As Editor = AcadDoc.Editor
        Dim DocLock As DocumentLock = Nothing
        Dim TrAct As Transaction = Nothing

        Try
            ' The document lock is held for all iterations and released in the outer Finally.
            DocLock = AcadDoc.LockDocument

            Dim PromptEntOpts As New PromptEntityOptions("Polylinie wählen: ")
            PromptEntOpts.SetRejectMessage("Gewähltes Element ist keine Polylinie")
            PromptEntOpts.AddAllowedClass(GetType(Polyline), True)
            PromptEntOpts.AddAllowedClass(GetType(Polyline2d), True)
            PromptEntOpts.AddAllowedClass(GetType(Polyline3d), True)
            Dim PromptEntRes As PromptEntityResult = Nothing

            Dim PromptPntOpts As New PromptPointOptions("Punkt wählen: ")
            PromptPntOpts.AllowNone = True

            Dim Curve1 As Curve = Nothing
            Dim Curve2 As Curve = Nothing
            Dim ParamList As List(Of Double) = Nothing
            While True
                Dim loopAction As Boolean = True
                ' Each iteration opens a fresh transaction. When an iteration stops before the
                ' commit, the loop is left, and the outer Finally disposes that transaction, which
                ' discards anything it holds.
                TrAct = AcadDoc.Database.TransactionManager.StartTransaction

                If loopAction Then
                    PromptEntRes = AcadDocED.GetEntity(PromptEntOpts)
                    If PromptEntRes IsNot Nothing AndAlso PromptEntRes.Status = PromptStatus.OK AndAlso PromptEntRes.ObjectId.IsValid Then
                        Curve1 = TryCast(TrAct.GetObject(PromptEntRes.ObjectId, OpenMode.ForRead), Curve)
                        If Curve1 Is Nothing Then
                            ret = "Gewähltes Element ungültig"
                            loopAction = False
                        End If
                    Else
                        loopAction = False
                    End If
                End If

                If loopAction Then
                    ParamList = New List(Of Double)
                    ' Two points are asked for, and the second is optional: pressing Enter or
                    ' canceling at the second prompt skips it, while at the first prompt it ends
                    ' the loop.
                    For PntIdx As Integer = 0 To 1
                        Dim PromptPntRes As PromptPointResult = AcadDocED.GetPoint(PromptPntOpts)

                        If PromptPntRes IsNot Nothing AndAlso PromptPntRes.Status = PromptStatus.OK Then
                            Dim PickPnt As Point3d = PromptPntRes.Value

                            Dim ClosestPnt As Point3d = Curve1.GetClosestPointTo(PickPnt, False)
                            ' A pick counts only if it lies within 0.0001 of the curve;
                            ' GetClosestPointTo with False does not extend the curve.
                            If ClosestPnt.DistanceTo(PickPnt) <= SplitRadTol Then
                                Dim PickDist As Double = Curve1.GetDistAtPoint(ClosestPnt)
                                ' Picks within 0.0001 of the start or end distance are skipped,
                                ' since splitting there would leave a zero-length piece.
                                If PickDist <= SplitRadTol Then
                                    Continue For
                                ElseIf Math.Abs(Curve1.GetDistanceAtParameter(Curve1.EndParam) - PickDist) <= SplitRadTol Then
                                    Continue For
                                Else
                                    Dim PickParam As Double = Curve1.GetParameterAtPoint(ClosestPnt)
                                    ' Two picks at the same parameter are stored once, so the
                                    ' split never gets a repeated parameter.
                                    If Not ParamList.Contains(PickParam) Then
                                        ParamList.Add(PickParam)
                                    End If
                                End If

                            Else
                                ret = "Punkt nicht auf Polylinie"
                                loopAction = False
                            End If
                        ElseIf PntIdx = 1 Then
                            Continue For
                        Else
                            ret = "Punkt nicht angegeben"
                            loopAction = False
                        End If

                        If Not loopAction Then Exit For
                    Next
                    ' If both picks were skipped, no parameter is left and the loop ends without
                    ' changes.
                    If loopAction Then loopAction = ParamList.Count >= 1
                End If

                If loopAction Then
                    ' The split takes parameters in ascending order, and the two picks can
                    ' come in either order.
                    ParamList.Sort()
                    Dim sortedDoubleColl As New DoubleCollection(ParamList.ToArray)

                    ' The pieces and the clone go into the space that owns the picked polyline (model
                    ' space or a paper space layout), so the id swaps stay within one owner.
                    Dim OwnerSpace As BlockTableRecord = TrAct.GetObject(Curve1.OwnerId, OpenMode.ForWrite)

                    ' The polyline is deep-cloned into its own owner. The original is split and
                    ' keeps its first piece, and the clone is split and keeps its last piece.
                    Dim tmpClonedCurveObjectIDColl As New ObjectIdCollection(New ObjectId() {Curve1.ObjectId})
                    Dim tmpClonedCurveIDMapping As New IdMapping
                    AcadDoc.Database.DeepCloneObjects(tmpClonedCurveObjectIDColl, Curve1.OwnerId, tmpClonedCurveIDMapping, False)
                    Curve2 = TryCast(TrAct.GetObject(tmpClonedCurveIDMapping(Curve1.ObjectId).Value, OpenMode.ForWrite), Curve)

                    ' GetSplitCurves creates new, non-database curves, one more than the number of
                    ' parameters. For example, on a polyline 100 long, picks at distance 30 and 70
                    ' give the pieces 0-30, 30-70 and 70-100.
                    Dim curvesCurve1 As DBObjectCollection = Curve1.GetSplitCurves(sortedDoubleColl)

                    ' Reopening the already open curve for write upgrades it so it can be erased
                    ' after the swap.
                    Curve1 = TryCast(TrAct.GetObject(Curve1.ObjectId, OpenMode.ForWrite), Curve)
                    Dim tmpCurve1 As Curve = curvesCurve1(0)
                    ' The other pieces are not used and not in the database.
                    For PieceIdx As Integer = 1 To curvesCurve1.Count - 1
                        curvesCurve1(PieceIdx).Dispose()
                    Next
                    OwnerSpace.AppendEntity(tmpCurve1)
                    TrAct.AddNewlyCreatedDBObject(tmpCurve1, True)
                    ' SwapIdWith moves the original ObjectId and handle, along with xdata and
                    ' extension dictionaries (both True), onto the new first piece. Erase then
                    ' removes the old object, which now carries the temporary id.
                    Curve1.SwapIdWith(tmpCurve1.ObjectId, True, True)
                    Curve1.Erase()

                    Dim curvesCurve2 As DBObjectCollection = Curve2.GetSplitCurves(sortedDoubleColl)

                    Curve2 = TryCast(TrAct.GetObject(Curve2.ObjectId, OpenMode.ForWrite), Curve)
                    ' From the clone only the last piece is kept. With two picks, the middle piece
                    ' between them is disposed from both splits, which leaves a gap; with one
                    ' pick, the two kept pieces meet at the pick.
                    Dim tmpCurve2 As Curve = curvesCurve2(curvesCurve2.Count - 1)
                    For PieceIdx As Integer = 0 To curvesCurve2.Count - 2
                        curvesCurve2(PieceIdx).Dispose()
                    Next
                    OwnerSpace.AppendEntity(tmpCurve2)
                    TrAct.AddNewlyCreatedDBObject(tmpCurve2, True)
                    Curve2.SwapIdWith(tmpCurve2.ObjectId, True, True)
                    Curve2.Erase()
                End If


                ' A failed commit ends the loop with a message. On success the transaction is
                ' disposed here, and the loop asks for the next polyline.
                If loopAction Then
                    Try
                        TrAct.Commit()
                    Catch
                        ret = "Modifikation konnte nicht durchgegührt werden"
                        loopAction = False
                    Finally
                        If TrAct IsNot Nothing Then
                            TrAct.Dispose()
                            TrAct = Nothing
                        End If
                    End Try
                End If

                If Not loopAction Then Exit While
            End While
        Catch ex As Exception
            ret = ex.Message
        Finally
            If TrAct IsNot Nothing Then TrAct.Dispose()
            If DocLock IsNot Nothing Then DocLock.Dispose()
        End Try

        Return ret
    End Function

#Region "EED Handling"

    ''' <summary>
    ''' Writes xdata holding the user name and a timestamp in the form yyyyMMddHHmmss onto Ent,
    ''' after making sure the app name is registered. Ent must be in a database and open for write,
    ''' and TrAct must be committed by the caller. Returns False if registration failed.
    ''' </summary>
    Friend Shared Function markObjWithEED(ByRef TrAct As Transaction,
                                          ByRef Ent As Entity,
                                          ByVal EEDAppName As String) As Boolean
        Dim ret As Boolean = False

        ' Xdata can only be attached under an app name that is already in the RegApp table, so
        ' registration comes first.
        If markObjWithEED_createRegAppName(TrAct, Ent.Database, EEDAppName) Then
            Dim UserName As String = ""
            Try
                UserName = System.Environment.UserName
            Catch ex As Exception
                'Nothing to be done
            End Try
            ' The string is the user name, a "|" and the time. For example, a user name followed
            ' by "|" and 14 digits; when the user name cannot be read, it starts with "|".
            Dim XData() As TypedValue = New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, EEDAppName),
                                                          New TypedValue(DxfCode.ExtendedDataAsciiString, UserName & "|" & Format(Now, "yyyyMMddHHmmss"))}
            Ent.XData = New ResultBuffer(XData)
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Same registration as ISHAT_regEEDAppNames, but it uses the caller's transaction and does not
    ''' commit. A failure goes only to the debug output and gives False.
    ''' </summary>
    Private Shared Function markObjWithEED_createRegAppName(ByRef TrAct As Transaction,
                                                            ByRef AcadDocDB As Database,
                                                            ByVal EEDAppName As String) As Boolean
        Dim ret As Boolean = False

        Try
            Dim RegAppNameTbl As RegAppTable = TrAct.GetObject(AcadDocDB.RegAppTableId, OpenMode.ForWrite, False)
            If Not RegAppNameTbl.Has(EEDAppName) Then
                Dim RegAppNameTblRec As New RegAppTableRecord
                RegAppNameTblRec.Name = EEDAppName
                RegAppNameTbl.Add(RegAppNameTblRec)
                TrAct.TransactionManager.AddNewlyCreatedDBObject(RegAppNameTblRec, True)
            End If
            ret = True
        Catch ex As Exception
            Diagnostics.Debug.Print("Error creating RegAppName: " & EEDAppName)
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns the ids of all entities that carry xdata registered under EEDAppName, without
    ''' prompting. Returns Nothing when the editor is Nothing, the name is blank or nothing matches;
    ''' a Nothing name throws on Trim.
    ''' </summary>
    Friend Shared Function selectByEED(ByRef AcadDocED As Editor,
                                       ByVal EEDAppName As String) As ObjectId()
        Dim ret() As ObjectId = Nothing

        If AcadDocED IsNot Nothing AndAlso EEDAppName.Trim.Length > 0 Then
            Dim SelFilter() As TypedValue = New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, EEDAppName)}
            Dim SelFilterObj As New SelectionFilter(SelFilter)

            Dim SelRes As PromptSelectionResult = AcadDocED.SelectAll(SelFilterObj)
            If SelRes.Status = PromptStatus.OK AndAlso SelRes.Value IsNot Nothing AndAlso SelRes.Value.Count > 0 Then
                ret = SelRes.Value.GetObjectIds
            End If
        End If

        Return ret
    End Function

#End Region
End Class
