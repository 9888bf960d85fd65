' Writes and reads result values (border lengths and start/end points) as attributes on the base
' block reference named by pBlRefID, exposes that block's settings as property-grid properties,
' and supplies shared helpers that pick base blocks and attach extended data to result entities.
' Instance methods open the block through the caller's transaction, so they must run inside an
' active transaction on that block's drawing. Numbers are formatted with a period before they go
' to ISHAT_setBlockAttValue, and reading turns commas into periods before Val, which only accepts
' a period. On an item built by getBaseItemWithDefaults, each accepted property change is also
' saved to the user settings. addEEDSettingsBasic registers the application names that the two
' XData writers use.
Option Explicit On
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal.Utils
Imports TORTERIO.ISHCT_Matten2.myBaseBlockInfo

Partial Public Class ISHCT_Matten2
    Partial Friend Class myBaseBlockInfo


        ''' <summary>
        ''' Stores the right-hand border result: the length of Curve (distance from its start to
        ''' EndParam) and its start and end points, each in its own attribute of the base block.
        ''' Example: a curve 12.345 units long gives "12.35", or "12,35" under a comma culture,
        ''' which the Replace turns into "12.35". The reference is opened for read here and handed
        ''' with the transaction to ISHAT_setBlockAttValue.
        ''' </summary>
        Public Sub setAttsToBlock_ResultBorderLenR(ByRef TrAct As Transaction, ByRef Curve As Curve)
            ' die Werte in den BauBlockRef Block eintragen
            Dim BaseBlockRef As BlockReference
            ' pBlRefID must identify a BlockReference in the transaction's database; GetObject
            ' throws for an invalid or erased id, and the implicit cast fails if the id belongs to
            ' another entity type.
            BaseBlockRef = TrAct.GetObject(pBlRefID, OpenMode.ForRead)

            ' GetDistanceAtParameter at EndParam is the curve's full length along itself in
            ' drawing units; Format follows the current culture, hence the comma-to-period
            ' Replace.
            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENLR, Format(Curve.GetDistanceAtParameter(Curve.EndParam), "#0.00").Replace(",", "."),
                                           True, My.Settings.DecSeparator)

            ' Points are stored to three decimals as "x;y;z" (see getPointAsString), so the start
            ' and end of the border can be read back from the attribute text.
            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_PNTSR, getPointAsString(Curve.StartPoint, "#0.000"),
                                           True, My.Settings.DecSeparator)

            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_PNTER, getPointAsString(Curve.EndPoint, "#0.000"),
                                           True, My.Settings.DecSeparator)

        End Sub

        ''' <summary>
        ''' Left-hand twin of setAttsToBlock_ResultBorderLenR with the same steps, writing to the
        ''' ...L attributes instead, so any change to the formatting should be made in both methods.
        ''' </summary>
        Public Sub setAttsToBlock_ResultBorderLenL(ByRef TrAct As Transaction, ByRef Curve As Curve)
            ' die Werte in den BauBlockRef Block eintragen
            Dim BaseBlockRef As BlockReference
            BaseBlockRef = TrAct.GetObject(pBlRefID, OpenMode.ForRead)

            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENLL, Format(Curve.GetDistanceAtParameter(Curve.EndParam), "#0.00").Replace(",", "."),
                                           True, My.Settings.DecSeparator)

            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_PNTSL, getPointAsString(Curve.StartPoint, "#0.000"),
                                           True, My.Settings.DecSeparator)

            ISHAT_setBlockAttValue(TrAct, BaseBlockRef, AttName_RES_PNTEL, getPointAsString(Curve.EndPoint, "#0.000"),
                                           True, My.Settings.DecSeparator)

        End Sub

        ''' <summary>
        ''' Reads back the center result length. Val accepts only a period as decimal point and
        ''' stops at the first character it cannot parse, so "12,50" becomes "12.50" and gives 12.5,
        ''' while an empty or non-numeric value gives 0.
        ''' </summary>
        Public Function getAttsFromBlock_ResultBorderLenC(ByRef TrAct As Transaction) As Double
            ' die Werte aus dem BauBlockRef Block auslesen
            Dim BaseBlockRef As BlockReference

            BaseBlockRef = TrAct.GetObject(pBlRefID, OpenMode.ForRead)

            getAttsFromBlock_ResultBorderLenC = Val(ISHAT_getBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENC).Replace(",", "."))
        End Function

        ''' <summary>
        ''' Returns the largest of the center, left and right result lengths stored on the base
        ''' block. Example: C "10.5", L "12,2" and R "11" parse to 10.5, 12.2 and 11, so 12.2 is
        ''' returned. An empty value reads as 0 through Val, so it never beats a positive length,
        ''' and if all three are empty the result is 0.
        ''' </summary>
        Public Function getAttsFromBlock_ResultLengthMax(ByRef TrAct As Transaction) As Double

            Dim ResLenMax As Double
            Dim BaseBlockRef As BlockReference
            Dim SubResLenC As Double
            Dim SubResLenL As Double
            Dim SubResLenR As Double

            BaseBlockRef = TrAct.GetObject(pBlRefID, OpenMode.ForRead)

            SubResLenC = Val(ISHAT_getBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENC).Replace(",", "."))
            SubResLenL = Val(ISHAT_getBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENLL).Replace(",", "."))
            SubResLenR = Val(ISHAT_getBlockAttValue(TrAct, BaseBlockRef, AttName_RES_LENLR).Replace(",", "."))

            ' Starts from the center value and replaces it only with a strictly larger side value.
            ResLenMax = SubResLenC
            If SubResLenL > ResLenMax Then ResLenMax = SubResLenL
            If SubResLenR > ResLenMax Then ResLenMax = SubResLenR

            getAttsFromBlock_ResultLengthMax = ResLenMax
        End Function

        Public Function getPointAtSta_BasedOnMaxLen(ByRef TrAct As Transaction) As Point3d
            Return New Point3d()
        End Function

        ''' <summary>
        ''' Formats X, Y and Z each with FormatStr, turns any comma into a period and joins them
        ''' with semicolons. Example: (1.5, 2, -0.25) with "#0.000" gives "1.500;2.000;-0.250".
        ''' </summary>
        Public Shared Function getPointAsString(Pnt As Point3d, FormatStr As String) As String
            Dim AttValString_X As String, AttValString_Y As String, AttValString_z As String

            AttValString_X = Format(Pnt.X, FormatStr)
            AttValString_Y = Format(Pnt.Y, FormatStr)
            AttValString_z = Format(Pnt.Z, FormatStr)

            getPointAsString = AttValString_X.Replace(",", ".") & ";" & AttValString_Y.Replace(",", ".") & ";" & AttValString_z.Replace(",", ".")
        End Function

        ''' <summary>
        ''' Copies the user-editable settings from SourceItem through the public property setters,
        ''' not the backing fields, so the same checks apply: a value a setter refuses (a negative
        ''' offset, or a MinLen2DForward of 0) brings up a message box and leaves this item's value
        ''' unchanged. If this item has pIsDefaultSetting set, each accepted value is also saved to
        ''' the user settings. The block id and insertion point are not copied, so the target keeps
        ''' its own block. ret is never changed, so the result is always True.
        ''' </summary>
        Public Function copyValues(ByRef SourceItem As myBaseBlockInfo) As Boolean
            Dim ret As Boolean = True

            'pDirectionType
            Me.DirectionType = SourceItem.DirectionType

            'pOffsetR
            Me.OffSetR = SourceItem.OffSetR

            'pOffsetL
            Me.OffSetL = SourceItem.OffSetL

            'pMinLen2DForward
            Me.MinLen2DForward = SourceItem.MinLen2DForward

            'pMaxLen3DForward
            Me.MaxLen3DForward = SourceItem.MaxLen3DForward

            'pMinLen2DBackwards
            Me.MinLen2DBackwards = SourceItem.MinLen2DBackwards

            'pMaxLen3DBackwards
            Me.MaxLen3DBackwards = SourceItem.MaxLen3DBackwards

            'pExtendAtBlock
            Me.ExtendAtBlock = SourceItem.ExtendAtBlock

            'pMat
            Me.Material = SourceItem.Material

            Return ret
        End Function

        ''' <summary>
        ''' Einfügepunkt des Basisblocks
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property Pnt3D As Point3d
            Get
                Return pPnt3D
            End Get
        End Property

        ''' <summary>
        ''' Einfügepunkt des Basisblocks auf Z=0
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property PntZ0 As Point3d
            Get
                ' Only Z is dropped; for example (100, 200, 35.2) becomes (100, 200, 0).
                Return New Point3d(pPnt3D.X, pPnt3D.Y, 0.0)
            End Get
        End Property


        ''' <summary>
        ''' The type converter supplies the choices shown in the property grid. Unlike the other
        ''' settings, a new material is not written to the user defaults, and no value is refused.
        ''' </summary>
        <System.ComponentModel.DisplayName("Material")>
        <System.ComponentModel.Description("Materialdefinition (in ASCII-Datei festgelegt, gespeichert in Verzeichnis ....TORTERIOAcadAppsBaseNET\TORTERIO_CivilTools\MatDef\*.csv)")>
        <System.ComponentModel.TypeConverterAttribute(GetType(TORTERIO_CivilTools_Matten_Material.MatDefsConverter))>
        Public Property Material As TORTERIO_CivilTools_Matten_Material
            Get
                Return pMat
            End Get
            Set(Value As TORTERIO_CivilTools_Matten_Material)
                Debug.Print("")
                ' neu setzen
                pMat = Value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Ausrollung Typ")>
        <System.ComponentModel.Description("Ausrollung Typ, 'GE' für gerade entlang Blockrichtung, 'PL' entlang von Polylinie (Block muss am Startpunkt der Polylinie liegen), 'KD' für Knick an Dreieckskante (nur in Befehl TORTERIO_Matte01 unterstützt).")>
        <System.ComponentModel.TypeConverterAttribute(GetType(DirectionTypeConverter))>
        Public Property DirectionType As String
            Get
                Return pDirectionType
            End Get
            Set(Value As String)
                ' Any string is stored without checking it against the converter's choices. On the
                ' defaults item the value is saved at once, so every edit in the grid becomes the
                ' next default.
                pDirectionType = Value
                ' ggfs. DEFAULT-Werte speichern
                If pIsDefaultSetting Then
                    My.Settings.Matten_BaseBlockDefaults_DirectionType = Value
                    My.Settings.Save()
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Bahnbreite rechts")>
        <System.ComponentModel.Description("Abstand Achse zu Rand-rechts.")>
        Public Property OffSetR As Double
            Get
                Return pOffsetR
            End Get
            Set(Value As Double)
                ' A negative width is refused with a message box and the old value stays; zero is
                ' allowed. Accepted values are saved as defaults only on the defaults item.
                If Value >= 0.0 Then
                    pOffsetR = Value
                    ' ggfs. DEFAULT-Werte speichern
                    If pIsDefaultSetting Then
                        My.Settings.Matten_BaseBlockDefaults_OffsetR = Value
                        My.Settings.Save()
                    End If
                Else
                    MsgBox("Bahnbreite rechts muss >= 0.00 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Bahnbreite links")>
        <System.ComponentModel.Description("Abstand Achse zu Rand-links.")>
        Public Property OffSetL As Double
            Get
                Return pOffsetL
            End Get
            Set(Value As Double)
                ' Same rule as OffSetR: zero is allowed, and a negative value is refused with a
                ' message and ignored.
                If Value >= 0.0 Then
                    pOffsetL = Value
                    ' ggfs. DEFAULT-Werte speichern
                    If pIsDefaultSetting Then
                        My.Settings.Matten_BaseBlockDefaults_OffsetL = Value
                        My.Settings.Save()
                    End If
                Else
                    MsgBox("Bahnbreite links muss >= 0.00 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Länge min. vorwärts (2D)")>
        <System.ComponentModel.Description("Mindestlänge (2D) der Ausrollung (vorwärts) bevor auf Abbruchbedingung (kreuzende Polyline/Spline als Endmarkierung) geprüft wird.")>
        Public Property MinLen2DForward As Double
            Get
                Return pMinLen2DForward
            End Get
            Set(Value As Double)
                ' Stricter than the other lengths: the value must be greater than 0, so 0 is
                ' refused as well, and a refused value leaves the old one in place.
                If Value > 0 Then
                    pMinLen2DForward = Value
                    ' ggfs. DEFAULT-Werte speichern
                    If pIsDefaultSetting Then
                        My.Settings.Matten_BaseBlockProps_MinLen2DForward = Value
                        My.Settings.Save()
                    End If
                Else
                    MsgBox("Länge min. muss > 0.00 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Länge max. vorwärts (3D)")>
        <System.ComponentModel.Description("Maximale Länge der Ausrollung (vorwärts) bevor automatisch gestoppt wird, <=0 bedeutet kein Ende, also bis zum DGM-Rand.")>
        Public Property MaxLen3DForward As Double
            Get
                Return pMaxLen3DForward
            End Get
            Set(Value As Double)
                ' No range check: any value is stored, including 0 and negatives, which the
                ' description above reads as no upper limit.
                pMaxLen3DForward = Value
                ' ggfs. DEFAULT-Werte speichern
                If pIsDefaultSetting Then
                    My.Settings.Matten_BaseBlockProps_MaxLen3DForward = Value
                    My.Settings.Save()
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Länge min. rückwärts (2D)")>
        <System.ComponentModel.Description("Mindestlänge (2D) der Ausrollung (rückwärts) bevor auf Abbruchbedingung (kreuzende Polyline/Spline als Endmarkierung) geprüft wird. Bei Wert 0.00 wird nicht zurückgerollt.")>
        Public Property MinLen2DBackwards As Double
            Get
                Return pMinLen2DBackwards
            End Get
            Set(Value As Double)
                ' Zero is accepted (the description uses it to switch off rolling backwards); only
                ' negatives are refused.
                If Value >= 0 Then
                    pMinLen2DBackwards = Value
                    ' ggfs. DEFAULT-Werte speichern
                    If pIsDefaultSetting Then
                        My.Settings.Matten_BaseBlockProps_MinLen2DBackwards = Value
                        My.Settings.Save()
                    End If
                Else
                    MsgBox("Länge min. muss >= 0.00 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Länge max. rückwärts (3D)")>
        <System.ComponentModel.Description("Maximale Länge der Ausrollung (rückwärts) bevor automatisch gestoppt wird, <=0 bedeutet kein Ende, also bis zum DGM-Rand.")>
        Public Property MaxLen3DBackwards As Double
            Get
                Return pMaxLen3DBackwards
            End Get
            Set(Value As Double)
                ' Like MaxLen3DForward, stored without a range check.
                pMaxLen3DBackwards = Value
                ' ggfs. DEFAULT-Werte speichern
                If pIsDefaultSetting Then
                    My.Settings.Matten_BaseBlockProps_MaxLen3DBackwards = Value
                    My.Settings.Save()
                End If
            End Set
        End Property


        <System.ComponentModel.DisplayName("Knick-Verlängerung")>
        <System.ComponentModel.Description("Trifft die Ausrollung auf einen Basisblock (neuer Rollen-Start), wird die aktuelle Ausrollung für Überlappung noch um diesen Wert verlängert.")>
        Public Property ExtendAtBlock As Double
            Get
                Return pExtendAtBlock
            End Get
            Set(Value As Double)
                ' Zero means no extra length; negatives are refused with a message and the old
                ' value stays.
                If Value >= 0 Then
                    pExtendAtBlock = Value
                    ' ggfs. DEFAULT-Werte speichern
                    If pIsDefaultSetting Then
                        My.Settings.Matten_BaseBlockProps_ExtendAtBlock = Value
                        My.Settings.Save()
                    End If
                Else
                    MsgBox("Knick-Verlängerung muss >= 0.00 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Copies each attribute's text from SourceBlRef into the attribute with the same tag on
        ''' DestBlRef, one tag at a time, through ISHAT_setBlockAttValue called with False and an
        ''' empty separator. A Nothing source, or one without attributes, skips the copy, but the ID
        ''' step still runs when addID is True. Source attributes are only read, so the source block
        ''' is left unchanged.
        ''' </summary>
        Public Shared Sub BaseBlockCopyAttributes(ByRef TrAct As Transaction, ByRef SourceBlRef As BlockReference, ByRef DestBlRef As BlockReference, addID As Boolean)

            Dim ObjIDAttDef As ObjectId
            Dim AttRef As AttributeReference

            If Not (SourceBlRef Is Nothing) Then
                If Not (SourceBlRef.AttributeCollection Is Nothing) Then
                    If SourceBlRef.AttributeCollection.Count > 0 Then
                        'Für jedes Attribut
                        For Each ObjIDAttDef In SourceBlRef.AttributeCollection
                            ' The collection holds ObjectIds, so each AttributeReference has to be
                            ' opened through the same transaction before its Tag and TextString
                            ' can be read.
                            AttRef = TrAct.GetObject(ObjIDAttDef, OpenMode.ForRead)
                            'Wert eintragen
                            ISHAT_setBlockAttValue(TrAct, DestBlRef, AttRef.Tag, AttRef.TextString, False, "")
                        Next
                    End If
                End If
            End If

            ' Runs after the copy loop, so the copied values are already in place when
            ' setAttToBlock_ID is called.
            If addID Then
                setAttToBlock_ID(TrAct, DestBlRef, True)
            End If

        End Sub

        ''' <summary>
        ''' Builds an item preloaded from the saved user defaults. pIsDefaultSetting is set only
        ''' after the seven assignments, so loading the values does not write each one straight back
        ''' to the settings; after that, every accepted edit on this item is saved. A saved value a
        ''' setter refuses, such as a MinLen2DForward of 0, brings up a message box and leaves that
        ''' field as the constructor left it.
        ''' </summary>
        Public Shared Function getBaseItemWithDefaults() As myBaseBlockInfo
            Dim ret As myBaseBlockInfo = New myBaseBlockInfo()
            ret.DirectionType = My.Settings.Matten_BaseBlockDefaults_DirectionType
            ret.OffSetR = My.Settings.Matten_BaseBlockDefaults_OffsetR
            ret.OffSetL = My.Settings.Matten_BaseBlockDefaults_OffsetL
            ret.MinLen2DForward = My.Settings.Matten_BaseBlockProps_MinLen2DForward
            ret.MaxLen3DForward = My.Settings.Matten_BaseBlockProps_MaxLen3DForward
            ret.MinLen2DBackwards = My.Settings.Matten_BaseBlockProps_MinLen2DBackwards
            ret.MaxLen3DBackwards = My.Settings.Matten_BaseBlockProps_MaxLen3DBackwards
            ret.pIsDefaultSetting = True
            Return ret
        End Function


        ''' <summary>
        ''' einen einzigen Basisblock auswählen (kann auch ein verbundener Folgeblock sein)
        ''' </summary>
        ''' <param name="AcadDoc"></param>
        ''' <param name="TrAct"></param>
        ''' <param name="acceptBahnBlRef">Destination-Block akzeptieren?</param>
        ''' <returns>Nothing (bei Abbruch, keine entsprechende Auswahl getroffen), ansonsten der ausgewählte Basis-Item</returns>
        ''' <remarks></remarks>
        Friend Shared Function selectSingleBaseBlock(ByRef AcadDoc As Document,
                                                     ByRef TrAct As Transaction, Optional acceptBahnBlRef As Boolean = False) As ISHCT_Matten2.myBaseBlockInfo
            ' Uses the pickfirst set first and prompts only when that yields no usable item.
            ' Either way it accepts a reference whose block name matches
            ' Matten_BaseBlockProps_Blockname, ignoring case, or, when acceptBahnBlRef is True, a
            ' block whose name starts with Matten_DestBlockNamePrefix; for that block the base
            ' block is looked up by the hex handle in its name. A match is wrapped in a new
            ' myBaseBlockInfo; Nothing means the user cancelled or picked nothing suitable.
            Dim PromptResult_Selection As PromptSelectionResult
            Dim ID_BaseBlRef As ObjectId
            Dim BaseBlRef As BlockReference
            Dim tmpItem As ISHCT_Matten2.myBaseBlockInfo = Nothing

            ' Gives the drawing view the focus before SelectImplied and GetEntity run, so the user
            ' can pick straight away.
            SetFocusToDwgView()

            ' zuerst mal vorhandene Auswahl versuchen
            PromptResult_Selection = AcadDoc.Editor.SelectImplied
            If Not (PromptResult_Selection Is Nothing) Then
                If PromptResult_Selection.Status = PromptStatus.OK Then
                    ' The pickfirst set is used only if it holds exactly one object; with two or
                    ' more, the method goes on to the prompt.
                    If PromptResult_Selection.Value.Count = 1 Then
                        ' das einzelne Objekt nehmen
                        ID_BaseBlRef = PromptResult_Selection.Value.Item(0).ObjectId
                        ' Checking the DXF class name "INSERT" on the ObjectId rules out other
                        ' entity types before anything is opened; proxy references are then
                        ' skipped.
                        If ID_BaseBlRef.IsValid AndAlso Not (ID_BaseBlRef.IsErased) AndAlso ID_BaseBlRef.ObjectClass.DxfName = "INSERT" Then
                            BaseBlRef = TryCast(TrAct.GetObject(ID_BaseBlRef, OpenMode.ForRead), BlockReference)
                            If Not (BaseBlRef Is Nothing) AndAlso Not (BaseBlRef.IsAProxy) Then
                                If BaseBlRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                                    'den Block in Liste ablegen --- ???? Klonscheiss mit Fehlermeldung ???
                                    tmpItem = New ISHCT_Matten2.myBaseBlockInfo(TrAct, BaseBlRef, Nothing)
                                Else
                                    If acceptBahnBlRef Then
                                        ' Bahnblock akzeptieren
                                        If BaseBlRef.Name.ToUpper() Like My.Settings.Matten_DestBlockNamePrefix.ToUpper() & "*" Then
                                            ' VBlockHandle aus Bahnblock extrahieren
                                            Try
                                                ' Mid is 1-based, so starting at the prefix's length
                                                ' begins at the prefix's last character. Split then
                                                ' puts that character, plus anything up to the first
                                                ' underscore, in element 0 and the handle text in
                                                ' element 1. Example: a name made of the prefix
                                                ' followed by "_1F_2" gives a string that starts
                                                ' with the prefix's last character followed by
                                                ' "_1F_2", so subParts(1) is "1F", read as hex 31.
                                                Dim subPrefix As String = Mid(BaseBlRef.Name, My.Settings.Matten_DestBlockNamePrefix.Length)
                                                Dim subParts() As String = subPrefix.Split("_"c)
                                                Dim strHandleBaseBlock As String = subParts(1)
                                                ' CLng on "&h" plus the text parses it as
                                                ' hexadecimal; a name with no second part, or with
                                                ' text that is not hex, throws, and the Catch below
                                                ' turns that into Nothing.
                                                Dim BaseBlHandle As Handle = New Handle(CLng("&h" & subParts(1)))
                                                ' GetObjectId with False does not create an id for
                                                ' an unknown handle and throws instead; CType also
                                                ' throws if the handle belongs to something other
                                                ' than a block reference, so each of these failures
                                                ' ends in the Catch.
                                                Dim vBaseBlRef As BlockReference = CType(TrAct.GetObject(AcadDoc.Database.GetObjectId(False, BaseBlHandle, 0), OpenMode.ForRead), BlockReference)
                                                If Not (vBaseBlRef Is Nothing) Then
                                                    ' The referenced block must itself be a base block;
                                                    ' a handle that points at another block reference
                                                    ' leaves tmpItem Nothing, so the prompt below still
                                                    ' runs.
                                                    If vBaseBlRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                                                        tmpItem = New ISHCT_Matten2.myBaseBlockInfo(TrAct, vBaseBlRef, Nothing)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' Any parsing or lookup failure is swallowed here,
                                                ' so the user is prompted instead.
                                                tmpItem = Nothing
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'wenn nicht, dann muss der erste vorhandene Block mit dem Namen Matten_BaseBlockProps_Blockname aus der Liste..... übernommen werden
            If tmpItem Is Nothing Then
                ' Fallback: prompts for a single entity when the pickfirst set gave nothing
                ' usable.
                Dim EntPrOpts_BaseBlRef As PromptEntityOptions = New PromptEntityOptions("Basisblock wählen: ")
                Dim EntPrResult_BaseBlRef As PromptEntityResult
                ' The reject message has to be set before AddAllowedClass is called, which AutoCAD
                ' requires. Passing True asks for an exact type match, so only plain
                ' BlockReference entities can be picked and entities of derived classes get the
                ' reject message.
                EntPrOpts_BaseBlRef.SetRejectMessage("Gewähltes Element ist kein Block")
                EntPrOpts_BaseBlRef.AddAllowedClass(GetType(BlockReference), True)
                EntPrResult_BaseBlRef = AcadDoc.Editor.GetEntity(EntPrOpts_BaseBlRef)

                ' A cancelled or empty pick leaves tmpItem Nothing, and that is what the caller
                ' receives.
                If Not (EntPrResult_BaseBlRef Is Nothing) AndAlso EntPrResult_BaseBlRef.Status = PromptStatus.OK AndAlso EntPrResult_BaseBlRef.ObjectId.IsValid Then
                    ID_BaseBlRef = EntPrResult_BaseBlRef.ObjectId
                    BaseBlRef = TryCast(TrAct.GetObject(ID_BaseBlRef, OpenMode.ForRead), BlockReference)
                    If Not (BaseBlRef Is Nothing) AndAlso Not (BaseBlRef.IsAProxy) Then
                        ' Same checks as the pickfirst branch; a wrong block name here ends the
                        ' method with Nothing instead of prompting again.
                        If BaseBlRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                            'den Block in Liste ablegen --- ???? Klonscheiss mit Fehlermeldung ???
                            tmpItem = New ISHCT_Matten2.myBaseBlockInfo(TrAct, BaseBlRef, Nothing)
                        Else
                            If acceptBahnBlRef Then
                                ' Bahnblock akzeptieren
                                If BaseBlRef.Name.ToUpper() Like My.Settings.Matten_DestBlockNamePrefix.ToUpper() & "*" Then
                                    ' VBlockHandle aus Bahnblock extrahieren
                                    Try
                                        ' Same handle extraction as the pickfirst branch, so a
                                        ' change to the name format has to be made in both places.
                                        Dim subPrefix As String = Mid(BaseBlRef.Name, My.Settings.Matten_DestBlockNamePrefix.Length)
                                        Dim subParts() As String = subPrefix.Split("_"c)
                                        Dim strHandleBaseBlock As String = subParts(1)
                                        Dim BaseBlHandle As Handle = New Handle(CLng("&h" & subParts(1)))
                                        Dim vBaseBlRef As BlockReference = CType(TrAct.GetObject(AcadDoc.Database.GetObjectId(False, BaseBlHandle, 0), OpenMode.ForRead), BlockReference)
                                        If Not (vBaseBlRef Is Nothing) Then
                                            If vBaseBlRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                                                tmpItem = New ISHCT_Matten2.myBaseBlockInfo(TrAct, vBaseBlRef, Nothing)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        tmpItem = Nothing
                                    End Try

                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return tmpItem
        End Function

        ''' <summary>
        ''' mehrere Basisblöcke auswählen
        ''' </summary>
        ''' <param name="AcadDoc"></param>
        ''' <param name="TrAct"></param>
        ''' <returns>Nothing (bei Abbruch, keine entsprechende Auswahl getroffen), ansonsten der ausgewählte Basis-Items</returns>
        ''' <remarks></remarks>
        Friend Shared Function selectMultipleBaseBlocks(ByRef AcadDoc As Document,
                                                        ByRef TrAct As Transaction) As List(Of ISHCT_Matten2.myBaseBlockInfo)
            ' Collects every base block from the pickfirst set, and prompts through
            ' ISHAT_selectBlRefs for the configured block name only if none was found there.
            ' Blocks are matched by name, ignoring case, and each match becomes a new
            ' myBaseBlockInfo. An empty result is returned as Nothing, so callers must test for
            ' Nothing rather than for Count.
            Dim ListBaseItems As List(Of ISHCT_Matten2.myBaseBlockInfo) = New List(Of ISHCT_Matten2.myBaseBlockInfo)

            Dim promptResult_Selection As PromptSelectionResult
            promptResult_Selection = AcadDoc.Editor.SelectImplied
            ' Pickfirst objects that are not base blocks are skipped without a message, so a mixed
            ' set still yields its matching blocks without a prompt.
            If Not (promptResult_Selection Is Nothing) AndAlso Not (promptResult_Selection.Value Is Nothing) AndAlso promptResult_Selection.Value.Count > 0 Then
                Dim ObjID As ObjectId
                Dim BaseBlockRef As BlockReference
                For Each ObjID In promptResult_Selection.Value.GetObjectIds
                    If ObjID.IsValid AndAlso Not (ObjID.IsErased) AndAlso ObjID.ObjectClass.DxfName = "INSERT" Then
                        BaseBlockRef = TryCast(TrAct.GetObject(ObjID, OpenMode.ForRead), BlockReference)
                        If Not (BaseBlockRef Is Nothing) AndAlso Not (BaseBlockRef.IsAProxy) Then
                            If BaseBlockRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                                ' den Block in Liste ablegen
                                ListBaseItems.Add(New ISHCT_Matten2.myBaseBlockInfo(TrAct, BaseBlockRef, Nothing))
                            End If
                        End If
                    End If
                Next
            End If

            'wenn nicht, dann muss der erste vorhandene Block mit dem Namen
            'Matten_BaseBlockProps_Blockname aus der Liste..... übernommen werden
            If ListBaseItems.Count = 0 Then
                Dim selSetBaseRefs As SelectionSet = Nothing
                ' The block name is passed here, but each result is still checked below, so the
                ' list holds only non-proxy references with exactly the configured name.
                selSetBaseRefs = ISHAT_selectBlRefs(AcadDoc.Editor, My.Settings.Matten_BaseBlockProps_Blockname, "*", True, True, "Basisblöcke auswählen: ")
                If Not (selSetBaseRefs Is Nothing) AndAlso selSetBaseRefs.Count > 0 Then
                    Dim ObjID As ObjectId
                    Dim BaseBlockRef As BlockReference
                    For Each ObjID In selSetBaseRefs.GetObjectIds
                        If ObjID.IsValid AndAlso Not (ObjID.IsErased) AndAlso ObjID.ObjectClass.DxfName = "INSERT" Then
                            BaseBlockRef = TryCast(TrAct.GetObject(ObjID, OpenMode.ForRead), BlockReference)
                            If Not (BaseBlockRef Is Nothing) AndAlso Not (BaseBlockRef.IsAProxy) Then
                                If BaseBlockRef.Name.ToUpper() = My.Settings.Matten_BaseBlockProps_Blockname.ToUpper() Then
                                    ' den Block in Liste ablegen
                                    ListBaseItems.Add(New ISHCT_Matten2.myBaseBlockInfo(TrAct, BaseBlockRef, Nothing))
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Callers get Nothing instead of an empty list, whether the user cancelled or found no
            ' base block.
            If ListBaseItems.Count = 0 Then
                ListBaseItems = Nothing
            End If

            Return ListBaseItems
        End Function

        ''' <summary>
        ''' allgem. EED Variablen ins Drawing eintragen (alle benötigten Appnamen)
        ''' </summary>
        ''' <param name="AcadDocDB"></param>
        ''' <param name="TrAct"></param>
        ''' <remarks></remarks>
        Friend Shared Sub addEEDSettingsBasic(ByRef AcadDocDB As Database, ByRef TrAct As Transaction)
            ' Each application name used as an XData group name below is registered in the
            ' drawing. AutoCAD refuses XData whose 1001 application name is not in the registered
            ' application table, so this must run before addEEDSettingsToSlaveBlock or
            ' addEEDSettingsToResPoly writes data.
            ISHAT_regEEDAppNames(AcadDocDB, {CivilMatten_EEDAppName_BaseBlock})
            ISHAT_regEEDAppNames(AcadDocDB, {CivilMatten_EEDAppName_ResPoly})
            ISHAT_regEEDAppNames(AcadDocDB, {CivilMatten_EEDAppName_ResBlock})
            ISHAT_regEEDAppNames(AcadDocDB, {CivilMatten_EEDAppName_DIR2Entities})
        End Sub

        ''' <summary>
        ''' In ZielBlock aufzeichnen, welchem BaseBlock er zugeordnet wurde (+Eigenschaften) und
        ''' welcher Curve(Linie,Spline) als Ausrollachse für "center" verwendet wurde (optional)
        ''' </summary>
        ''' <param name="TrAct"></param>
        ''' <param name="BaseBlockRef"></param>
        ''' <param name="BaseCurve">Ausrollachse, Nothing wenn keine vorhanden</param>
        ''' <param name="DestBlockRef"></param>
        ''' <remarks></remarks>
        Friend Shared Sub addEEDSettingsToSlaveBlock(ByRef TrAct As Transaction,
                                                     ByRef BaseBlockRef As BlockReference,
                                                     ByRef BaseCurve As Curve,
                                                     ByRef DestBlockRef As BlockReference,
                                                     CountR As Integer, CountL As Integer, UeberlappungDist As Double,
                                                     useTangentialDirection As Boolean)

            ' The entries carry no names and can only be told apart by their position after the
            ' 1001 entry: base block handle (1005), right count and left count (1071), overlap
            ' (1040), then a curve handle (1005) and a direction flag (1070). Keeping this order
            ' and adding new values at the end leaves the existing entries where they are.
            Dim resBuffer As ResultBuffer
            resBuffer = New ResultBuffer(
                New TypedValue(1001, CivilMatten_EEDAppName_BaseBlock),         ' Appname
                New TypedValue(1005, BaseBlockRef.Handle.ToString()),           ' Handle vom Basisblock sichern
                New TypedValue(1071, CountR),                                   ' anzahl Bahnen rechts als Integer
                New TypedValue(1071, CountL),                                   ' anzahl Bahnen links als Integer
                New TypedValue(1040, UeberlappungDist)                          ' Überlappungsdistanz als Double
                )
            ' Without an axis curve the slot is still filled, with handle text "0", so the flag
            ' after it keeps its position.
            If Not BaseCurve Is Nothing Then
                resBuffer.Add(New TypedValue(1005, BaseCurve.Handle.ToString()))
            Else
                resBuffer.Add(New TypedValue(1005, "0"))                ' Handle vom Handlelinehandle soll 0 sein
            End If

            'neu 231024: Typ der Ausrollung nach Center/Polylinie/Tangential als Integer
            resBuffer.Add(New TypedValue(1070, CInt(IIf(useTangentialDirection, 1, 0)))) ' oder typ

            ' XData can only be assigned to an object open for write, and UpgradeOpen throws on an
            ' object that is already writable, hence the check.
            If Not DestBlockRef.IsWriteEnabled Then
                DestBlockRef.UpgradeOpen()
            End If
            ' Assigning XData replaces whatever the block held under this application name;
            ' earlier values are not merged.
            DestBlockRef.XData = resBuffer

        End Sub

        ''' <summary>
        ''' in ResPoly aufzeichnen, welchem BaseBlock er zugeordnet wurde
        ''' </summary>
        ''' <param name="TrAct"></param>
        ''' <param name="BaseBlockRefID"></param>
        ''' <param name="ResultPoly"></param>
        ''' <remarks></remarks>
        Friend Shared Sub addEEDSettingsToResPoly(ByRef TrAct As Transaction, ByRef BaseBlockRefID As ObjectId, ByRef ResultPoly As Curve)

            ' Stores only the application name and the base block's handle as text under group
            ' 1005, which links the result curve back to its base block.
            Dim resBuffer As ResultBuffer
            resBuffer = New ResultBuffer(
                New TypedValue(1001, CivilMatten_EEDAppName_ResPoly),              ' Appname
                New TypedValue(1005, BaseBlockRefID.Handle.ToString())        ' Handle vom Basisblock sichern
                )

            ' As with the slave block, the curve is upgraded to write only if needed before its
            ' XData is replaced.
            If Not ResultPoly.IsWriteEnabled Then
                ResultPoly.UpgradeOpen()
            End If
            ResultPoly.XData = resBuffer

        End Sub
    End Class
End Class
