' Shared helpers for a Civil 3D drawing: they find alignments, sample line groups, profiles,
' corridors, surfaces and point groups by case-insensitive name, list their names, place labelling
' blocks and compute volumes per polyline. Lookup functions take the caller's open transaction and
' return objects opened in it, so those objects are usable only while that transaction lives. The
' name-list functions start and dispose their own read-only transaction (ISHCT_getCorridorNames
' only when none is passed), and most list functions return Nothing instead of an empty result.
' The labelling runs (ISHCT_getQpLabelsPK, ISHCT_createQpLabel) mark each new block with extended
' data under EEDAppName, which lets a later run find and erase them. Volume work goes through the
' COM surface object, a small triangle type traces a path of constant slope, and the shared
' pLabelNumCounterColl keeps numbering counters per index across calls to ISHCT_createQpLabel.
Imports System.Runtime
Imports System.Collections.ObjectModel
Imports System.ComponentModel


Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Imports System.Windows.Forms

Partial Public Class ISHCT_CivilFunctions

    ''' <summary>
    ''' Numbering counter per QpIndex for the N placeholders of ISHCT_createQpLabel: the first label
    ''' with a given index gets 1, each further one the next number, and the counts persist across
    ''' calls. It starts as Nothing and is read with ContainsKey, so a list must be assigned before
    ''' a formula containing N is processed.
    ''' </summary>
    Private Shared pLabelNumCounterColl As SortedList(Of Integer, Integer) = Nothing

