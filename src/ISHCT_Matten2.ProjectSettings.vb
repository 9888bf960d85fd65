' Exposes the Matten project settings stored in My.Settings as attributed properties, so a
' property grid can show them by category with German labels and descriptions. Every getter reads
' My.Settings directly, and every accepted setter writes it and calls My.Settings.Save at once, so
' there is no cached copy and all instances see the same values. Setters for names, scales,
' spacings and segment counts reject bad input with a MsgBox and leave the stored value unchanged.
' Layer names are derived by putting LayerGlobalPrefix in front of stored suffixes, and the
' getLayerID_* functions build such names and hand them, with database, transaction and material,
' to getLayerID.
Partial Public Class ISHCT_Matten2
    Partial Friend Class myProjectGlobalInfo
        ''' <summary>
        ''' Each character here is tested separately by IndexOfAny in the three name setters:
        ''' backslash, slash, pipe, colon, semicolon, double quote, apostrophe, equals, asterisk,
        ''' question mark and the two angle brackets. Being Public Shared and not ReadOnly, it can
        ''' be changed at run time, and all three checks and their messages follow the new set.
        ''' </summary>
        Public Shared DisallowedCharForNAMES As String = "\/|:;""'=*?<>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Nothing is initialised here because every property reads or writes My.Settings directly,
        ''' so separate instances share and overwrite the same stored values.
        ''' </summary>
        Public Sub New()
#Enable Warning IDE1006
        End Sub