#Region "Punktgruppen und Punkte"
    ''' <summary>
    ''' Names of all valid, non-erased point groups in the order CivilDoc.PointGroups yields them. A
    ''' read-only transaction is started here and disposed in Finally; on any error the list is
    ''' cleared and the error messaged, so the caller gets Nothing, the same as for a drawing
    ''' without point groups.
    ''' </summary>
    Friend Shared Function ISHCT_getPointGroupNames() As List(Of String)
        Dim _retNames As New List(Of String)
        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()


            ' The transaction only opens the groups for reading and is disposed without Commit,
            ' which ends it without keeping anything; nothing is changed here.
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            For Each PntGrpID As ObjectId In CivilDoc.PointGroups
                If (PntGrpID.IsValid AndAlso Not PntGrpID.IsErased) Then
                    ' CType throws if an id in PointGroups is not a PointGroup; that lands in the
                    ' Catch and voids the whole result.
                    Dim PntGrp As Autodesk.Civil.DatabaseServices.PointGroup = CType(TrAct.GetObject(PntGrpID, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PointGroup)

                    _retNames.Add(PntGrp.Name)
                End If
            Next

        Catch ex As Exception
            ' Clearing lets the Count test below turn a partly filled list into Nothing.
            _retNames.Clear()


            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Punktgruppen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getPointGroupNames'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function

    ''' <summary>
    ''' Creates one COGO point at Pnt and, when given, sets its layer and trimmed description by
    ''' opening it ForWrite in the caller's transaction, so those settings are kept only if the
    ''' caller commits TrAct. LayID counts as given when it is valid, Description when something is
    ''' left after Trim; Description must not be Nothing. The result is the new point's id, or a
    ''' default ObjectId when Add returns an invalid id; exceptions are not caught here.
    ''' </summary>
    Friend Shared Function ISHCT_createPoint(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal Pnt As Autodesk.AutoCAD.Geometry.Point3d, Description As String, LayID As ObjectId) As ObjectId
        Dim _retID As New ObjectId

        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
        Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

        Dim CP As ObjectId = CivilDoc.CogoPoints.Add(Pnt, True)

        If (CP.IsValid()) Then
            ' The point is opened for write only when there is something to set, so a plain point
            ' needs no write access in TrAct.
            If (LayID.IsValid OrElse Description.Trim.Length > 0) Then
                Dim CPObj As CogoPoint = CType(TrAct.GetObject(CP, OpenMode.ForWrite), CogoPoint)

                If (LayID.IsValid) Then
                    CPObj.LayerId = LayID
                End If

                If (Description.Trim.Length > 0) Then
                    CPObj.RawDescription = Description.Trim
                End If
            End If

            _retID = CP
        End If

        Return _retID


    End Function
#End Region


#Region "Achsen und Eigenschaften"

    ''' <summary>
    ''' Finds an alignment by name, case-insensitively via ToUpper on both sides, and returns the
    ''' first match in GetAlignmentIds order, opened ForRead in TrAct; the last two True arguments
    ''' of GetObject also allow erased objects and objects on locked layers. No match gives Nothing;
    ''' a Nothing CivilDoc or AchsName or a failing GetObject ends in the Catch, which messages the
    ''' error and also gives Nothing. Example: 'achse 1' finds an alignment named 'Achse 1'.
    ''' </summary>
    Friend Shared Function ISHCT_getAchse(ByRef CivilDoc As CivilDocument, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, AchsName As String) As Autodesk.Civil.DatabaseServices.Alignment
        Dim _retAchse As Autodesk.Civil.DatabaseServices.Alignment = Nothing

        Try
            Dim postIDS As ObjectIdCollection = CivilDoc.GetAlignmentIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then
                        Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Alignment)
                        If (AchsObj.Name.ToUpper = AchsName.ToUpper) Then
                            _retAchse = AchsObj
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retAchse = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getAchse'" & vbCrLf & ex.Message, True)
        End Try

        Return _retAchse
    End Function

    ''' <summary>
    ''' Opens the alignment with the given id ForRead in TrAct. An invalid or erased id gives
    ''' Nothing without a message; an id of another object type makes CType throw, which is messaged
    ''' and also gives Nothing. CivilDoc is not used in this overload.
    ''' </summary>
    Friend Shared Function ISHCT_getAchse(ByRef CivilDoc As CivilDocument, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ObjID As ObjectId) As Autodesk.Civil.DatabaseServices.Alignment
        Dim _retAchse As Autodesk.Civil.DatabaseServices.Alignment = Nothing

        If (ObjID.IsValid AndAlso Not ObjID.IsErased) Then
            Try
                Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = CType(TrAct.GetObject(ObjID, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Alignment)
                If (AchsObj IsNot Nothing) Then
                    _retAchse = AchsObj
                End If
            Catch ex As Exception
                _retAchse = Nothing

                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getAchse'" & vbCrLf & ex.Message, True)
            End Try
        End If

        Return _retAchse
    End Function

    ''' <summary>
    ''' All valid, non-erased alignments of the drawing, opened ForRead in the caller's transaction,
    ''' as one DBObjectCollection in GetAlignmentIds order. The objects are usable only while TrAct
    ''' is open. No alignment, or an error (which clears what was gathered), gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getAchsen(ByRef CivilDoc As CivilDocument, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction) As DBObjectCollection
        Dim _retObjs As New DBObjectCollection()

        Try
            Dim postIDS As ObjectIdCollection = CivilDoc.GetAlignmentIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each PID As ObjectId In postIDS
                    If (PID.IsValid AndAlso Not PID.IsErased) Then
                        Dim AchsObj As Autodesk.AutoCAD.DatabaseServices.DBObject = TrAct.GetObject(PID, OpenMode.ForRead, True, True)
                        If (AchsObj IsNot Nothing) Then
                            _retObjs.Add(AchsObj)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retObjs.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getAchsen'" & vbCrLf & ex.Message, True)
        End Try

        If (_retObjs.Count = 0) Then
            _retObjs = Nothing
        End If

        Return _retObjs
    End Function

    ''' <summary>
    ''' Alignment names for a pick list, as a Microsoft.VisualBasic.Collection keyed by the name
    ''' itself and read from ISHCT_getAchsen inside a read-only transaction opened and disposed
    ''' here. The collection is 1-based, and since its key lookup ignores case, a second alignment
    ''' whose name differs only in case is left out. No alignment or an error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getAchsen_Names() As Microsoft.VisualBasic.Collection
        Dim _retNames As New Collection

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()


            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim AchsenObjs As DBObjectCollection = ISHCT_getAchsen(CivilDoc, TrAct)
            If (AchsenObjs IsNot Nothing AndAlso AchsenObjs.Count > 0) Then
                For Each AchsObj As Autodesk.Civil.DatabaseServices.Alignment In AchsenObjs
                    ' Contains tests the key, which is the name, so a repeated name is skipped
                    ' instead of making Add throw a duplicate-key error that would void the whole
                    ' list through the Catch.
                    If (Not _retNames.Contains(AchsObj.Name)) Then
                        _retNames.Add(Item:=AchsObj.Name, Key:=AchsObj.Name)
                    End If
                Next
            End If

        Catch ex As Exception
            _retNames.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getAchsen_Names'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function

    ''' <summary>
    ''' Prompts the user to pick one alignment. AddAllowedClass with True admits only entities whose
    ''' class is exactly Alignment; other picks show the reject message and the prompt repeats.
    ''' Cancelling or any other non-OK result gives ObjectId.Null plus a message, so callers test
    ''' the result with IsNull or IsValid.
    ''' </summary>
    Friend Shared Function ISHCT_selectAchse(ByRef AcadDocED As Editor) As ObjectId
        Dim _retObjID As ObjectId = ObjectId.Null

        Try
            Dim AchsOption As PromptEntityOptions = New PromptEntityOptions("Achse wählen: ")
            AchsOption.SetRejectMessage("Das gewählte Element ist kein Achs-Objekt.")
            AchsOption.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Alignment), True)

            Dim AchsRes As PromptEntityResult = AcadDocED.GetEntity(AchsOption)
            If (AchsRes IsNot Nothing AndAlso AchsRes.Status = PromptStatus.OK AndAlso AchsRes.ObjectId.IsValid) Then
                _retObjID = AchsRes.ObjectId
            Else
                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Auswahl einer Achse in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_selectAchse'", True)
            End If

        Catch ex As Exception
            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Auswahl einer Achse in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_selectAchse'" & vbCrLf & ex.Message, True)
        End Try


        Return _retObjID
    End Function

    ''' <summary>
    ''' Returns the alignment's BaseCurve, its geometry as an AutoCAD Curve for intersections and
    ''' closest points. Nothing in, or a failing BaseCurve, gives Nothing; the failure is only
    ''' written to the debug output, not shown to the user.
    ''' </summary>
    Friend Shared Function ISHCT_getAchseAsCurve(ByRef AlignmentObj As Autodesk.Civil.DatabaseServices.Alignment) As Autodesk.AutoCAD.DatabaseServices.Curve
        Dim _retCurve As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing

        If (AlignmentObj IsNot Nothing) Then
            Try
                _retCurve = AlignmentObj.BaseCurve
            Catch ex As Exception
                Debug.Print("Error converting Alignment to Curve")
            End Try
        End If

        Return _retCurve
    End Function
#End Region


#Region "QP-Linien und QP-Punkte (Hoehenprofil)"
    ''' <summary>
    ''' Finds the sample line group of AchsObj whose name matches QpLinGruppenName
    ''' case-insensitively; the first match in GetSampleLineGroupIds order wins, opened ForRead in
    ''' TrAct. No match gives Nothing; a Nothing AchsObj or another error is messaged and also gives
    ''' Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLinGruppe(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, AchsObj As Autodesk.Civil.DatabaseServices.Alignment, QpLinGruppenName As String) As Autodesk.Civil.DatabaseServices.SampleLineGroup
        Dim _retQpLinGrp As Autodesk.Civil.DatabaseServices.SampleLineGroup = Nothing

        Try
            Dim postIDS As ObjectIdCollection = AchsObj.GetSampleLineGroupIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then
                        Dim ObjQpLinGrp As Autodesk.Civil.DatabaseServices.SampleLineGroup = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        If (ObjQpLinGrp.Name.ToUpper = QpLinGruppenName.ToUpper) Then
                            _retQpLinGrp = ObjQpLinGrp
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retQpLinGrp = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLinGruppe'" & vbCrLf & ex.Message, True)
        End Try

        Return _retQpLinGrp
    End Function

    ''' <summary>
    ''' All valid, non-erased sample line groups of AchsObj, opened ForRead in TrAct. No group, a
    ''' Nothing AchsObj, or any error gives Nothing; errors are messaged.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLinGruppen(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AchsObj As Autodesk.Civil.DatabaseServices.Alignment) As DBObjectCollection
        Dim _retObjs As New DBObjectCollection()

        Try
            Dim postIDS As ObjectIdCollection = AchsObj.GetSampleLineGroupIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each PID As ObjectId In postIDS
                    If (PID.IsValid AndAlso Not PID.IsErased) Then
                        Dim ObjQpLinGrp As Autodesk.Civil.DatabaseServices.SampleLineGroup = CType(TrAct.GetObject(PID, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.SampleLineGroup)
                        _retObjs.Add(ObjQpLinGrp)
                    End If
                Next
            End If


        Catch ex As Exception
            _retObjs.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf QP-Liniengruppen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLinGruppen'" & vbCrLf & ex.Message, True)
        End Try

        If (_retObjs.Count = 0) Then
            _retObjs = Nothing
        End If

        Return _retObjs
    End Function

    ''' <summary>
    ''' Names of the sample line groups of the alignment named AchsName, for a pick list, read in a
    ''' transaction opened and disposed here. An unknown alignment name leaves AchsObj Nothing,
    ''' which ISHCT_getQpLinGruppen catches and messages; the result is then Nothing, as it is when
    ''' the alignment has no group.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLinGruppen_Names(AchsName As String) As Microsoft.VisualBasic.Collection
        Dim _retNames As New Collection

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, TrAct, AchsName)
            Dim QpLinGrpObjs As DBObjectCollection = ISHCT_getQpLinGruppen(TrAct, AchsObj)
            If (QpLinGrpObjs IsNot Nothing AndAlso QpLinGrpObjs.Count > 0) Then
                For Each QpLinGruppe As Autodesk.Civil.DatabaseServices.SampleLineGroup In QpLinGrpObjs
                    If (Not _retNames.Contains(QpLinGruppe.Name)) Then
                        _retNames.Add(Item:=QpLinGruppe.Name)
                    End If
                Next
            End If

        Catch ex As Exception
            _retNames.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf QP-Liniengruppen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLinGruppen_Names'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function


    ''' <summary>
    ''' All valid, non-erased sample lines of the group, opened ForRead in TrAct, in
    ''' GetSampleLineIds order. No sample line gives Nothing; on an error what was gathered is
    ''' cleared and the message names the group.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLinien(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, QpLinGruppe As Autodesk.Civil.DatabaseServices.SampleLineGroup) As DBObjectCollection
        Dim _retObjs As New DBObjectCollection()

        Try
            Dim postIDS As ObjectIdCollection = QpLinGruppe.GetSampleLineIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each PID As ObjectId In postIDS
                    If (PID.IsValid AndAlso Not PID.IsErased) Then
                        Dim ObjQpLin As Autodesk.Civil.DatabaseServices.SampleLine = CType(TrAct.GetObject(PID, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.SampleLine)
                        _retObjs.Add(ObjQpLin)
                    End If
                Next
            End If


        Catch ex As Exception
            _retObjs.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf QP-Linien der Gruppe '" & QpLinGruppe.Name & "' in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLinien'" & vbCrLf & ex.Message, True)
        End Try

        If (_retObjs.Count = 0) Then
            _retObjs = Nothing
        End If

        Return _retObjs
    End Function
#End Region

#Region "Profilkörper (2D-Corridor)"

    ''' <summary>
    ''' Passing Nothing as the transaction makes the two-argument overload start and dispose its
    ''' own.
    ''' </summary>
    Friend Shared Function ISHCT_getCorridorNames(AchsName As String) As List(Of String)
        Return ISHCT_getCorridorNames(Nothing, AchsName)
    End Function

    ''' <summary>
    ''' Names of the corridors whose first baseline follows the alignment named AchsName, matched by
    ''' comparing the baseline's alignment handle with the found alignment's handle, handles being
    ''' unique within one drawing. Corridors that use the alignment only in a later baseline are not
    ''' listed. TrAct is used when given and left open; otherwise a transaction is started and
    ''' disposed here. No match, an unknown alignment name or an error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getCorridorNames(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, AchsName As String) As List(Of String)
        Dim _retNames As New List(Of String)

        Dim MyTrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

            If (TrAct Is Nothing) Then
                MyTrAct = AcadDoc.TransactionManager.StartTransaction()
            Else
                MyTrAct = TrAct
            End If

            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, MyTrAct, AchsName)

            For Each ObjID As ObjectId In CivilDoc.CorridorCollection
                If (ObjID.IsValid AndAlso Not ObjID.IsErased) Then
                    Dim CorrObj As Autodesk.Civil.DatabaseServices.Corridor = CType(MyTrAct.GetObject(ObjID, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Corridor)

                    ' Only Baselines(0) is checked; a corridor without baselines is skipped.
                    If (CorrObj.Baselines IsNot Nothing AndAlso CorrObj.Baselines.Count > 0 AndAlso CorrObj.Baselines(0) IsNot Nothing) Then
                        Dim CorridorBaseline1 As Autodesk.Civil.DatabaseServices.Baseline = CorrObj.Baselines(0)

                        If (CorridorBaseline1.AlignmentId.IsValid AndAlso Not CorridorBaseline1.AlignmentId.IsErased) Then
                            If (CorridorBaseline1.AlignmentId.Handle.Value = AchsObj.Handle.Value) Then
                                _retNames.Add(CorrObj.Name)
                            End If
                        End If
                    End If
                End If
            Next


        Catch ex As Exception
            _retNames.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Profilkörper in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCorridorNames'" & vbCrLf & ex.Message, True)
        Finally
            ' Only a transaction started here is disposed; a caller's TrAct stays open for further
            ' use of its objects.
            If (TrAct Is Nothing) Then
                If (MyTrAct IsNot Nothing) Then
                    MyTrAct.Dispose()
                    MyTrAct = Nothing
                End If
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function

    ''' <summary>
    ''' Finds a corridor by name, case-insensitively, and returns the first match opened ForRead in
    ''' TrAct; each corridor whose name does not match is disposed right after the check. The
    ''' caller's transaction must stay open while the corridor is used. No match or an error gives
    ''' Nothing, the error being messaged.
    ''' </summary>
    Friend Shared Function ISHCT_getCorridor(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, CorrName As String) As Autodesk.Civil.DatabaseServices.Corridor
        Dim _retCorridor As Autodesk.Civil.DatabaseServices.Corridor = Nothing

        Try
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

            For Each ObjID As ObjectId In CivilDoc.CorridorCollection
                If (ObjID.IsValid AndAlso Not ObjID.IsErased) Then
                    Dim CorrObj As Autodesk.Civil.DatabaseServices.Corridor = CType(TrAct.GetObject(ObjID, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Corridor)

                    If (CorrObj.Name.ToUpper = CorrName.ToUpper) Then
                        _retCorridor = CorrObj
                        Exit For
                    Else
                        CorrObj.Dispose()
                    End If
                End If
            Next


        Catch ex As Exception
            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Profilkörper in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCorridor'" & vbCrLf & ex.Message, True)
            _retCorridor = Nothing
        End Try

        Return _retCorridor
    End Function

    ''' <summary>
    ''' Distinct feature line code names of the named corridor, in the order CodeNames returns them.
    ''' Unlike most list functions here, a missing corridor gives an empty list, not Nothing.
    ''' List.Contains compares case-sensitively, so codes differing only in case are both kept.
    ''' </summary>
    Friend Shared Function ISHCT_getCorridorCodes(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, CorridorName As String) As List(Of String)
        Dim _retCodes As New List(Of String)

        Dim CorrObj As Autodesk.Civil.DatabaseServices.Corridor = ISHCT_getCorridor(TrAct, CorridorName)
        If (CorrObj IsNot Nothing) Then
            For Each Code As String In CorrObj.FeatureLineCodeInfos.CodeNames()
                If (Not _retCodes.Contains(Code)) Then
                    _retCodes.Add(Code)
                End If
            Next
        End If

        Return _retCodes
    End Function

#End Region

#Region "Längenschnitte und Eigenschaften"

    ''' <summary>
    ''' Finds the profile of AchsObj whose name matches LaengenschnittName case-insensitively; the
    ''' first match in GetProfileIds order wins, opened ForRead in TrAct. No match gives Nothing; a
    ''' Nothing AchsObj or another error is messaged and also gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getLaengenschnitt(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, AchsObj As Autodesk.Civil.DatabaseServices.Alignment, LaengenschnittName As String) As Autodesk.Civil.DatabaseServices.Profile
        Dim _retProfil As Autodesk.Civil.DatabaseServices.Profile = Nothing

        Try
            Dim postIDS As ObjectIdCollection = AchsObj.GetProfileIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then
                        Dim ProfilObj As Autodesk.Civil.DatabaseServices.Profile = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Profile)
                        If (ProfilObj.Name.ToUpper = LaengenschnittName.ToUpper) Then
                            _retProfil = ProfilObj
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retProfil = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Achsen in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getQpLinGruppe'" & vbCrLf & ex.Message, True)
        End Try

        Return _retProfil
    End Function

    ''' <summary>
    ''' All valid, non-erased profiles of AchsObj, opened ForRead in TrAct. No profile, a Nothing
    ''' AchsObj or an error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getLaengenschnitte(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AchsObj As Autodesk.Civil.DatabaseServices.Alignment) As DBObjectCollection
        Dim _retObjs As New DBObjectCollection()

        Try
            Dim postIDS As ObjectIdCollection = AchsObj.GetProfileIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each PID As ObjectId In postIDS
                    If (PID.IsValid AndAlso Not PID.IsErased) Then
                        Dim ProfilObj As Autodesk.Civil.DatabaseServices.Profile = CType(TrAct.GetObject(PID, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Profile)
                        _retObjs.Add(ProfilObj)
                    End If
                Next
            End If


        Catch ex As Exception
            _retObjs.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Längenschnitte in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte'" & vbCrLf & ex.Message, True)
        End Try

        If (_retObjs.Count = 0) Then
            _retObjs = Nothing
        End If

        Return _retObjs
    End Function

    ''' <summary>
    ''' Profile names of the alignment named AchsName, read in a transaction opened and disposed
    ''' here. Duplicates are dropped by a case-sensitive List.Contains. An unknown alignment, no
    ''' profile, or an error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getLaengenschnitte_Names(AchsName As String) As List(Of String)
        Dim _retNames As New List(Of String)

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, TrAct, AchsName)
            Dim LaengenschnittObjs As DBObjectCollection = ISHCT_getLaengenschnitte(TrAct, AchsObj)
            If (LaengenschnittObjs IsNot Nothing AndAlso LaengenschnittObjs.Count > 0) Then
                For Each Laengenschnitt As Autodesk.Civil.DatabaseServices.Profile In LaengenschnittObjs
                    If (Not _retNames.Contains(Laengenschnitt.Name)) Then
                        _retNames.Add(Laengenschnitt.Name)
                    End If
                Next
            End If

        Catch ex As Exception
            _retNames.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Längenschnitte in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte_Names'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function

    ''' <summary>
    ''' Point styles of the drawing, opened ForRead in the caller's transaction so that
    ''' ISHCT_PointStyleScaleSymbSize can reopen them for writing in the same TrAct. Ids that are
    ''' not PointStyle objects are skipped through TryCast. No style or an error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getPointStyles(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction) As List(Of Autodesk.Civil.DatabaseServices.Styles.PointStyle)
        Dim _retStyles As New List(Of Autodesk.Civil.DatabaseServices.Styles.PointStyle)

        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

            Dim PntStyles As Autodesk.Civil.DatabaseServices.Styles.PointStyleCollection = CivilDoc.Styles.PointStyles

            For Each PntStyleID As ObjectId In PntStyles
                If (PntStyleID.IsValid AndAlso Not PntStyleID.IsErased) Then
                    Dim PntStyleObj As Autodesk.Civil.DatabaseServices.Styles.PointStyle = TryCast(TrAct.GetObject(PntStyleID, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PointStyle)
                    If (PntStyleObj IsNot Nothing) Then
                        _retStyles.Add(PntStyleObj)
                    End If
                End If
            Next

        Catch ex As Exception
            _retStyles.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Punktstile in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getPointStyles'" & vbCrLf & ex.Message, True)
        Finally
        End Try

        If (_retStyles.Count = 0) Then
            _retStyles = Nothing
        End If

        Return _retStyles
    End Function

    ''' <summary>
    ''' Multiplies the marker size of each point style in PntStyles by ScaleFactor; e.g. 0.5 with
    ''' factor 2 becomes 1.0. PntStyles must be a List(Of PointStyle) such as ISHCT_getPointStyles
    ''' returns, and its styles must belong to TrAct, since a read-only style is reopened ForWrite
    ''' there; the new sizes persist only when the caller commits TrAct. Exceptions are not caught,
    ''' and the result is True whenever the loop completes.
    ''' </summary>
    Friend Shared Function ISHCT_PointStyleScaleSymbSize(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef PntStyles As Object, ScaleFactor As Double) As Boolean
        Dim _retOK As Boolean = True

        For Each PntStyleObj As Autodesk.Civil.DatabaseServices.Styles.PointStyle In CType(PntStyles, List(Of Autodesk.Civil.DatabaseServices.Styles.PointStyle))
            If (Not PntStyleObj.IsWriteEnabled) Then
                ' Reassigning the loop variable swaps in the write-enabled object for this pass
                ' only; the list itself still holds the read-only instances.
                PntStyleObj = TryCast(TrAct.GetObject(PntStyleObj.ObjectId, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Styles.PointStyle)
            End If

            Dim PntStyleName As String = PntStyleObj.Name.ToUpper()

            PntStyleObj.MarkerSize = PntStyleObj.MarkerSize * ScaleFactor
        Next

        Return _retOK
    End Function

    ''' <summary>
    ''' Labels corridor points with a block: for each baseline of the named corridor and each code
    ''' in CodesToLabel, one block goes to each calculated point at the selected stations, carrying
    ''' elevation, station, offset, side, section name and code. All work runs under one document
    ''' lock and one transaction that is committed only when at least one point was collected;
    ''' otherwise, and on any error, it is disposed uncommitted, so erasures, added stations and
    ''' blocks made through it are dropped. Returns True only after a commit.
    ''' </summary>
    Friend Shared Function ISHCT_getQpLabelsPK(AchsName As String, QpLinGruppe As String, CorridorName As String, BlockName As String, atIntervals As Boolean, atSections As Boolean, AttName_HOEHE As String, AttDecPlaces_HOEHE As Integer, AttName_STA As String, AttName_DistToAlignment As String, AttDecPlaces_DistToAlignment As Integer, AttName_LR As String, AttName_QPLineID As String, AttName_Code As String, eraseExistingObjects As Boolean, CodesToLabel As List(Of String), EEDAppName As String) As Boolean
        Dim _retOK As Boolean = False

        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
        Dim AcadDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Dim myCorrInsertPnts As New List(Of myCorridorPnts)
        Try
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()


            AcadDoc = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            ' The lock allows writing to the database when this runs outside a command, such as
            ' from a modeless form; it is released in Finally after the transaction.
            AcadDocLock = AcadDoc.LockDocument
            TrAct = AcadDoc.Database.TransactionManager.StartTransaction


            'Lösche Texte
            If (eraseExistingObjects) Then
                ' These are the entities selectByEED returns for EEDAppName, the same application
                ' name that markObjWithEED attaches to each new block below, so a rerun first
                ' removes its earlier labels.
                Dim posIDS() As ObjectId = TORTERIO.ISHAT_AcadFunctions.selectByEED(AcadDoc.Editor, EEDAppName)

                If (posIDS IsNot Nothing AndAlso posIDS.GetLength(0) > 0) Then
                    For Each PID As ObjectId In posIDS
                        If (PID.IsValid AndAlso Not PID.IsErased) Then
                            Dim sObj As Autodesk.AutoCAD.DatabaseServices.Entity = CType(TrAct.GetObject(PID, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                            sObj.Erase()
                        End If
                    Next
                End If
            End If


            'Lese Objekte
            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, TrAct, AchsName)
            ' QpLinGrpObj may be Nothing; it is only used when atSections is set, and then a
            ' missing group ends the run in the outer Catch.
            Dim QpLinGrpObj As Autodesk.Civil.DatabaseServices.SampleLineGroup = ISHCT_getQpLinGruppe(TrAct, AchsObj, QpLinGruppe)


            Dim CorridorObj As Autodesk.Civil.DatabaseServices.Corridor = ISHCT_getCorridor(TrAct, CorridorName)

            If (CorridorObj IsNot Nothing) Then
                'Arbeitsliste mit QP-Linien der Gruppe
                Dim myQPLines As New List(Of mySection)
                ' myQPLines stays empty unless atSections is set, so without it no station is
                ' added to the corridor and no point gets a section name.
                If (atSections) Then
                    For Each QpId As ObjectId In QpLinGrpObj.GetSampleLineIds()
                        If (QpId.IsValid AndAlso Not QpId.IsErased) Then
                            Dim QpObj As Autodesk.Civil.DatabaseServices.SampleLine = TryCast(TrAct.GetObject(QpId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLine)
                            myQPLines.Add(New mySection(QpObj))
                        End If
                    Next

                    If (myQPLines.Count > 0) Then
                        'Quersprungstationen ergänzen
                        If (Not CorridorObj.IsWriteEnabled) Then
                            ' ISHCT_getCorridor opens the corridor ForRead; AddStation and Rebuild
                            ' below change it and need it open for write.
                            CorridorObj.UpgradeOpen()
                        End If

                        For Each CorridorBaseline As Autodesk.Civil.DatabaseServices.Baseline In CorridorObj.Baselines
                            If (CorridorBaseline.BaselineRegions.Count > 0) Then
                                For Each BaselineRegion As Autodesk.Civil.DatabaseServices.BaselineRegion In CorridorBaseline.BaselineRegions
                                    For Each QpLine As mySection In myQPLines
                                        ' A sample line station is added to each region whose
                                        ' range contains it, bounds included, with the sample line
                                        ' name as description. Example: a region from 100 to 250
                                        ' receives a sample line at 150 or at 250, but not one at
                                        ' 300.
                                        If (QpLine.rawStation >= BaselineRegion.StartStation AndAlso QpLine.rawStation <= BaselineRegion.EndStation) Then
                                            Try
                                                ' A failing AddStation is ignored so the remaining
                                                ' stations are still added.
                                                BaselineRegion.AddStation(QpLine.rawStation, QpLine.SectionID.ToString)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    Next
                                Next
                            End If
                        Next

                        ' One Rebuild after all additions recomputes the corridor before its
                        ' stations and assemblies are read in the loop below.
                        CorridorObj.Rebuild()
                    End If
                End If

                'QP-Punkte ergänzen
                For Each CorridorBaseline As Autodesk.Civil.DatabaseServices.Baseline In CorridorObj.Baselines
                    ' Station strings come from the baseline's own alignment, which need not be
                    ' the alignment named AchsName.
                    Dim BaseLineAchsObj As Autodesk.Civil.DatabaseServices.Alignment = TryCast(TrAct.GetObject(CorridorBaseline.AlignmentId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                    Dim sta_von As Double = BaseLineAchsObj.StartingStation
                    Dim sta_bis As Double = BaseLineAchsObj.EndingStation

                    If (CorridorBaseline.BaselineRegions.Count > 0) Then
                        sta_von = CorridorBaseline.BaselineRegions(0).StartStation
                        sta_bis = CorridorBaseline.BaselineRegions(0).EndStation
                        For Each CorridorBaselineRegion As Autodesk.Civil.DatabaseServices.BaselineRegion In CorridorBaseline.BaselineRegions
                            If (CorridorBaselineRegion.StartStation < sta_von) Then
                                sta_von = CorridorBaselineRegion.StartStation
                            End If

                            If (CorridorBaselineRegion.EndStation > sta_bis) Then
                                sta_bis = CorridorBaselineRegion.EndStation
                            End If
                        Next
                    End If

                    ' A code is labelled only if CodesToLabel holds it with exactly the same
                    ' spelling and case.
                    For Each CodeTxt As String In CorridorObj.FeatureLineCodeInfos.CodeNames()
                        If (CodesToLabel.Contains(CodeTxt)) Then
                            ' The baseline's stations are read in ascending order, one at a time;
                            ' an error at one station is messaged and the loop goes on with the
                            ' next.
                            For Each sta As Double In CorridorBaseline.SortedStations()
                                Try
                                    Dim CorridorSection As Autodesk.Civil.DatabaseServices.AppliedAssembly = CorridorBaseline.AppliedAssembly(sta)
                                    ' PointsByCode gives every calculated point of the assembly at
                                    ' this station carrying the code, on both sides of the
                                    ' baseline, so one station and code can yield several labels.
                                    Dim calcPnts As Autodesk.Civil.DatabaseServices.CalculatedPointCollection = CorridorSection.PointsByCode(CodeTxt)

                                    For Each calcPnt As Autodesk.Civil.DatabaseServices.CalculatedPoint In calcPnts
                                        Dim AssemblyCode As String = ""

                                        For Each QpLine As mySection In myQPLines
                                            ' A station counts as a section when it lies within
                                            ' 0.001 of a sample line station; e.g. 150.0004
                                            ' matches a sample line at 150.000, and that sample
                                            ' line's name becomes the section id.
                                            If (Math.Abs(QpLine.rawStation - sta) < 0.001) Then
                                                AssemblyCode = QpLine.SectionID.ToString
                                                Exit For
                                            End If
                                        Next

                                        ' With atIntervals every station is labelled, section
                                        ' stations with their name; with only atSections, only
                                        ' stations matched to a sample line; with neither, nothing
                                        ' is collected and the method returns False.
                                        If (atIntervals) Then
                                            myCorrInsertPnts.Add(New myCorridorPnts(sta, BaseLineAchsObj.GetStationStringWithEquations(sta), CodeTxt, AssemblyCode, calcPnt, CorridorBaseline))
                                        Else
                                            If (atSections) Then
                                                If (AssemblyCode.Trim.Length > 0) Then
                                                    myCorrInsertPnts.Add(New myCorridorPnts(sta, BaseLineAchsObj.GetStationStringWithEquations(sta), CodeTxt, AssemblyCode, calcPnt, CorridorBaseline))
                                                End If
                                            End If
                                        End If
                                    Next calcPnt
                                Catch ex As Exception
                                    ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Auswertung Profilkörper, STA: " & sta.ToString & " ('TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte_Names')", True)
                                End Try
                            Next sta
                        End If
                    Next
                Next CorridorBaseline

                '================================================================
                'Create Labels
                '================================================================
                If (myCorrInsertPnts.Count > 0) Then
                    ' Model space is opened for write in TrAct and the block definition is looked
                    ' up by BlockName; each collected point becomes one block reference there.
                    Dim ModSpc As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)

                    Dim QpBlockDef As BlockTableRecord = TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockDef(TrAct, AcadDoc.Database, BlockName)


                    For Each myCorrP As myCorridorPnts In myCorrInsertPnts
                        myCorrP.insertPntBlock(TrAct, ModSpc, QpBlockDef, AttName_HOEHE, AttDecPlaces_HOEHE, AttName_STA, AttName_DistToAlignment, AttDecPlaces_DistToAlignment, AttName_LR, AttName_QPLineID, AttName_Code, EEDAppName)
                    Next

                    ' After Commit the transaction is disposed and set to Nothing so the Finally
                    ' does not dispose it again.
                    TrAct.Commit()

                    TrAct.Dispose()
                    TrAct = Nothing

                    _retOK = True
                End If
            Else
                ' A corridor name that matches nothing leaves the transaction uncommitted and the
                ' result False.
                ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Selektion Profilkörper: 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte_Names'", True)
            End If

        Catch ex As Exception
            ' The Finally below disposes the uncommitted transaction, so changes made through it
            ' in this run are not kept.
            _retOK = False

            ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Erstellung der Labels aufgetreten in: 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte_Names'" & vbCrLf & ex.Message, True)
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
    ''' Returns the first intersection point between QPLine and the alignment's base curve, both
    ''' taken as bounded curves. When there is none or an error occurs the result is Point3d.Origin,
    ''' which a caller cannot tell apart from a real intersection at the origin.
    ''' </summary>
    Private Shared Function getIntersectionpoint_Alignment_QPLine(ByRef AchsObj As Autodesk.Civil.DatabaseServices.Alignment, ByRef QPLine As Autodesk.AutoCAD.DatabaseServices.Curve) As Autodesk.AutoCAD.Geometry.Point3d
        Dim _retPnt As Point3d = Point3d.Origin

        Try
            Dim AchsCurve As Curve = AchsObj.BaseCurve
            Dim ptcol As New Point3dCollection

            QPLine.IntersectWith(AchsCurve, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, ptcol, 0, 0)
            If (ptcol IsNot Nothing AndAlso ptcol.Count > 0) Then
                _retPnt = ptcol(0)
            End If

        Catch ex As Exception

        End Try

        Return _retPnt
    End Function

    ''' <summary>
    ''' Tangent of the alignment's base curve at the curve point closest to Pnt, taken from
    ''' GetFirstDerivative and not normalized. On error the zero vector is returned.
    ''' </summary>
    Private Shared Function getAlignmentDirectionAtPoint(ByRef AchsObj As Autodesk.Civil.DatabaseServices.Alignment, Pnt As Autodesk.AutoCAD.Geometry.Point3d) As Autodesk.AutoCAD.Geometry.Vector3d
        Dim _retVec As New Vector3d

        Try
            Dim AchsCurve As Curve = AchsObj.BaseCurve
            Dim pntOnCurve As Point3d = AchsCurve.GetClosestPointTo(Pnt, False)

            _retVec = AchsCurve.GetFirstDerivative(pntOnCurve)
        Catch ex As Exception

        End Try

        Return _retVec
    End Function

    Friend Shared Function ISHCT_createQpLabel(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                        ByRef ModSp As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, _
                        ByRef AchsObj As Autodesk.Civil.DatabaseServices.Alignment, _
                        ByRef DGM As Autodesk.Civil.DatabaseServices.Surface, _
                        QpIndex As Integer, _
                        QpIntPnt As Autodesk.AutoCAD.Geometry.Point3d, _
                        InsPnt As Autodesk.AutoCAD.Geometry.Point3d, ByRef BlDef As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, _
                        AttName As String, _
                        DecPlaces As Integer, _
                        AttName2 As String, _
                        AttDecPlaces2 As Integer, _
                        AttName3 As String, _
                        AttName4 As String, _
                        AttDecPlaces4 As Integer, _
                        AttName5 As String, _
                        AttFormula5 As String, _
                        AttName6 As String, _
                        AttDecPlaces6 As Integer, _
                        AttName_BreaklineName As String, _
                        BreaklineName As String, _
                        DistOnPolyline As Double, _
                        EEDAppName As String) As Boolean
        Dim _retOK As Boolean = True

        Dim AlDirAtPnt As Vector3d = getAlignmentDirectionAtPoint(AchsObj, QpIntPnt)

        ' Without a surface the elevation is 0.0; the elevation attribute and a dropped insertion
        ' point then both use 0.
        Dim DGMZ As Double = 0.0
        If (DGM IsNot Nothing) Then
            DGMZ = DGM.FindElevationAtXY(InsPnt.X, InsPnt.Y)
        End If

        Dim _InsPnt As Point3d
        ' A negative DistOnPolyline puts the block on the surface: InsPnt (12, 7, 3) with a
        ' surface elevation of 101.2 gives (12, 7, 101.2). Otherwise InsPnt is used with its own
        ' Z.
        If (DistOnPolyline < 0.0) Then
            _InsPnt = New Point3d(InsPnt.X, InsPnt.Y, DGMZ)
        Else
            _InsPnt = InsPnt
        End If

        ' The rotation is the tangent's angle in the XY plane minus 90 degrees: an alignment
        ' heading north (π/2) gives 0, one heading east gives -π/2.
        Dim myInsertBlockref As Autodesk.AutoCAD.DatabaseServices.BlockReference = ISHAT_AcadFunctions.ISHAT_insertBlockRef(TrAct, ModSp, BlDef, _InsPnt, New Scale3d(1.0, 1.0, 1.0), AlDirAtPnt.Convert2d(New Plane).Angle - Math.PI / 2.0)

        If (myInsertBlockref IsNot Nothing) Then
            'Blockattribut: Höhe
            If (AttName.StartsWith("<") AndAlso AttName.EndsWith(">")) Then
            Else
                ' The format string has DecPlaces zeros after the point: 3 gives '0.000', so
                ' 101.23456 is written as 101.235.
                _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName, Format(DGMZ, "0." & StrDup(DecPlaces, "0")), True, My.Settings.DecSeparator)
            End If

            'Blockattribut: DistToBaseline
            If (AttName2.StartsWith("<") AndAlso AttName2.EndsWith(">") AndAlso QpIntPnt.DistanceTo(Point3d.Origin) > 0.01) Then
            Else
                ' The distance is measured in plan between QpIntPnt and the original InsPnt,
                ' ignoring Z: (10, 0) and (13, 4) give 5. The bracket test above skips this step
                ' only when QpIntPnt also lies more than 0.01 from the origin.
                Dim qpDistToAchs As Double = New Point2d(QpIntPnt.X, QpIntPnt.Y).GetDistanceTo(New Point2d(InsPnt.X, InsPnt.Y))

                _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName2, Format(qpDistToAchs, "0." & StrDup(AttDecPlaces2, "0")), True, My.Settings.DecSeparator)
            End If

            'Blockattribut: DistToBaseline Seite
            If (AttName3.StartsWith("<") AndAlso AttName3.EndsWith(">")) Then
            Else

                Dim InsPnt2d As New Point2d(InsPnt.X, InsPnt.Y)
                Dim QpIntPnt2d As New Point2d(QpIntPnt.X, QpIntPnt.Y)

                ' When the label sits exactly on QpIntPnt in plan no side can be told, and the
                ' attribute is left unset.
                If (QpIntPnt2d.GetDistanceTo(InsPnt2d) > 0.00) Then
                    Dim v1 As Vector2d = AlDirAtPnt.Convert2d(New Plane)
                    ' Rotating the direction by -90° points to the right of travel: heading east
                    ' (1,0) becomes (0,-1). The point Rechts is therefore on the right, and
                    ' being nearer to it means R.
                    Dim Rechts As Point2d = QpIntPnt2d.Add(v1.RotateBy(-Math.PI / 2.0))
                    Dim Links As Point2d = QpIntPnt2d.Add(v1.RotateBy(Math.PI / 2.0))
                    Dim PosSeite As String = ""

                    If (InsPnt2d.GetDistanceTo(Rechts) < InsPnt2d.GetDistanceTo(Links)) Then
                        PosSeite = "R"
                    Else
                        PosSeite = "L"
                    End If

                    _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName3, PosSeite, False, "")
                End If
            End If


            'Blockattribut: DistStationTextFlip
            If (AttName4.StartsWith("<") AndAlso AttName4.EndsWith(">") AndAlso QpIntPnt.DistanceTo(Point3d.Origin) > 0.01) Then
            Else
                ' As for the distance attribute, a QpIntPnt within 0.01 of the origin runs this
                ' step even for a bracketed name. The station is found by projecting QpIntPnt onto
                ' the alignment and measuring the distance along a temporary polyline of it.
                Dim QpIntPntStaObj As Point3d = AchsObj.GetClosestPointTo(QpIntPnt, False)
                ' GetPolyline adds a new polyline to the drawing, so it is erased once the distance
                ' is read.
                Dim AchsPolyline As Curve = CType(TrAct.GetObject(AchsObj.GetPolyline, OpenMode.ForWrite), Curve)
                Dim QpIntPntStaDist As Double = AchsPolyline.GetDistAtPoint(QpIntPntStaObj)
                AchsPolyline.Erase()
                ' Without station equations the station is the starting station plus that
                ' distance: a start of 1000.0 and a distance of 245.3 give 1245.3. With equations
                ' the attribute is left unset, a message is shown and the result becomes False.
                If (AchsObj.StationEquations Is Nothing OrElse AchsObj.StationEquations.Count = 0) Then
                    Dim InsPntSta As Double = AchsObj.StartingStation + QpIntPntStaDist

                    _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName4, Format(InsPntSta, "0." & StrDup(AttDecPlaces4, "0")), True, My.Settings.DecSeparator)
                Else
                    ISHAT_AcadFunctions.ISHAT_SendMessage("StationEquation not supported currently.", True)
                    _retOK = False
                End If
            End If

            ' The numbering attribute is written whenever its name is not <...>: QpIndex is the
            ' section's index (from 0) for a section label and the negative polyline number for a
            ' polyline label.
            If (AttName5.StartsWith("<") AndAlso AttName5.EndsWith(">")) Then
            Else
                ' The attribute text is the upper-cased, trimmed formula with its first run of S
                ' replaced by QpIndex and its first run of N by the label counter, each padded
                ' with zeros to the run's length.
                Dim AttFormulaTXT As String = AttFormula5.Trim.ToUpper

                ' The trigger tests only an uppercase S, while the run scan below accepts either
                ' case. Example: formula 'QP-SSS' with QpIndex 7 becomes 'QP-007'; a negative
                ' index such as -3 gives 'QP--003'.
                If (AttFormula5.Trim.Length > 0 AndAlso AttFormula5.Contains("S")) Then
                    Dim FindStr As String = ""
                    Dim ReplaceStr As String = ""

                    For AttFormulaCount As Integer = 1 To AttFormula5.Length
                        If (Mid(AttFormula5, AttFormulaCount, 1).ToUpper = "S") Then
                            FindStr &= "S"
                            ReplaceStr &= "0"
                        ElseIf (FindStr.Length > 0) Then
                            Exit For
                        End If
                    Next

                    ' Replace acts on every occurrence of the found run, and only the first run's
                    ' length sets the padding: 'S-SSS' finds 'S' and with QpIndex 12 yields
                    ' '12-121212'.
                    AttFormulaTXT = AttFormulaTXT.Replace(FindStr, QpIndex.ToString(ReplaceStr))
                End If

                If (AttFormula5.Trim.Length > 0 AndAlso AttFormula5.Contains("N")) Then
                    ' The counter for this QpIndex starts at 1 and rises by one per label, so
                    ' formula 'P-NN' gives 'P-01', then 'P-02' for the next label with the same
                    ' index; other indexes count separately.
                    If (Not pLabelNumCounterColl.ContainsKey(QpIndex)) Then
                        pLabelNumCounterColl.Add(QpIndex, 1)
                    Else
                        pLabelNumCounterColl(QpIndex) += 1
                    End If

                    Dim FindStr As String = ""
                    Dim ReplaceStr As String = ""

                    For AttFormulaCount As Integer = 1 To AttFormula5.Length
                        If (Mid(AttFormula5, AttFormulaCount, 1).ToUpper = "N") Then
                            FindStr &= "N"
                            ReplaceStr &= "0"
                        ElseIf (FindStr.Length > 0) Then
                            Exit For
                        End If
                    Next

                    ' Both placeholders can be combined: 'SS-NN' for QpIndex 4 and its second
                    ' label gives '04-02'.
                    AttFormulaTXT = AttFormulaTXT.Replace(FindStr, pLabelNumCounterColl(QpIndex).ToString(ReplaceStr))

                    ' The attribute is set only inside this N branch, so a formula without an
                    ' uppercase N leaves it unwritten.
                    _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName5, AttFormulaTXT, False, "")
                End If
            End If


            'Blockattribut: Quersprungstation
            If (AttName6.StartsWith("<") AndAlso AttName6.EndsWith(">")) Then
            Else
                ' DistOnPolyline is written as given, negative values included.
                _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName6, Format(DistOnPolyline, "0." & StrDup(AttDecPlaces6, "0")), True, My.Settings.DecSeparator)
            End If

            If (AttName_BreaklineName.StartsWith("<") AndAlso AttName_BreaklineName.EndsWith(">")) Then
            Else
                ' A blank breakline name leaves the attribute unset and the result unchanged.
                If (BreaklineName.Trim.Length > 0) Then
                    _retOK = ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsertBlockref, AttName_BreaklineName, BreaklineName.Trim, False, "")
                End If
            End If

            ' The EED mark lets a label run find these blocks again by EEDAppName, as
            ' ISHCT_getQpLabelsPK does before erasing its own labels.
            ISHAT_AcadFunctions.markObjWithEED(TrAct, myInsertBlockref, EEDAppName)
        Else
            _retOK = False
        End If

        Return _retOK
    End Function


#End Region

#Region "QP-Linien und QP-Punkte (Hoehenprofil)"
    ''' <summary>
    ''' One row per sample line of the named group: an Object array holding the name, the station,
    ''' the X and Y of the alignment point at that station, the profile elevation (Nothing without a
    ''' profile) and True. Numbers are formatted with the given decimal places and DecSep as
    ''' separator, a blank DecSep meaning '.'. An unknown alignment or group, no sample line, or an
    ''' error gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getQpPointData(AchsName As String, QpLinGruppe As String, LaengenschnittName As String, DecPlacesCoords As Integer, DecPlacesHeight As Integer, DecSep As String) As Microsoft.VisualBasic.Collection
        Dim _retNames As New Collection

        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Dim AcadDocDecSep As String = DecSep.Trim
            If (AcadDocDecSep.Length = 0) Then
                AcadDocDecSep = "."
            End If

            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()
            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim AchsObj As Autodesk.Civil.DatabaseServices.Alignment = ISHCT_getAchse(CivilDoc, TrAct, AchsName)
            Dim QpLinGrpObj As Autodesk.Civil.DatabaseServices.SampleLineGroup = ISHCT_getQpLinGruppe(TrAct, AchsObj, QpLinGruppe)

            Dim LaengenschnittObj As Autodesk.Civil.DatabaseServices.Profile = ISHCT_getLaengenschnitt(TrAct, AchsObj, LaengenschnittName)

            Dim AchsProfil As Autodesk.AECC.Interop.Land.AeccProfile = Nothing
            If (LaengenschnittObj IsNot Nothing) Then
                ' The COM profile supplies ElevationAt by station for each row below.
                AchsProfil = CType(LaengenschnittObj.AcadObject, Autodesk.AECC.Interop.Land.AeccProfile)
            End If

            If (AchsObj IsNot Nothing AndAlso QpLinGrpObj IsNot Nothing) Then
                Dim QpLinObjs As DBObjectCollection = ISHCT_getQpLinien(TrAct, QpLinGrpObj)
                If (QpLinObjs IsNot Nothing AndAlso QpLinObjs.Count > 0) Then
                    For Each QpLinie As Autodesk.Civil.DatabaseServices.SampleLine In QpLinObjs
                        ' Index 5 stays True for every row; indexes 2 and 3 are replaced by text
                        ' below.
                        Dim QpRowValues() As Object = {"", "", "", "", "", True}
                        QpRowValues(0) = QpLinie.Name
                        QpRowValues(1) = ""
                        QpRowValues(2) = 0
                        QpRowValues(3) = 0
                        QpRowValues(4) = Nothing
                        QpRowValues(5) = True

                        Dim QpLin_AeccSampleLine As Autodesk.AECC.Interop.Land.AeccSampleLine = CType(QpLinie.AcadObject, Autodesk.AECC.Interop.Land.AeccSampleLine)
                        Dim QpL_TorteRio_zustand_np_Laengsschnitt_Punkt_sta As Double = QpLin_AeccSampleLine.Station
                        ' Format uses the current culture, so its separator is first forced to '.'
                        ' and then replaced by DecSep: 1234.567 with 2 places becomes '1234.57',
                        ' and with DecSep ',' '1234,57'. The pattern has no grouping, so no
                        ' thousands separator gets in the way.
                        QpRowValues(1) = Format(QpL_TorteRio_zustand_np_Laengsschnitt_Punkt_sta, "0." & StrDup(DecPlacesCoords, "0")).Replace(",", ".").Replace(".", AcadDocDecSep)

                        ' GetPointAtDist measures from the start of the base curve, so the station
                        ' is shifted by StartingStation: start 1000 and station 1150 give a
                        ' distance of 150.
                        Dim AchsPnt As Point3d = AchsObj.BaseCurve.GetPointAtDist(QpL_TorteRio_zustand_np_Laengsschnitt_Punkt_sta - AchsObj.StartingStation)
                        QpRowValues(2) = Format(AchsPnt.X, "0." & StrDup(DecPlacesCoords, "0")).Replace(",", ".").Replace(".", AcadDocDecSep)
                        QpRowValues(3) = Format(AchsPnt.Y, "0." & StrDup(DecPlacesCoords, "0")).Replace(",", ".").Replace(".", AcadDocDecSep)

                        If (AchsProfil IsNot Nothing) Then
                            QpRowValues(4) = Format(AchsProfil.ElevationAt(QpL_TorteRio_zustand_np_Laengsschnitt_Punkt_sta), "0." & StrDup(DecPlacesHeight, "0")).Replace(",", ".").Replace(".", AcadDocDecSep)
                        End If

                        _retNames.Add(Item:=QpRowValues)
                    Next
                End If
            End If

        Catch ex As Exception
            _retNames.Clear()

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf Längenschnitte in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getLaengenschnitte_Names'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        If (_retNames.Count = 0) Then
            _retNames = Nothing
        End If

        Return _retNames
    End Function
#End Region


#Region "Geländemodell"
    ''' <summary>
    ''' The active Civil document, or Nothing with a message when there is none or it cannot be
    ''' read. No caller in this class tests the result for Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getCivilDoc() As CivilDocument
        Dim _retDoc As CivilDocument = Nothing

        Try
            Dim CivilDoc As CivilDocument = CivilApplication.ActiveDocument

            If CivilDoc IsNot Nothing Then
                _retDoc = CivilDoc
            Else
                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf aktuelles Civil-Dokument in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCivilDoc'", True)
            End If

        Catch ex As Exception
            _retDoc = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf aktuelles Civil-Dokument in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCivilDoc'" & vbCrLf & ex.Message, True)
        End Try

        Return _retDoc
    End Function


    ''' <summary>
    ''' Looks up a TIN surface, or a TIN volume surface when getVolumeSurface is set, by name. With
    ''' a TrAct from the caller the surface is opened in it and stays usable while the caller keeps
    ''' it open; without one a transaction is started here and disposed in Finally before the
    ''' surface is returned.
    ''' </summary>
    Friend Shared Function ISHCT_getDgm(DgmName As String, getVolumeSurface As Boolean, Optional ByVal TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing) As Autodesk.Civil.DatabaseServices.Surface
        Dim _retDgm As Autodesk.Civil.DatabaseServices.Surface = Nothing

        Dim _TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = TrAct

        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()
            If (_TrAct Is Nothing) Then
                _TrAct = AcadDoc.TransactionManager.StartTransaction()
            End If

            If (getVolumeSurface) Then
                _retDgm = ISHCT_getDgmVolume(CivilDoc, _TrAct, DgmName)
            Else
                _retDgm = ISHCT_getDgm(CivilDoc, _TrAct, DgmName)
            End If

        Catch ex As Exception
            _retDgm = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getDgm'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct Is Nothing) Then
                If (_TrAct IsNot Nothing) Then
                    _TrAct.Dispose()
                    _TrAct = Nothing
                End If
            End If
        End Try

        Return _retDgm
    End Function


    ''' <summary>
    ''' Finds the surface named DgmName, case-insensitively, and returns it only if it is a
    ''' TinSurface. The first name match ends the search: when it is of another type a message is
    ''' shown and Nothing is returned, even if a later surface of the same name is a TIN.
    ''' </summary>
    Friend Shared Function ISHCT_getDgm(ByRef CivilDoc As CivilDocument, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, DgmName As String) As TinSurface
        Dim _retDgm As TinSurface = Nothing

        Try
            Dim postIDS As ObjectIdCollection = CivilDoc.GetSurfaceIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then
                        Dim DgmObj As Autodesk.Civil.DatabaseServices.Surface = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Surface)
                        If (DgmObj.Name.ToUpper = DgmName.ToUpper) Then
                            If (TypeOf (DgmObj) Is TinSurface) Then
                                _retDgm = CType(DgmObj, TinSurface)
                            Else
                                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("DGM '" & DgmName & "' ist kein TIN-Gelände (trianguliertes DGM)", True)
                            End If

                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retDgm = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getDgm'" & vbCrLf & ex.Message, True)
        End Try

        Return _retDgm
    End Function

    ''' <summary>
    ''' Same search as ISHCT_getDgm, but the first name match must be a TinVolumeSurface; any other
    ''' type gives a message and Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmVolume(ByRef CivilDoc As CivilDocument, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, DgmName As String) As TinVolumeSurface
        Dim _retDgm As TinVolumeSurface = Nothing

        Try
            Dim postIDS As ObjectIdCollection = CivilDoc.GetSurfaceIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then
                        Dim DgmObj As Autodesk.Civil.DatabaseServices.Surface = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Surface)
                        If (DgmObj.Name.ToUpper = DgmName.ToUpper) Then
                            If (TypeOf (DgmObj) Is TinVolumeSurface) Then
                                _retDgm = CType(DgmObj, TinVolumeSurface)
                            Else
                                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("DGM '" & DgmName & "' ist kein TIN-Mengen-Gelände (trianguliertes Mengen-DGM)", True)
                            End If

                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            _retDgm = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getDgmVolume'" & vbCrLf & ex.Message, True)
        End Try

        Return _retDgm
    End Function

    ''' <summary>
    ''' Prompts for one surface whose class is exactly TinSurface; other picks are rejected and the
    ''' prompt repeats. A cancelled or failed pick gives ObjectId.Null and a message.
    ''' </summary>
    Friend Shared Function ISHCT_selectDgmTIN(ByRef AcadDocED As Editor) As ObjectId
        Dim _retObjID As ObjectId = ObjectId.Null

        Try
            Dim DgmOption As PromptEntityOptions = New PromptEntityOptions("DGM wählen: ")
            DgmOption.SetRejectMessage("Das gewählte Element ist kein DGM-Objekt.")
            DgmOption.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)

            Dim DgmRes As PromptEntityResult = AcadDocED.GetEntity(DgmOption)
            If (DgmRes IsNot Nothing AndAlso DgmRes.Status = PromptStatus.OK AndAlso DgmRes.ObjectId.IsValid) Then
                _retObjID = DgmRes.ObjectId
            Else
                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Auswahl eines triangulierten DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_selectDgmTIN'", True)
            End If

        Catch ex As Exception
            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Auswahl eines triangulierten DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_selectDgmTIN'" & vbCrLf & ex.Message, True)
        End Try


        Return _retObjID
    End Function

    ''' <summary>
    ''' Names of the drawing's surfaces, duplicates dropped case-sensitively; with
    ''' TriangVolumeSurfacesOnly only surfaces whose IsVolumeSurface is True. A drawing without
    ''' surfaces yields an empty list; Nothing is returned only after an error.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmNames(TriangVolumeSurfacesOnly As Boolean) As List(Of String)
        Dim _retNames As New List(Of String)
        Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
            Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()


            TrAct = AcadDoc.TransactionManager.StartTransaction()

            Dim postIDS As ObjectIdCollection = CivilDoc.GetSurfaceIds()
            If (postIDS IsNot Nothing AndAlso postIDS.Count > 0) Then
                For Each cpid As ObjectId In postIDS
                    If (cpid.IsValid AndAlso Not cpid.IsErased) Then

                        Dim DgmObj As Autodesk.Civil.DatabaseServices.Surface = CType(TrAct.GetObject(cpid, OpenMode.ForRead, True, True), Autodesk.Civil.DatabaseServices.Surface)
                        If (Not TriangVolumeSurfacesOnly OrElse DgmObj.IsVolumeSurface) Then
                            If (Not _retNames.Contains(DgmObj.Name)) Then
                                _retNames.Add(item:=DgmObj.Name)
                            End If
                        End If
                    End If
                Next
            End If


        Catch ex As Exception
            _retNames = Nothing

            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler bei Zugriff auf DGM's in Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getDgmNames'" & vbCrLf & ex.Message, True)
        Finally
            If (TrAct IsNot Nothing) Then
                TrAct.Dispose()
                TrAct = Nothing
            End If
        End Try

        Return _retNames
    End Function


    ''' <summary>
    ''' Surface elevation at Pnt's XY. An elevation of exactly 0.0 counts as outside the surface
    ''' unless isZeroValid is set. Any failure, the zero case included, is rethrown as the exception
    ''' 'Punkt ausserhalb von DGM', so the function returns a real elevation or throws and never
    ''' returns Double.MinValue. A Nothing surface throws 'Kein gültiges DGM' before the lookup.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmZ(ByRef DgmSurface As Autodesk.Civil.DatabaseServices.Surface, Pnt As Point3d, isZeroValid As Boolean) As Double
        Dim _retZ As Double = Double.MinValue

        If (DgmSurface Is Nothing) Then
            Throw New Exception("Kein gültiges DGM")
        End If

        Try
            Dim _dgmZ As Double = DgmSurface.FindElevationAtXY(Pnt.X, Pnt.Y)

            If (_dgmZ <> 0.0 OrElse isZeroValid) Then
                _retZ = _dgmZ
            Else
                Throw New Exception("Punkt ausserhalb von DGM")
            End If
        Catch ex As Exception
            Throw New Exception("Punkt ausserhalb von DGM")
        End Try

        Return _retZ
    End Function

    ''' <summary>
    ''' Samples the surface elevations along Curve, which is passed by its ObjectId and so must
    ''' already be in the database. TIN and grid surfaces are handled; any other surface type
    ''' throws.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmZ(ByRef DgmSurface As Autodesk.Civil.DatabaseServices.Surface, Curve As Curve) As Point3dCollection
        Dim _retPnts As Point3dCollection = Nothing

        If (TypeOf (DgmSurface) Is TinSurface) Then
            _retPnts = CType(DgmSurface, TinSurface).SampleElevations(Curve.ObjectId)
        ElseIf (TypeOf (DgmSurface) Is GridSurface) Then
            _retPnts = CType(DgmSurface, GridSurface).SampleElevations(Curve.ObjectId)
        Else
            _retPnts = Nothing

            Throw New Exception("Ungültiger DGM-Typ: '" & DgmSurface.GetType.Name & "'.")
        End If

        Return _retPnts
    End Function

    ''' <summary>
    ''' Samples elevations between Pt1 and Pt2 on a TIN or grid surface. Unlike the curve overload,
    ''' every error, an unsupported surface type included, is swallowed and gives Nothing.
    ''' </summary>
    Friend Shared Function ISHCT_getDgmZ(ByRef DgmSurface As Autodesk.Civil.DatabaseServices.Surface, Pt1 As Point3d, Pt2 As Point3d) As Point3dCollection
        Dim _retPnts As Point3dCollection = Nothing

        Try
            If (TypeOf (DgmSurface) Is TinSurface) Then
                _retPnts = CType(DgmSurface, TinSurface).SampleElevations(Pt1, Pt2)
            ElseIf (TypeOf (DgmSurface) Is GridSurface) Then
                _retPnts = CType(DgmSurface, GridSurface).SampleElevations(Pt1, Pt2)
            Else
                _retPnts = Nothing

                Throw New Exception("Ungültiger DGM-Typ: '" & DgmSurface.GetType.Name & "'.")
            End If
        Catch ex As Exception
            _retPnts = Nothing
        End Try

        Return _retPnts
    End Function

#End Region

#Region "Mengenberechnung Boundaries (Abtrag/Auftrag)"
    ''' <summary>
    ''' For every closed lightweight polyline on PLineLayerName, computes cut, fill and net volume
    ''' of the named TIN volume surface inside that polyline alone. It then inserts BlockName at the
    ''' polyline's bounding-box centre showing the values. All existing boundaries of the surface
    ''' are removed first. The result is False when the run stopped early (no volume surface, no
    ''' usable polyline, an error while reading the polylines); the cause is messaged.
    ''' </summary>
    Friend Shared Function ISHCT_getVolume(DgmName As String, PLineLayerName As String, MsgLabel As System.Windows.Forms.ToolStripStatusLabel, BlockName As String, AttName_Abtrag As String, AttName_Auftrag As String, AttName_Netto As String, DezimalPlaces As Integer) As Boolean
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = ISHAT_AcadFunctions.ISHAT_getActiveAcadDoc
        Dim CivilDoc As CivilDocument = ISHCT_getCivilDoc()

        Dim _retOK As Boolean = True

        'get the excavated surface
        Dim ExcaSurface As Autodesk.Civil.DatabaseServices.Surface = Nothing
        ' The surface is read in DgmTrAct, which is disposed once its COM object has been taken
        ' (before the boundary calls change the surface through COM), or when the run stops.
        Dim DgmTrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = AcadDoc.TransactionManager.StartTransaction()
        ' _retOK starts True, so this first step always runs; each later step runs only while
        ' _retOK is still True.
        If (_retOK) Then
            If (MsgLabel IsNot Nothing) Then
                MsgLabel.Text = "Abfrage DGM " & DgmName
            End If

            ' DgmTrAct is passed so the surface stays open after the lookup; without it
            ' ISHCT_getDgm would dispose its own transaction before returning.
            ExcaSurface = ISHCT_getDgm(DgmName, True, DgmTrAct)

            If (ExcaSurface IsNot Nothing) Then
                If (ExcaSurface.IsVolumeSurface) Then
                    _retOK = True
                Else
                    TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Angegebenes DGM mit Name '" & DgmName & "' ist kein MengenDGM, Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCivilDoc'", True)
                    _retOK = False
                End If
            Else
                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Kein DGM mit Name '" & DgmName & "' gefunden, Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCivilDoc'", True)
                _retOK = False
            End If
        End If

        'fill with objects on layer
        Dim MySelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = Nothing
        Dim MyBorderPolylineColl As New Collection
        If (_retOK) Then
            If (MsgLabel IsNot Nothing) Then
                MsgLabel.Text = "Abfrage Polylinien"
            End If

            ' The selection holds the curves on PLineLayerName; no selection ends the run with a
            ' message.
            MySelectionSet = TORTERIO.ISHAT_AcadFunctions.ISHAT_getCurvesByLayer(AcadDoc.Editor, PLineLayerName, True)

            If (MySelectionSet IsNot Nothing) Then
                'read all polylines
                Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
                Try
                    TrAct = AcadDoc.TransactionManager.StartTransaction()

                    For Each CurveID As ObjectId In MySelectionSet.GetObjectIds()
                        Dim myPL As Autodesk.AutoCAD.DatabaseServices.Curve = CType(TrAct.GetObject(CurveID, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)

                        ' Only closed curves whose type is exactly Polyline (lightweight) are
                        ' used; closed 2D or 3D polylines and open curves are reported by handle
                        ' and skipped without stopping the run.
                        If (myPL.Closed) Then
                            If (myPL.GetType.Equals(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline))) Then
                                ' The COM entity is stored, since the COM Boundaries.Add and
                                ' GetBoundingBox calls below take it as input.
                                MyBorderPolylineColl.Add(Item:=myPL.AcadObject)
                            Else
                                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Objekt ist keine Polylinie (LW...) (Handle: &h" & Hex(myPL.Handle.Value) & ")", True)
                            End If
                        Else
                            TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Objekt kann nicht als Grenze verwendet werden (Handle: &h" & Hex(myPL.Handle.Value) & ")", True)
                        End If
                    Next

                Catch ex As Exception
                    TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Fehler beim Lesen der Polylinien, Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getVolume'" & vbCrLf & ex.Message, True)
                    _retOK = False
                Finally
                    If (TrAct IsNot Nothing) Then
                        TrAct.Dispose()
                        TrAct = Nothing
                    End If
                End Try
            Else
                TORTERIO.ISHAT_AcadFunctions.ISHAT_SendMessage("Keine Polylinien auf Layer '" & PLineLayerName & "' gefunden, Funktion 'TORTERIO_CivilTools_CivilFunctions.ISHCT_getCivilDoc'", True)
                _retOK = False
            End If

            ' The run continues only when all polylines were read and at least one usable
            ' polyline was found.
            _retOK = (_retOK AndAlso MyBorderPolylineColl.Count > 0)
        End If

        'reset Boundaries on excavated surface
        Dim myTinVolSurf As Autodesk.AECC.Interop.Land.AeccTinVolumeSurface = Nothing
        If (_retOK) Then
            If (MsgLabel IsNot Nothing) Then
                MsgLabel.Text = "Rücksetzen der Aussenkanten"
            End If

            myTinVolSurf = CType(ExcaSurface.AcadObject, Autodesk.AECC.Interop.Land.AeccTinVolumeSurface)
            DgmTrAct.Dispose()
            ' Every existing boundary is removed, always at index 0 until none is left, so the
            ' statistics later cover only the one border added at a time.
            While (myTinVolSurf.Boundaries.Count > 0)
                myTinVolSurf.Boundaries.Remove(0, Autodesk.AECC.Interop.Land.AeccDeleteDefinitionFromType.aeccDeleteDefinitionFromTypeBoth)
            End While

            ' Update recomputes the surface after the change; DoEvents lets the form repaint
            ' MsgLabel during the long run.
            myTinVolSurf.Update()
            System.Windows.Forms.Application.DoEvents()
        Else
            DgmTrAct.Dispose()
        End If

        'add boundaries (and get volume values)
        If (_retOK) Then
            Dim i As Integer = 0
            Dim acadDocCOM As Autodesk.AutoCAD.Interop.AcadDocument = ISHAT_AcadFunctions.ISHAT_getAcadDocCOM(AcadDoc)

            For Each _myPL As Autodesk.AutoCAD.Interop.Common.AcadEntity In MyBorderPolylineColl
                i += 1
                If (MsgLabel IsNot Nothing) Then
                    MsgLabel.Text = "Border " & i.ToString & " von " & MyBorderPolylineColl.Count.ToString
                End If

                'Add Border to surface
                myTinVolSurf.Boundaries.Add(_myPL, "TEMP", Autodesk.AECC.Interop.Land.AeccBoundaryType.aeccBoundaryDataClip, True, 0.001)
                myTinVolSurf.Update()
                System.Windows.Forms.Application.DoEvents()

                'get the volume
                Dim CutVolume As Double = myTinVolSurf.Statistics.CutVolume
                Dim FillVolume As Double = myTinVolSurf.Statistics.FillVolume
                Dim NetVolume As Double = myTinVolSurf.Statistics.NetVolume

                'Insert Block with Attributes showing Cut/Fill
                Dim minPt As Object = Nothing
                Dim maxPt As Object = Nothing
                _myPL.GetBoundingBox(minPt, maxPt)

                Dim ptIns(2) As Double
                ' The block goes to the centre of the polyline's bounding box with Z 0: a box from
                ' (0, 0) to (40, 10) gives (20, 5, 0).
                ptIns(0) = (CType(minPt, Double())(0) + CType(maxPt, Double())(0)) / 2.0
                ptIns(1) = (CType(minPt, Double())(1) + CType(maxPt, Double())(1)) / 2.0

                Dim myInsertBlockref As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = acadDocCOM.ModelSpace.InsertBlock(ptIns, BlockName, 1.0, 1.0, 1.0, 0.0, Reflection.Missing.Value)

                For Each AttRef As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference In CType(myInsertBlockref.GetAttributes, System.Array)
                    ' Tags are upper-cased before comparison but the given names are not, so
                    ' AttName_Abtrag, AttName_Auftrag and AttName_Netto must be passed in upper
                    ' case to match.
                    Dim AttTag As String = AttRef.TagString.ToUpper
                    If (AttTag = AttName_Abtrag) Then
                        ' Cut is written with its sign flipped, fill and net as reported;
                        ' getVolumeStr adds '+' to positive values. Example with 2 places: cut
                        ' 12.5 gives '-12.50', fill 8 gives '+8.00'.
                        AttRef.TextString = getVolumeStr(Volume:=(CutVolume * -1.0), DezimalPlaces:=DezimalPlaces)
                    ElseIf (AttTag = AttName_Auftrag) Then
                        AttRef.TextString = getVolumeStr(Volume:=FillVolume, DezimalPlaces:=DezimalPlaces)
                    ElseIf (AttTag = AttName_Netto) Then
                        AttRef.TextString = getVolumeStr(Volume:=NetVolume, DezimalPlaces:=DezimalPlaces)
                    End If
                Next

                'Remove Border
                myTinVolSurf.Boundaries.Remove(0, Autodesk.AECC.Interop.Land.AeccDeleteDefinitionFromType.aeccDeleteDefinitionFromTypeModel)

                myTinVolSurf.Update()
                System.Windows.Forms.Application.DoEvents()
            Next
        End If


        ' The final status text is set whether the run succeeded or not.
        If (MsgLabel IsNot Nothing) Then
            MsgLabel.Text = "AN_getVolume fertig"
        End If


        Return _retOK
    End Function

    ''' <summary>
    ''' Formats Volume with DezimalPlaces decimals and prefixes '+' when it is above zero: 3.456
    ''' with 2 places gives '+3.46', -3.456 gives '-3.46', 0 gives '0.00'. A tiny positive value
    ''' such as 0.001 still gets the sign, giving '+0.00'.
    ''' </summary>
    Private Shared Function getVolumeStr(ByRef Volume As Double, DezimalPlaces As Integer) As String
        Dim _retStr As String = Format(Volume, "0." & StrDup(DezimalPlaces, "0"))
        If (Volume > 0.0) Then
            _retStr = "+" & _retStr
        End If

        Return _retStr
    End Function


#End Region


#Region "PointOnSurface (toolbox)"
    Friend Shared Function ISHCT_getLineBySlope(ByRef DgmName As String, SlopePercent As Double, StartPnt As Point3d, ByRef RetPoly As Polyline3d) As Boolean
        Dim _retOK As Boolean = False

        Return _retOK
    End Function


    ''' <summary>
    ''' Traces a path across Triangles at constant Slope: it finds the triangle holding StartPnt
    ''' other than PreviousTriangle, lets it compute the next point on one of its edges, draws that
    ''' point as a DBPoint, appends it to RetPnts and recurses from there with the current triangle
    ''' excluded. The walk ends when no further triangle or no edge point is found; recursion depth
    ''' equals the number of points produced.
    ''' </summary>
    Private Shared Sub findPathBySlope(ByRef Triangles As List(Of myTriang), ByRef PreviousTriangle As myTriang, StartPnt As Point3d, Slope As Double, ByRef RetPnts As Point3dCollection)
        Dim myT As myTriang = myTriang.findTriangle(Triangles, PreviousTriangle, StartPnt)
        If (myT IsNot Nothing) Then
            Dim mintersectPnt As Point3d

            If (myT.getNextPointBySlope(StartPnt, Slope, mintersectPnt)) Then
                'erzeuge Punkte
                Dim AcadDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                ' Each point gets its own lock and committed transaction, so the points appear in
                ' the drawing one by one while the walk goes on.
                Dim AcadDocLock As DocumentLock = AcadDoc.LockDocument()

                Dim TrAct As Transaction = AcadDoc.TransactionManager.StartTransaction()


                Dim ModSp As BlockTableRecord = ISHAT_AcadFunctions.ISHAT_getModelSpace(AcadDoc.Database, TrAct, OpenMode.ForWrite)

                Dim myDBP As New DBPoint(mintersectPnt)
                myDBP.SetDatabaseDefaults()
                ModSp.AppendEntity(myDBP)
                TrAct.AddNewlyCreatedDBObject(myDBP, True)
                myDBP.Draw()

                TrAct.Commit()

                TrAct.Dispose()
                TrAct = Nothing

                AcadDocLock.Dispose()
                AcadDocLock = Nothing
                AcadDoc = Nothing

                RetPnts.Add(mintersectPnt)

                ' Excluding the triangle just left keeps the next search from returning it again
                ' for a point on its own edge.
                Call findPathBySlope(Triangles, myT, mintersectPnt, Slope, RetPnts)
            End If
        End If
    End Sub

    ''' <summary>
    ''' One corridor point to be labelled: its station, preformatted station text, code and section
    ''' name, plus the world position and block rotation derived from the baseline in the
    ''' constructor. ISHCT_getQpLabelsPK collects these first and inserts all blocks afterwards.
    ''' </summary>
    Friend Class myCorridorPnts
        Private pSta As Double
        Private pStaStr As String = ""
        Private pStationOffsetElevationToBaseline As Point3d = New Point3d()
        Private pCode As String = ""
        Private pPnt As Point3d
        Private pPntRot As Double
        Private pSectionID As String = ""


        Public Sub New(Sta As Double, StaStr As String, Code As String, SectionID As String, ByRef CalcPnt As CalculatedPoint, ByRef BaseLine As Baseline)
            pSta = Sta
            pStaStr = StaStr
            ' StationOffsetElevationToBaseline holds station in X, offset in Y (negative counts as
            ' left in isLeft) and elevation in Z; it is kept for the offset attribute and the side
            ' test.
            pStationOffsetElevationToBaseline = CalcPnt.StationOffsetElevationToBaseline

            ' The world point is converted back from that triple on the same baseline, so the
            ' block sits on the calculated point.
            pPnt = BaseLine.StationOffsetElevationToXYZ(pStationOffsetElevationToBaseline)
            ' The block is turned perpendicular to the baseline: heading east (angle 0) gives
            ' -π/2, heading north gives 0.
            pPntRot = BaseLine.DirectionAtStation(Sta).AngleOnPlane(New Plane()) - Math.PI / 2.0
            pCode = Code
            pSectionID = SectionID
        End Sub


        Friend ReadOnly Property rawStation As Double
            Get
                Return pSta
            End Get
        End Property

        ''' <summary>
        ''' An offset of exactly 0 is neither left nor right.
        ''' </summary>
        Friend ReadOnly Property isLeft As Boolean
            Get
                Return pStationOffsetElevationToBaseline.Y < 0
            End Get
        End Property

        Friend ReadOnly Property isRight As Boolean
            Get
                Return pStationOffsetElevationToBaseline.Y > 0
            End Get
        End Property

        ''' <summary>
        ''' Inserts the block at the point with its rotation and fills each attribute whose name
        ''' does not start with '&lt;'; only the first character is tested here. The block is marked
        ''' with EEDAppName so a later run can find and erase it.
        ''' </summary>
        Friend Function insertPntBlock(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                       ByRef Space As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, _
                                       ByRef BlockDef As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, _
                                       AttName_HOEHE As String, _
                                       AttDecPlaces_HOEHE As Integer, _
                                       AttName_STA As String, _
                                       AttName_DistToAlignment As String, _
                                       AttDecPlaces_DistToAlignment As Integer, _
                                       AttName_LR As String, _
                                       AttName_QPLineID As String, _
                                       AttName_Code As String, EEDAppName As String) As Boolean
            Dim _retOK As Boolean = False

            Dim myInsert As Autodesk.AutoCAD.DatabaseServices.BlockReference = ISHAT_AcadFunctions.ISHAT_insertBlockRef(TrAct, Space, BlockDef, pPnt, New Autodesk.AutoCAD.Geometry.Scale3d(1, 1, 1), pPntRot)

            If (Not AttName_Code.StartsWith("<")) Then
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_Code, pCode, False, "")
            End If

            If (Not AttName_DistToAlignment.StartsWith("<")) Then
                ' The signed offset is written: -3.456 with 2 places gives '-3.46'. CInt(Val(...))
                ' leaves the Integer count unchanged.
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_DistToAlignment, Format(pStationOffsetElevationToBaseline.Y, "0." & StrDup(CInt(Val(AttDecPlaces_DistToAlignment)), "0")), True, My.Settings.DecSeparator)
            End If

            If (Not AttName_HOEHE.StartsWith("<")) Then
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_HOEHE, Format(pPnt.Z, "0." & StrDup(CInt(Val(AttDecPlaces_HOEHE)), "0")), True, My.Settings.DecSeparator)
            End If


            If (Not AttName_LR.StartsWith("<")) Then
                ' isLeft alone decides, so a zero offset is written as 'R'.
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_LR, CStr(IIf(isLeft, "L", "R")), False, "")
            End If

            If (Not AttName_QPLineID.StartsWith("<")) Then
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_QPLineID, pSectionID, False, "")
            End If

            If (Not AttName_STA.StartsWith("<")) Then
                ' The station text was built with GetStationStringWithEquations when the point was
                ' collected.
                ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, myInsert, AttName_STA, pStaStr, True, My.Settings.DecSeparator)
            End If

            ISHAT_AcadFunctions.markObjWithEED(TrAct, myInsert, EEDAppName)

            Return _retOK
        End Function


    End Class


    ''' <summary>
    ''' Station and name of one sample line; ISHCT_getQpLabelsPK uses them to add stations to the
    ''' corridor and to match corridor stations to sections. SectionID returns the sample line name.
    ''' </summary>
    Friend Class mySection
        Private pSta As Double
        Private pSectionName As String = ""
        Private pSectionNumber As Integer


        Public Sub New(ByRef SectionLine As SampleLine)
            pSta = SectionLine.Station
            pSectionName = SectionLine.Name
        End Sub

        Friend ReadOnly Property rawStation As Double
            Get
                Return pSta
            End Get
        End Property

        Friend ReadOnly Property SectionID As String
            Get
                Return pSectionName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Pairs a curve with the breakline name it stands for.
    ''' </summary>
    Private Class myBreakLine
        Private pCurve As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
        Private pBreaklineName As String = ""

        Public Sub New(ByRef CurveObj As Autodesk.AutoCAD.DatabaseServices.Curve, BreaklineName As String)
            pCurve = CurveObj
            pBreaklineName = BreaklineName
        End Sub


        Friend ReadOnly Property CurveObj As Autodesk.AutoCAD.DatabaseServices.Curve
            Get
                Return pCurve
            End Get
        End Property

        Friend ReadOnly Property BreaklineName As String
            Get
                Return pBreaklineName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A triangle of three 3D corners for the slope walk, with a plan bounding box for a quick
    ''' reject. findTriangle tells triangles apart by pID.
    ''' </summary>
    Private Class myTriang
        Private Const Tolerance As Double = 0.0001
        Private pID As Integer = -1
        Private pExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
        Private pPnt1 As Point3d
        Private pPnt2 As Point3d
        Private pPnt3 As Point3d

        Private Shared LastID As Integer = 0


        Public Sub New(X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double, X3 As Double, Y3 As Double, Z3 As Double)

            ' pID takes the current LastID and the counter advances; LastID is shared by all
            ' triangles and only rises, so the first triangle gets 0 and later ones keep counting
            ' across all instances.
            pID = LastID
            LastID += 1

            pPnt1 = New Point3d(X1, Y1, Z1)
            pPnt2 = New Point3d(X2, Y2, Z2)
            pPnt3 = New Point3d(X3, Y3, Z3)

            ' The extents start as the single corner pPnt1 and grow to enclose the other two.
            pExt = New Extents3d(pPnt1, pPnt1)
            pExt.AddPoint(pPnt2)
            pExt.AddPoint(pPnt3)
        End Sub


        ''' <summary>
        ''' True when Pnt's XY lies inside the triangle: a bounding-box test, bounds included,
        ''' rejects far points cheaply before the angle test.
        ''' </summary>
        Public Function isPointInside2D(ByRef Pnt As Point3d) As Boolean
            Dim _retOK As Boolean = False

            'First do simple bounding-box test
            If (Pnt.X >= pExt.MinPoint.X AndAlso Pnt.Y >= pExt.MinPoint.Y AndAlso Pnt.X <= pExt.MaxPoint.X AndAlso Pnt.Y <= pExt.MaxPoint.Y) Then
                If (isPointInside2D_detail(Pnt)) Then
                    _retOK = True
                End If
            End If

            Return _retOK
        End Function


        Private Function isPointOnEdge2D(ByRef Pnt As Point3d) As Integer
            Dim _retEdge As Integer = 0 '0/1/2/3

            ' Returns 1 for the edge between corners 1-2, 2 for 2-3, 3 for 3-1, and 0 otherwise.
            ' The test compares the ratios dX/dY exactly, with no tolerance, for the line through
            ' the two corners; the point must also lie between them (the plan vectors from it to
            ' both corners point apart), so a point on the line's extension is not on the edge.
            If ((Pnt.X - pPnt1.X) / (Pnt.Y - pPnt1.Y) = (pPnt2.X - pPnt1.X) / (pPnt2.Y - pPnt1.Y) AndAlso (Pnt.X - pPnt1.X) * (Pnt.X - pPnt2.X) + (Pnt.Y - pPnt1.Y) * (Pnt.Y - pPnt2.Y) <= 0) Then
                _retEdge = 1
            ElseIf ((Pnt.X - pPnt2.X) / (Pnt.Y - pPnt2.Y) = (pPnt3.X - pPnt2.X) / (pPnt3.Y - pPnt2.Y) AndAlso (Pnt.X - pPnt2.X) * (Pnt.X - pPnt3.X) + (Pnt.Y - pPnt2.Y) * (Pnt.Y - pPnt3.Y) <= 0) Then
                _retEdge = 2
            ElseIf ((Pnt.X - pPnt3.X) / (Pnt.Y - pPnt3.Y) = (pPnt1.X - pPnt3.X) / (pPnt1.Y - pPnt3.Y) AndAlso (Pnt.X - pPnt3.X) * (Pnt.X - pPnt1.X) + (Pnt.Y - pPnt3.Y) * (Pnt.Y - pPnt1.Y) <= 0) Then
                _retEdge = 3
            End If

            Return _retEdge
        End Function

        ''' <summary>
        ''' Winding test: the signed angle turned while looking from Pnt to corners 1, 2, 3 and back
        ''' to 1 adds up to one full turn (±2π, sign by corner order) inside and to 0 outside; after
        ''' dividing by 2π, a value within Tolerance of ±1 means inside. Example: triangle (0,0),
        ''' (4,0), (0,4) and point (1,1) give steps of -116.57°, -126.87° and -116.57°, sum -360°,
        ''' so -1 and inside.
        ''' </summary>
        Private Function isPointInside2D_detail(ByRef Pnt As Point3d) As Boolean
            Dim _retOK As Boolean = False


            Dim Summe2PI As Double = 0.0

            Dim oldDir As Double = 0.0
            Dim newDir As Double = getAngle(Pnt, pPnt1)



            'Pnt1...
            oldDir = newDir
            newDir = getAngle(Pnt, pPnt2)
            Summe2PI += getAngleDiff(newDir, oldDir)

            'Pnt2...
            oldDir = newDir
            newDir = getAngle(Pnt, pPnt3)
            Summe2PI += getAngleDiff(newDir, oldDir)

            'Pnt3...
            oldDir = newDir
            newDir = getAngle(Pnt, pPnt1)
            Summe2PI += getAngleDiff(newDir, oldDir)

            Summe2PI /= (2 * Math.PI)


            If (Math.Abs(Math.Abs(Summe2PI) - 1.0) < Tolerance) Then
                _retOK = True
            Else
                _retOK = False
            End If

            Return _retOK
        End Function

        ''' <summary>
        ''' Direction from Pnt1 to Pnt2 in the XY plane, counter-clockwise from the +X axis, brought
        ''' into 0 to 2π. Example: a step of (-1, -1) gives atan(1) = π/4, then π - π/4 = 3π/4 for
        ''' negative X, -3π/4 for negative Y, and finally 5π/4. Coincident points give 0.
        ''' </summary>
        Private Shared Function getAngle(Pnt1 As Point3d, Pnt2 As Point3d) As Double
            Dim d_x As Double = Pnt2.X - Pnt1.X
            Dim d_y As Double = Pnt2.Y - Pnt1.Y

            Dim dph As Double

            If (d_y <> 0) Then
                Dim phi As Double = 0

                If (d_x = 0) Then
                    ' Straight up gives π/2, straight down -π/2 (3π/2 below), as d_y < 0 does
                    ' for the other directions.
                    phi = Math.Sign(d_y) * Math.PI / 2
                Else
                    phi = Math.Atan(Math.Abs(d_y / d_x))
                    If (d_x < 0) Then
                        phi = Math.PI - phi
                    End If

                    If (d_y < 0) Then
                        phi = -phi
                    End If
                End If

                dph = phi
            Else
                If (d_x < 0) Then
                    dph = Math.PI
                Else
                    dph = 0
                End If
            End If

            While (dph < 0)
                dph += (2 * Math.PI)
            End While

            While (dph > (2 * Math.PI))
                dph -= (2 * Math.PI)
            End While
            Return dph
        End Function

        ''' <summary>
        ''' Brings both angles into 0 to 2π and returns Ang2 - Ang1 wrapped into -π to π, the
        ''' shorter signed turn: Ang1 = 350° and Ang2 = 10° give -340°, wrapped to +20°.
        ''' </summary>
        Private Shared Function getAngleDiff(Ang1 As Double, Ang2 As Double) As Double
            Dim d_x As Double = 2 * Math.PI

            While (Ang1 < 0)
                Ang1 += d_x
            End While

            While (Ang1 > d_x)
                Ang1 -= d_x
            End While

            While (Ang2 < 0)
                Ang2 += d_x
            End While

            While (Ang2 > d_x)
                Ang2 -= d_x
            End While

            d_x = Ang2 - Ang1

            If (d_x < -Math.PI) Then
                d_x += (2 * Math.PI)
            End If

            If (d_x > Math.PI) Then
                d_x -= (2 * Math.PI)
            End If

            Return d_x
        End Function


        ''' <summary>
        ''' Looks for a point on an edge of this triangle where the value getSlope measures from
        ''' StartPnt equals Slope. Edges 1-2, 2-3 and 3-1 are tried in that order, skipping the edge
        ''' StartPnt lies on, and the first edge whose corner values bracket Slope is used. The
        ''' point is interpolated from the lower-valued corner with factor (max - Slope) / (max -
        ''' min): corner values 4 and 2 with Slope 3 give 0.5, the edge midpoint, Z included.
        ''' Returns False when no edge brackets Slope.
        ''' </summary>
        Public Function getNextPointBySlope(ByRef StartPnt As Point3d, Slope As Double, ByRef ResultPnt As Point3d) As Boolean
            Dim _retOK As Boolean = False

            Dim mySP1 As Double = getSlope(StartPnt, pPnt1)
            Dim mySP2 As Double = getSlope(StartPnt, pPnt2)
            Dim mySP3 As Double = getSlope(StartPnt, pPnt3)

            Dim myEdge As Integer = isPointOnEdge2D(StartPnt)

            Dim pv_pnt_max_slope As Point3d
            Dim pv_pnt_min_slope As Point3d
            Dim pv_max_slope As Double
            Dim pv_min_slope As Double

            Dim isOK As Boolean = True
            If (myEdge <> 1 AndAlso (mySP1 >= Slope AndAlso mySP2 <= Slope)) Then
                pv_pnt_max_slope = pPnt1
                pv_pnt_min_slope = pPnt2
                pv_max_slope = mySP1
                pv_min_slope = mySP2
            ElseIf (myEdge <> 1 AndAlso (mySP1 <= Slope AndAlso mySP2 >= Slope)) Then
                pv_pnt_max_slope = pPnt2
                pv_pnt_min_slope = pPnt1
                pv_max_slope = mySP2
                pv_min_slope = mySP1
            ElseIf (myEdge <> 2 AndAlso (mySP2 >= Slope AndAlso mySP3 <= Slope)) Then
                pv_pnt_max_slope = pPnt2
                pv_pnt_min_slope = pPnt3
                pv_max_slope = mySP2
                pv_min_slope = mySP3
            ElseIf (myEdge <> 2 AndAlso (mySP2 <= Slope AndAlso mySP3 >= Slope)) Then
                pv_pnt_max_slope = pPnt3
                pv_pnt_min_slope = pPnt2
                pv_max_slope = mySP3
                pv_min_slope = mySP2
            ElseIf (myEdge <> 3 AndAlso (mySP3 >= Slope AndAlso mySP1 <= Slope)) Then
                pv_pnt_max_slope = pPnt3
                pv_pnt_min_slope = pPnt1
                pv_max_slope = mySP3
                pv_min_slope = mySP1
            ElseIf (myEdge <> 3 AndAlso (mySP3 <= Slope AndAlso mySP1 >= Slope)) Then
                pv_pnt_max_slope = pPnt1
                pv_pnt_min_slope = pPnt3
                pv_max_slope = mySP1
                pv_min_slope = mySP3
            Else
                isOK = False
            End If

            If (isOK) Then
                Dim pv_delta_slope As Double = pv_max_slope - pv_min_slope
                Dim pv_delta_pnts As Double = New Point2d(pv_pnt_min_slope.X, pv_pnt_min_slope.Y).GetDistanceTo(New Point2d(pv_pnt_max_slope.X, pv_pnt_max_slope.Y))
                Dim pv_delta_slope2 As Double = pv_max_slope - Slope
                Dim pv_delta_pnts2 As Double = pv_delta_slope2 * (pv_delta_pnts / pv_delta_slope)

                Dim pv_faktor As Double = pv_delta_pnts2 / pv_delta_pnts

                ResultPnt = New Point3d(pv_pnt_min_slope.X + (pv_pnt_max_slope.X - pv_pnt_min_slope.X) * pv_faktor, _
                                        pv_pnt_min_slope.Y + (pv_pnt_max_slope.Y - pv_pnt_min_slope.Y) * pv_faktor, _
                                        pv_pnt_min_slope.Z + (pv_pnt_max_slope.Z - pv_pnt_min_slope.Z) * pv_faktor)

                _retOK = True
            End If


            Return _retOK
        End Function

        ''' <summary>
        ''' Plan distance from Pnt to DestPnt divided by the height difference: 10 over a rise of 2
        ''' gives 5, over a fall of 2 gives -5. Equal heights give 0, and points coincident in plan
        ''' give Double.MaxValue.
        ''' </summary>
        Friend Shared Function getSlope(Pnt As Point3d, DestPnt As Point3d) As Double
            Dim myS As Double = Double.MaxValue
            Dim myD As Double = New Point2d(Pnt.X, Pnt.Y).GetDistanceTo(New Point2d(DestPnt.X, DestPnt.Y))
            If (myD > 0) Then
                If (DestPnt.Z - Pnt.Z = 0) Then
                    myS = 0
                Else
                    myS = myD / (DestPnt.Z - Pnt.Z)
                End If
            End If

            Return myS
        End Function

        ''' <summary>
        ''' Returns the first triangle other than NotThisTriangle that has Pnt on one of its edges
        ''' or inside it, or Nothing. Triangles are told apart only by pID. The edge test runs
        ''' first, so a point on a shared edge goes to whichever triangle comes first in the list.
        ''' </summary>
        Friend Shared Function findTriangle(ByRef Triangles As List(Of myTriang), ByRef NotThisTriangle As myTriang, ByRef Pnt As Point3d) As myTriang
            Dim mytri As myTriang = Nothing

            For Each pvtriang As myTriang In Triangles
                If (NotThisTriangle Is Nothing OrElse pvtriang.pID <> NotThisTriangle.pID) Then
                    If (pvtriang.isPointOnEdge2D(Pnt) > 0) Then
                        mytri = pvtriang
                        Exit For
                    End If

                    If (pvtriang.isPointInside2D(Pnt)) Then
                        mytri = pvtriang
                        Exit For
                    End If
                End If
            Next

            Return mytri
        End Function

    End Class

#End Region

End Class