#Region "Projekt-Eigenschaften"
        'Eigenschaften
        <System.ComponentModel.DisplayName("Basisblock Name")>
        <System.ComponentModel.Description("Name des Basisblock für Start Ausrollline & Bahn")>
        <System.ComponentModel.Category("Allgemein")>
        Public Property BaseBlockProps_Blockname As String
            Get
                Return My.Settings.Matten_BaseBlockProps_Blockname
            End Get
            Set(value As String)
                ' The check runs on the trimmed text, but the untrimmed value is stored, so
                ' leading or trailing spaces are kept. A value of Nothing fails at Trim before the
                ' check. On a hit, the MsgBox shows the whole forbidden set and Exit Property
                ' leaves the stored name as it was.
                If value.Trim.IndexOfAny(myProjectGlobalInfo.DisallowedCharForNAMES) >= 0 Then
                    MsgBox("Name enthält nicht erlaubte Zeichen ('" & DisallowedCharForNAMES & "')")
                    Exit Property
                End If
                My.Settings.Matten_BaseBlockProps_Blockname = value
                ' Save runs after every accepted assignment, so each edit made in the grid is
                ' persisted immediately rather than at some later point.
                My.Settings.Save()
            End Set
        End Property

        ''' <summary>
        ''' Changing this prefix changes every derived layer name below (base block, 2D centerline,
        ''' roll end, roll result, CUT block) and the names built by the getLayerID_* functions,
        ''' because none of those names is stored in full.
        ''' </summary>
        <System.ComponentModel.DisplayName("LayerPrefix global")>
        <System.ComponentModel.Description("Layer-Prefix für alle Objekte, die mit Matten-Funktionen erstellt werden")>
        <System.ComponentModel.Category("Allgemein")>
        Public Property LayerGlobalPrefix As String
            Get
                Return My.Settings.Matten_Proj_LayerGlobalPrefix
            End Get
            Set(value As String)
                ' Same character check as the block name: a prefix with a forbidden character is
                ' refused, and the old prefix stays in effect for all derived layer names.
                If value.Trim.IndexOfAny(myProjectGlobalInfo.DisallowedCharForNAMES) >= 0 Then
                    MsgBox("Name enthält nicht erlaubte Zeichen ('" & DisallowedCharForNAMES & "')")
                    Exit Property
                End If
                My.Settings.Matten_Proj_LayerGlobalPrefix = value
                ' Once saved, the next read of any derived layer property already uses the new
                ' prefix, because those properties recompute their names on every read.
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("LayerName Basisblock")>
        <System.ComponentModel.Description("LayerName für die Erstellung des Basisblocks")>
        <System.ComponentModel.Category("Allgemein")>
        Public ReadOnly Property BaseBlockProps_BlockLayer As String
            Get
                ' Computed on every read, so it has no setter. With prefix "MAT_" and a stored
                ' suffix "BB", the result is "MAT_BB". Only the suffix part is fixed in
                ' My.Settings.
                Return Me.LayerGlobalPrefix & My.Settings.Matten_BaseBlockProps_BlockLayerSuffix
            End Get
        End Property

        <System.ComponentModel.DisplayName("LayerName Roll-Polylinie2D")>
        <System.ComponentModel.Description("LayerName für die Erstellung der 2D-Polyline/-Ausrollachse")>
        <System.ComponentModel.Category("Allgemein")>
        Public ReadOnly Property LayerCenterline2D As String
            Get
                ' Built the same way as the base block layer: the global prefix followed by the
                ' stored centerline suffix.
                Return Me.LayerGlobalPrefix & My.Settings.Matten_Proj_LayerGlobalSuffix_Centerline2D
            End Get
        End Property

        <System.ComponentModel.DisplayName("LayerName RollEnd")>
        <System.ComponentModel.Description("Layer-Ausrollende, an Polylinien/Splines auf diesen Layern endet die Ausrollung, hinter diesem Layernamen dürfen in der DWG 4 Stellen angefügt werden, der die Verlängerung (in cm) darüberhinaus angibt")>
        <System.ComponentModel.Category("Allgemein")>
        Public ReadOnly Property LayerRollEnd As String
            Get
                ' Returns only the base layer name. Any extension characters appended in a drawing
                ' are not part of this value and are not interpreted here.
                Return Me.LayerGlobalPrefix & My.Settings.Matten_Proj_LayerGlobalSuffix_RollEnd
            End Get
        End Property

        <System.ComponentModel.DisplayName("LayerPrefix RollenErgebnis")>
        <System.ComponentModel.Description("LayerNamenprefix für RollenDarstellung Ergebnis")>
        <System.ComponentModel.Category("Allgemein")>
        Public ReadOnly Property LayerRollResultPrefix As String
            Get
                ' Serves as the common start of result layer names: getLayerID_MattenBlock appends
                ' "B" and getLayerID_Text appends "T". For example, prefix "MAT_" with suffix "R_"
                ' gives "MAT_R_B" and "MAT_R_T".
                Return Me.LayerGlobalPrefix & My.Settings.Matten_Proj_LayerGlobalSuffix_RollResult
            End Get
        End Property

        <System.ComponentModel.DisplayName("Basisblock Skalierung A")>
        <System.ComponentModel.Description("Basisblock-Skalierung bei normalem Einsetzen")>
        <System.ComponentModel.Category("Allgemein")>
        Public Property Matten_BaseBlockProps_BlockScale As Double
            Get
                Return My.Settings.Matten_BaseBlockProps_BlockScale
            End Get
            Set(value As Double)
                ' Zero and negative scales are refused with a message and not saved. Any positive
                ' value, however small, is accepted.
                If value <= 0.0 Then
                    MsgBox("Wert für 'Basisblock Skalierung A' muss > 0.00 sein")
                Else
                    My.Settings.Matten_BaseBlockProps_BlockScale = value
                    My.Settings.Save()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Scale B is stored apart from scale A and follows the same positive-only rule.
        ''' </summary>
        <System.ComponentModel.DisplayName("Basisblock Skalierung B")>
        <System.ComponentModel.Description("Basisblock-Skalierung bei den Einfügungen, die sich durch parallel versetzen oder entlang Pfad ergeben")>
        <System.ComponentModel.Category("Allgemein")>
        Public Property Matten_BaseBlockProps_BlockScale2 As Double
            Get
                Return My.Settings.Matten_BaseBlockProps_BlockScale2
            End Get
            Set(value As Double)
                If value <= 0.0 Then
                    MsgBox("Wert für 'Basisblock Skalierung B' muss > 0.00 sein")
                Else
                    My.Settings.Matten_BaseBlockProps_BlockScale2 = value
                    My.Settings.Save()
                End If
            End Set
        End Property


        <System.ComponentModel.DisplayName("Ausrollende an BaseBlock")>
        <System.ComponentModel.Description("bestimmt, ob die Ausrollung enden soll, wenn ein neuer Basisblock 'im Weg steht.")>
        <System.ComponentModel.Category("Allgemein")>
        Public Property RollStopAt_NewStartBlock As Boolean
            Get
                ' The grid name differs from the settings key: this flag is stored as
                ' Matten_MaxLen_StopAt_NewStartBlock. There is no validation, and either value is
                ' saved directly.
                Return My.Settings.Matten_MaxLen_StopAt_NewStartBlock
            End Get
            Set(value As Boolean)
                My.Settings.Matten_MaxLen_StopAt_NewStartBlock = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Längsschnittlinien")>
        <System.ComponentModel.Description("Darstellung von Längsschnittlinen-Segmente.")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_LengthSectionLines As Boolean
            Get
                ' Boolean toggles like this one accept either value without checks and save at
                ' once.
                Return My.Settings.Matten_LengthSectionLinesCreate
            End Get
            Set(value As Boolean)
                My.Settings.Matten_LengthSectionLinesCreate = value
                My.Settings.Save()
            End Set
        End Property


        <System.ComponentModel.DisplayName("Längsschnittlinien-SegDist")>
        <System.ComponentModel.Description("Segmentierungsabstand Längsschnittlinen-Segmente (m).")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_DehnungSegWidth As Double
            Get
                ' Displayed as the longitudinal-line spacing but stored under
                ' Matten_BaseBlockProps_DehnungSegWidth. Keep that mapping in mind when reading
                ' the setting by its key.
                Return My.Settings.Matten_BaseBlockProps_DehnungSegWidth
            End Get
            Set(value As Double)
                ' Only strictly positive spacings are saved. A value of 0 or below shows a message
                ' and leaves the stored spacing unchanged.
                If value > 0 Then
                    My.Settings.Matten_BaseBlockProps_DehnungSegWidth = value
                    My.Settings.Save()
                Else
                    MsgBox("Längsschnittlinien-SegDist muss > 0.0 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Querschnittlinien")>
        <System.ComponentModel.Description("Darstellung von Längsschnittlinen-Segmente.")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_CrossSectionLines As Boolean
            Get
                Return My.Settings.Matten_CrossSectionLinesCreate
            End Get
            Set(value As Boolean)
                My.Settings.Matten_CrossSectionLinesCreate = value
                My.Settings.Save()
            End Set
        End Property


        <System.ComponentModel.DisplayName("Querschnittlinien-SegDist")>
        <System.ComponentModel.Description("Segmentierungsabstand Querschnittlinen-Segmente (m).")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_DehnungSegLength As Double
            Get
                ' The cross-line spacing is stored under Matten_BaseBlockProps_DehnungSegLen, the
                ' counterpart of the width key above, and is validated the same way.
                Return My.Settings.Matten_BaseBlockProps_DehnungSegLen
            End Get
            Set(value As Double)
                If value > 0 Then
                    My.Settings.Matten_BaseBlockProps_DehnungSegLen = value
                    My.Settings.Save()
                Else
                    MsgBox("Querschnittlinien-SegDist muss > 0.0 sein")
                End If
            End Set
        End Property

        <System.ComponentModel.DisplayName("Geometrie anheben")>
        <System.ComponentModel.Description("Z-Wert, um den die Bahndarstellung über das DGM angehoben werden soll (in m).")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_ElevAdd As Double
            Get
                ' Unlike the spacings and scales, the elevation offset is not checked, so zero and
                ' negative values are stored as entered.
                Return My.Settings.Matten_DisplayElevAdd
            End Get
            Set(value As Double)
                My.Settings.Matten_DisplayElevAdd = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Färbung Dehnung")>
        <System.ComponentModel.Description("Ob die Dehung mit 3D-Flächen gefärbt dargestellt werden soll.")>
        <System.ComponentModel.Category("Bahndarstellung")>
        Public Property BahnDisplay_DehungFaerbungCreate As Boolean
            Get
                Return My.Settings.Matten_DehungFaerbungCreate
            End Get
            Set(value As Boolean)
                ' Switching colouring off leaves the stored limits and colors below untouched;
                ' they stay saved.
                My.Settings.Matten_DehungFaerbungCreate = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Wert 1")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 1 (%).")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungProzent_A1 As Double
            Get
                ' The four limit values A1 to A4 are stored independently. Nothing here checks
                ' their range or that they are in ascending order.
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A1
            End Get
            Set(value As Double)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A1 = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Wert 2")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 2 (%).")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungProzent_A2 As Double
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A2
            End Get
            Set(value As Double)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A2 = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Wert 3")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 3 (%).")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungProzent_A3 As Double
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A3
            End Get
            Set(value As Double)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A3 = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Wert 4")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 4 (%).")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungProzent_A4 As Double
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A4
            End Get
            Set(value As Double)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A4 = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Farbe 1")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 1 Farbe.")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        <System.ComponentModel.Editor(GetType(AcColorConverter), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property BahnDisplay_DehnungProzent_A1_FARBE As Autodesk.AutoCAD.Colors.Color
            Get
                ' Colors are stored and returned as Autodesk.AutoCAD.Colors.Color objects. The
                ' Editor attribute has the grid edit them through AcColorConverter.
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A1_FARBE
            End Get
            Set(value As Autodesk.AutoCAD.Colors.Color)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A1_FARBE = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Farbe 2")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 2 Farbe.")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        <System.ComponentModel.Editor(GetType(AcColorConverter), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property BahnDisplay_DehnungProzent_A2_FARBE As Autodesk.AutoCAD.Colors.Color
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A2_FARBE
            End Get
            Set(value As Autodesk.AutoCAD.Colors.Color)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A2_FARBE = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Farbe 3")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 3 Farbe.")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        <System.ComponentModel.Editor(GetType(AcColorConverter), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property BahnDisplay_DehnungProzent_A3_FARBE As Autodesk.AutoCAD.Colors.Color
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A3_FARBE
            End Get
            Set(value As Autodesk.AutoCAD.Colors.Color)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A3_FARBE = value
                My.Settings.Save()
            End Set
        End Property


        <System.ComponentModel.DisplayName("Dehnung Farbe 4")>
        <System.ComponentModel.Description("Für die Grenzwerte Dehnung 4 Farbe.")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        <System.ComponentModel.Editor(GetType(AcColorConverter), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property BahnDisplay_DehnungProzent_A4_FARBE As Autodesk.AutoCAD.Colors.Color
            Get
                Return My.Settings.Matten_BaseBlockProps_DehnungProzent_A4_FARBE
            End Get
            Set(value As Autodesk.AutoCAD.Colors.Color)
                My.Settings.Matten_BaseBlockProps_DehnungProzent_A4_FARBE = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Beschriftung")>
        <System.ComponentModel.Description("Darstellung von Beschriftungen der Dehnungen an den Dehnungsdreiecken. Funktioniert nur mit aktivierter Dehnungsanzeige")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungLabel As Boolean
            Get
                ' Plain flag: the dependency on the strain display stated in the description is
                ' not enforced by this setter.
                Return My.Settings.Matten_DehungLabelCreate
            End Get
            Set(value As Boolean)
                My.Settings.Matten_DehungLabelCreate = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Beschriftung 2")>
        <System.ComponentModel.Description("Darstellung der einzelnen Segmentlängen. Funktioniert nur mit aktivierter 'Dehnung Beschriftung'")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungLabel2 As Boolean
            Get
                ' As with the first label flag, the dependency on 'Dehnung Beschriftung' is not
                ' checked here; the value is saved as given.
                Return My.Settings.Matten_DehnungLabelCreate2
            End Get
            Set(value As Boolean)
                My.Settings.Matten_DehnungLabelCreate2 = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dehnung Segmente kumulieren")>
        <System.ComponentModel.Description("Anzahl der Segemente, die zur durchscnnittlichen Dehnung evaluiert werden.")>
        <System.ComponentModel.Category("Bahndarstellung Dehnung")>
        Public Property BahnDisplay_DehnungSegsCumulated As Integer
            Get
                ' Returns whatever count is saved. Only this setter enforces the odd, positive
                ' rule, so a value placed in My.Settings by other means is returned as it is.
                Return My.Settings.Matten_BaseBlockProps_DehnungSegmentsCumulated
            End Get
            Set(value As Integer)
                ' Accepts only positive odd counts. Traced: 0 or -3 stop at this first check; 4
                ' gives 4 Mod 2 = 0 and is refused; 5 passes both checks and is saved. Checking
                ' for values below 1 first keeps negative numbers away from the Mod test.
                If value <= 0 Then
                    MsgBox("Wert für 'Dehnung Segmente kumulieren' muss > 1 sein (zulässige Werte 1,3,5,...)")
                    Exit Property
                End If
                If (value Mod 2) = 0 Then
                    MsgBox("Wert für 'Dehnung Segmente kumulieren' muss ungerade sein (zulässige Werte 1,3,5,...)")
                    Exit Property
                End If

                My.Settings.Matten_BaseBlockProps_DehnungSegmentsCumulated = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("CUTblock BlockName")>
        <System.ComponentModel.Description("Name des CUTblock für Start der Polylinie für Rollenreihenfolge")>
        <System.ComponentModel.Category("Rollenreihenfolge")>
        Public Property CUTBlockProps_Blockname As String
            Get
                Return My.Settings.Matten_CutBlockProps_Blockname
            End Get
            Set(value As String)
                ' Same validation as the base block name: the trimmed text is checked and the
                ' untrimmed text is stored.
                If value.Trim.IndexOfAny(myProjectGlobalInfo.DisallowedCharForNAMES) >= 0 Then
                    MsgBox("Name enthält nicht erlaubte Zeichen ('" & DisallowedCharForNAMES & "')")
                    Exit Property
                End If
                My.Settings.Matten_CutBlockProps_Blockname = value
                My.Settings.Save()
            End Set
        End Property

        <System.ComponentModel.DisplayName("CUTblock Layername")>
        <System.ComponentModel.Description("LayerName für die Erstellung des CUTblocks")>
        <System.ComponentModel.Category("Rollenreihenfolge")>
        Public ReadOnly Property CUTBlockProps_BlockLayer As String
            Get
                ' Follows the global prefix like the other layer names, so changing the prefix
                ' moves the CUT block layer name too.
                Return Me.LayerGlobalPrefix & My.Settings.Matten_CutBlockProps_BlockLayerSuffix
            End Get
        End Property

        <System.ComponentModel.DisplayName("CUTblock Skalierung")>
        <System.ComponentModel.Description("CUTblock-Skalierung bei normalem Einsetzen")>
        <System.ComponentModel.Category("Rollenreihenfolge")>
        Public Property Matten_CUTBlockProps_BlockScale As Double
            Get
                Return My.Settings.Matten_CutBlockProps_BlockScale
            End Get
            Set(value As Double)
                ' Same positive-only rule as the two base block scales.
                If value <= 0.0 Then
                    MsgBox("Wert für 'CUTblock Skalierung' muss > 0.00 sein")
                Else
                    My.Settings.Matten_CutBlockProps_BlockScale = value
                    My.Settings.Save()
                End If
            End Set
        End Property


#End Region

        ''' <summary>
        ''' All getLayerID_* functions share one pattern: build a layer name, then delegate to
        ''' getLayerID with the same database, transaction and material. The ByRef arguments are not
        ''' reassigned here, only passed on.
        ''' </summary>
        Friend Function getLayerID_MattenBlock(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = Me.LayerRollResultPrefix & "B"
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function

        ''' <summary>
        ''' The center layer name is derived from the material, so different materials can yield
        ''' different layer names.
        ''' </summary>
        Friend Function getLayerID_BorderPoly3DC(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_Center(Mat)
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        ''' <summary>
        ''' For the right, left, start, end and length-section borders, the name functions take no
        ''' material. Their layer name is therefore the same for every material, while Mat is still
        ''' passed to getLayerID.
        ''' </summary>
        Friend Function getLayerID_BorderPoly3DR(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_Right()
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        Friend Function getLayerID_BorderPoly3DL(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_Left()
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        Friend Function getLayerID_BorderPoly3DS(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_Start()
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        Friend Function getLayerID_BorderPoly3DE(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_End()
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        Friend Function getLayerID_BorderPoly3DX(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_LengthSection()
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
        ''' <summary>
        ''' Like the center border, the middle polyline's layer name depends on the material.
        ''' </summary>
        Friend Function getLayerID_CenterPoly3DM(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = getLayerNamePoly3D_Middle(Mat)
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function

        ''' <summary>
        ''' Text layer: the roll result prefix plus "T", next to the "B" block layer from
        ''' getLayerID_MattenBlock.
        ''' </summary>
        Friend Function getLayerID_Text(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim sLay As String = Me.LayerRollResultPrefix & "T"
            Return Me.getLayerID(AcadDocDB, TrAct, sLay, Mat)
        End Function
    End Class
End Class
