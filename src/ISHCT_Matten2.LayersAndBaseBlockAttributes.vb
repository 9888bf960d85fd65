' Resolves layer IDs for the tool's result geometry and keeps a base block reference's attributes
' in step with an in-memory copy of its settings. Each layer getter builds a name from
' LayerRollResultPrefix (or a warning prefix from the settings) plus a fixed code, then hands it
' to getLayerID, which appends the material suffix and asks ISHAT_createLayer for the record.
' myBaseBlockInfo starts its fields from application settings. Its constructors either read the
' block's attributes into those fields or copy another instance and write its values onto the
' block. Roll IDs come from a counter kept in the text boxes of the shared pMattenUC control, and
' every ID that is written advances that counter.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design


Imports Autodesk.AutoCAD.Colors

Partial Public Class ISHCT_Matten2

    Partial Friend Class myProjectGlobalInfo

        ''' <summary>
        ''' Same pattern as the other getters: the code goes after the prefix and getLayerID adds
        ''' Mat's suffix. With prefix "R_" and suffix "X", for example, the layer is "R_D1X".
        ''' </summary>
        Friend Function getLayerID_Dehnung1(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "D1"

            getLayerID_Dehnung1 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Same as getLayerID_Dehnung1 with code "D2".
        ''' </summary>
        Friend Function getLayerID_Dehnung2(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "D2"

            getLayerID_Dehnung2 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Same as getLayerID_Dehnung1 with code "D3".
        ''' </summary>
        Friend Function getLayerID_Dehnung3(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "D3"

            getLayerID_Dehnung3 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Same as getLayerID_Dehnung1 with code "D4".
        ''' </summary>
        Friend Function getLayerID_Dehnung4(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "D4"

            getLayerID_Dehnung4 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Codes F1 to F4 share the "F" start with getLayerID_Face, but the trailing digit keeps
        ''' each layer name distinct from "F" plus the suffix.
        ''' </summary>
        Friend Function getLayerID_DehnungF1(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "F1"

            getLayerID_DehnungF1 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        Friend Function getLayerID_DehnungF2(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "F2"

            getLayerID_DehnungF2 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        Friend Function getLayerID_DehnungF3(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "F3"

            getLayerID_DehnungF3 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        Friend Function getLayerID_DehnungF4(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "F4"

            getLayerID_DehnungF4 = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Code "F" alone; with prefix "R_" and suffix "X" the name is "R_FX".
        ''' </summary>
        Friend Function getLayerID_Face(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "F"

            getLayerID_Face = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Code "C"; getLayerID_CrossSectionLines_DK below uses "C3", so the two get separate
        ''' layers.
        ''' </summary>
        Friend Function getLayerID_CrossSectionLines(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "C"

            getLayerID_CrossSectionLines = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function
        ''' <summary>
        ''' Code "C3", so these lines go on a layer apart from the plain "C" cross-section layer.
        ''' </summary>
        Friend Function getLayerID_CrossSectionLines_DK(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = Me.LayerRollResultPrefix & "C3"

            getLayerID_CrossSectionLines_DK = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function

        ''' <summary>
        ''' The only getter in this group that ignores LayerRollResultPrefix: it takes its prefix
        ''' from the Matten_OverlappingWarningLayernamePrefix setting and still gets the material
        ''' suffix through getLayerID.
        ''' </summary>
        Friend Function getLayerID_OverlapWarning(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            Dim ResultLayerName As String = My.MySettings.Default.Matten_OverlappingWarningLayernamePrefix & "L"

            getLayerID_OverlapWarning = getLayerID(AcadDocDB, TrAct, ResultLayerName, Mat)
        End Function

#Region "polylayers"
#Region "polylayer names"

        ''' <summary>
        ''' These names are only returned as strings; no layer is looked up here. Center and middle
        ''' names carry the material suffix through getLayerSuffixByMaterial, which tolerates a
        ''' Nothing material.
        ''' </summary>
        Private Function getLayerNamePoly3D_Center(ByRef Mat As TORTERIO_CivilTools_Matten_Material) As String
            Return Me.LayerRollResultPrefix & "PC" & getLayerSuffixByMaterial(Mat)
        End Function
        Private Function getLayerNamePoly3D_Middle(ByRef Mat As TORTERIO_CivilTools_Matten_Material) As String
            Return Me.LayerRollResultPrefix & "PM" & getLayerSuffixByMaterial(Mat)
        End Function
        ''' <summary>
        ''' Right and left names carry no material suffix, so all materials share one layer of each
        ''' kind.
        ''' </summary>
        Friend Function getLayerNamePoly3D_Right() As String
            Return Me.LayerRollResultPrefix & "PR"
        End Function
        Friend Function getLayerNamePoly3D_Left() As String
            Return Me.LayerRollResultPrefix & "PL"
        End Function

        ''' <summary>
        ''' Segment start, segment end and length-section names are likewise prefix plus a fixed
        ''' code, without a suffix.
        ''' </summary>
        Private Function getLayerNamePoly3D_Start() As String
            Return Me.LayerRollResultPrefix & "SEGSTART"
        End Function
        Private Function getLayerNamePoly3D_End() As String
            Return Me.LayerRollResultPrefix & "SEGEND"
        End Function
        Private Function getLayerNamePoly3D_LengthSection() As String
            Return Me.LayerRollResultPrefix & "PX"
        End Function
#End Region

        ''' <summary>
        ''' Falls back to "___" when no material is given, so the name-only builders above never
        ''' dereference Nothing.
        ''' </summary>
        Private Function getLayerSuffixByMaterial(ByRef Mat As TORTERIO_CivilTools_Matten_Material) As String
            getLayerSuffixByMaterial = "___"

            If Mat IsNot Nothing Then
                getLayerSuffixByMaterial = Mat.MatLayerSuffix
            End If
        End Function

#End Region

        ''' <summary>
        ''' Mat is dereferenced directly here with no fallback, so every caller must pass a
        ''' material. The suffix is appended only if the trimmed name does not already end with it,
        ''' so a name that arrives with its suffix is not doubled.
        ''' </summary>
        Private Function getLayerID(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByVal LayerName As String, ByRef Mat As TORTERIO_CivilTools_Matten_Material) As ObjectId
            getLayerID = ObjectId.Null

            Dim ResultLayerName As String = LayerName.Trim

            If ResultLayerName.EndsWith(Mat.MatLayerSuffix) = False Then
                ResultLayerName = ResultLayerName & Mat.MatLayerSuffix
            End If

            ' The material's ColorIndex goes to the helper, and the record is requested ForRead;
            ' the remaining literal arguments are passed through unchanged.
            Dim ResultLayer As LayerTableRecord = TORTERIO.ISHAT_AcadFunctions.ISHAT_createLayer(TrAct, AcadDocDB, ResultLayerName, OpenMode.ForRead, Mat.ColorIndex, -1, 0.0, "", True, True, 0)

            ' When the helper yields Nothing, the ObjectId.Null set at the start is what the
            ' caller receives, so callers should test for Null.
            If ResultLayer IsNot Nothing Then
                getLayerID = ResultLayer.ObjectId
            End If
        End Function

        ''' <summary>
        ''' Shared accessor reading globalSettings from the pMattenUC instance held by
        ''' CivilToolsCommands, so every caller sees the same object.
        ''' </summary>
        Friend Shared Function getglobalSettings() As ISHCT_Matten2.myProjectGlobalInfo
            getglobalSettings = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.globalSettings
        End Function
#Region "AcColorConverter"
        ''' <summary>
        ''' Property-grid editor that replaces text entry for an AutoCAD Color with a modal call to
        ''' the AutoCAD color dialog.
        ''' </summary>
        Public Class AcColorConverter
            Inherits System.Drawing.Design.UITypeEditor

            Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
                Return System.Drawing.Design.UITypeEditorEditStyle.Modal
            End Function

            ''' <summary>
            ''' Returns the dialog's color only when the user accepts. On cancel, on a missing
            ''' editor service, or on an exception inside the Try, the incoming value comes back
            ''' unchanged.
            ''' </summary>
            Public Overrides Function EditValue(ByVal Context As ITypeDescriptorContext, ByVal Provider As IServiceProvider, ByVal Value As Object) As Object

                Dim acadColor As Autodesk.AutoCAD.Colors.Color = CType(Value, Autodesk.AutoCAD.Colors.Color)
                Try

                    ' The editor service is only checked for presence; the dialog is shown through
                    ' its own ShowModal rather than through the service.
                    Dim iwes As IWindowsFormsEditorService = CType(Provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    If iwes IsNot Nothing Then
                        Dim acDiag As New Autodesk.AutoCAD.Windows.ColorDialog
                        ' Only the index-color and true-color tabs are offered, while ByBlock and
                        ' ByLayer stay selectable.
                        acDiag.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACITab Or Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
                        acDiag.Color = acadColor
                        acDiag.IncludeByBlockByLayer = True
                        Dim Accepted = acDiag.ShowModal

                        ' ShowModal returns a nullable Boolean, and GetValueOrDefault treats
                        ' Nothing as a cancel.
                        If Accepted.GetValueOrDefault() Then
                            acadColor = acDiag.Color
                        End If
                    End If


                Catch ex As Exception
                    ' TryCast gives Nothing rather than throwing again if Value is not a Color.
                    acadColor = TryCast(Value, Autodesk.AutoCAD.Colors.Color)
                End Try

                Return acadColor
            End Function

        End Class

#End Region


    End Class

#Region "myBaseBlockInfo"
    Partial Friend Class myBaseBlockInfo

        ''' <summary>
        ''' Fixed application-name strings; other code matches on these exact values, so they must
        ''' stay stable.
        ''' </summary>
        Friend Const CivilMatten_EEDAppName_BaseBlock As String = "TORTERIO_C3DMATTEN_BASEBLOCK"
        Friend Const CivilMatten_EEDAppName_ResPoly As String = "TORTERIO_C3DMATTEN_RESULTPOLY"
        Friend Const CivilMatten_EEDAppName_ResBlock As String = "TORTERIO_C3DMATTEN_RESULTBLOCK"
        Friend Const CivilMatten_EEDAppName_DIR2Entities As String = "TORTERIO_C3DMATTEN_DIR2ENTITIES"

        ''' <summary>
        ''' Attribute tags used as lookup keys by getAttsFromBlock and setAttsToBlock. A block whose
        ''' attribute tags differ is simply not matched.
        ''' </summary>
        Private Const AttName_OffsetR As String = "OFFSETR"
        Private Const AttName_OffsetL As String = "OFFSETL"
        Private Const AttName_RollType As String = "TYPE"
        Private Const AttName_MinLenForward As String = "MINLEN_FORWARD"
        Private Const AttName_MaxLenForward As String = "MAXLEN_FORWARD"
        Private Const AttName_MinLenBackwards As String = "MINLEN_BACKWARDS"
        Private Const AttName_MaxLenBackwards As String = "MAXLEN_BACKWARDS"
        ''' <summary>
        ''' Of the RESULT_LEN tags, only RESULT_LENC is written in this class, by
        ''' setAttsToBlock_ResultBorderLenC.
        ''' </summary>
        Private Const AttName_RES_LENC As String = "RESULT_LENC"
        Private Const AttName_RES_LENLSL As String = "RESULT_LENLSL"
        Private Const AttName_RES_LENLSS As String = "RESULT_LENLSS"
        Private Const AttName_RES_LENLL As String = "RESULT_LENLL"
        Private Const AttName_RES_LENLR As String = "RESULT_LENLR"

        ''' <summary>
        ''' Public point tags, so code outside this class can address the same attributes.
        ''' </summary>
        Public Const AttName_RES_PNTSL As String = "RESULT_PNTSL"
        Public Const AttName_RES_PNTSR As String = "RESULT_PNTSR"
        Public Const AttName_RES_PNTEL As String = "RESULT_PNTEL"
        Public Const AttName_RES_PNTER As String = "RESULT_PNTER"
        Private Const AttName_ExtendAtBlock As String = "EXTEND_ATBLOCK"
        Private Const AttName_RollGroup As String = "ROLL_ID_GROUP"
        Private Const AttName_RollID As String = "ROLL_ID"

        Private Const AttName_Material As String = "MATERIAL"


        ''' <summary>
        ''' The numeric fields start from application settings and keep those values until
        ''' getAttsFromBlock or copyValues overwrites them.
        ''' </summary>
        Friend pBlRefID As ObjectId
        Friend pPnt3D As Point3d
        Friend pRotation As Double
        Friend pSegDistLength As Double = My.MySettings.Default.Matten_BaseBlockProps_DehnungSegLen
        Friend pSegDistWidth As Double = My.MySettings.Default.Matten_BaseBlockProps_DehnungSegWidth
        Private pIsDefaultSetting As Boolean = False
        ''' <summary>
        ''' The first display entry of DirectionTypeConverter is both the initial value and the
        ''' fallback that getAttsFromBlock applies when the attribute is empty.
        ''' </summary>
        Friend pDirectionType As String = DirectionTypeConverter.pArrDisplay(0)
        Friend pOffsetR As Double = My.MySettings.Default.Matten_BaseBlockDefaults_OffsetR
        Friend pOffsetL As Double = My.MySettings.Default.Matten_BaseBlockDefaults_OffsetL
        Friend pMinLen2DForward As Double = My.MySettings.Default.Matten_BaseBlockProps_MinLen2DForward
        Friend pMaxLen3DForward As Double = My.MySettings.Default.Matten_BaseBlockProps_MaxLen3DForward

        Friend pMinLen2DBackwards As Double = My.MySettings.Default.Matten_BaseBlockProps_MinLen2DBackwards
        Friend pMaxLen3DBackwards As Double = My.MySettings.Default.Matten_BaseBlockProps_MaxLen3DBackwards
        Friend pExtendAtBlock As Double = My.MySettings.Default.Matten_BaseBlockProps_ExtendAtBlock

        Private pMat As TORTERIO_CivilTools_Matten_Material = TORTERIO_CivilTools_Matten_Material.defaultMaterial


        ''' <summary>
        ''' Private, so outside code cannot create an instance that is not tied to a block
        ''' reference.
        ''' </summary>
        Private Sub New()
            'Does Nothing BLANK
        End Sub

        ''' <summary>
        ''' Reads the block into the fields. getAttsFromBlock sets the position again and also sets
        ''' the rotation, so the assignment before it is repeated there.
        ''' </summary>
        Sub New(ByRef TrAct As Transaction, ByRef BlRefID As ObjectId)
            MyClass.pBlRefID = BlRefID

            Dim BlRef As BlockReference = TrAct.GetObject(BlRefID, OpenMode.ForRead)
            Me.pPnt3D = BlRef.Position

            MyClass.getAttsFromBlock(TrAct, BlRef)

        End Sub
        ''' <summary>
        ''' With SourceValues, the block takes the source's values: they are copied and written as
        ''' attributes. Without SourceValues, the block's current attributes are read instead.
        ''' </summary>
        Sub New(ByRef TrAct As Transaction, ByRef BlRefID As ObjectId, ByVal SourceValues As myBaseBlockInfo)
            MyClass.pBlRefID = BlRefID

            Dim BlRef As BlockReference = TrAct.GetObject(BlRefID, OpenMode.ForRead)
            Me.pPnt3D = BlRef.Position

            If SourceValues IsNot Nothing Then
                MyClass.copyValues(SourceValues)
                MyClass.setAttsToBlock(TrAct, BlRef)

            Else
                MyClass.getAttsFromBlock(TrAct, BlRef)

            End If

        End Sub

        ''' <summary>
        ''' Same as the ObjectId overload, but uses a BlockReference the caller already has open, so
        ''' no GetObject call is made.
        ''' </summary>
        Sub New(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByVal SourceValues As myBaseBlockInfo)
            MyClass.pBlRefID = BlRef.ObjectId
            MyClass.pPnt3D = BlRef.Position


            If SourceValues IsNot Nothing Then
                MyClass.copyValues(SourceValues)
                MyClass.setAttsToBlock(TrAct, BlRef)

            Else
                MyClass.getAttsFromBlock(TrAct, BlRef)

            End If

        End Sub

        ''' <summary>
        ''' Recovers the base block from a roll block name. It skips as many characters as the
        ''' Matten_DestBlockNamePrefix setting has, without comparing them, then strips leading
        ''' underscores and keeps the text up to the next underscore as a hex handle. For example,
        ''' with a three-character prefix, "ABC__2A3F_1" becomes "2A3F_1", then "2A3F", which is
        ''' handle &amp;h2A3F.
        ''' </summary>
        Sub New(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByVal RollBlockName As String)
            Dim strTempName As String = Mid(RollBlockName, My.MySettings.Default.Matten_DestBlockNamePrefix.Length + 1)
            Do While strTempName.StartsWith("_")
                strTempName = Mid(strTempName, 2)
            Loop

            strTempName = Split(strTempName, "_")(0)
            ' CLng with the "&h" prefix parses the text as hexadecimal, so text that is not valid
            ' hex throws here before any lookup.
            Dim tmpHandle As New Handle(CLng("&h" & strTempName))
            ' The False argument asks the database not to create an ID for an unknown handle.
            MyClass.pBlRefID = AcadDocDB.GetObjectId(False, tmpHandle, 0)

            Dim BlRef As BlockReference = TrAct.GetObject(MyClass.pBlRefID, OpenMode.ForRead)
            MyClass.pPnt3D = BlRef.Position

            MyClass.getAttsFromBlock(TrAct, BlRef)

        End Sub

        ''' <summary>
        ''' Convenience overload that opens the stored pBlRefID ForRead and delegates to the reading
        ''' overload.
        ''' </summary>
        Public Sub getAttsFromBlock(ByRef TrAct As Transaction)
            Dim BlRef As BlockReference = TrAct.GetObject(MyClass.pBlRefID, OpenMode.ForRead)
            getAttsFromBlock(TrAct, BlRef)

        End Sub
        ''' <summary>
        ''' Val accepts only a period as the decimal point, whatever the culture, so commas are
        ''' turned into periods first: "1,25" becomes 1.25. Val returns 0 for empty or non-numeric
        ''' text and stops at the first character it cannot read.
        ''' </summary>
        Public Sub getAttsFromBlock(ByRef TrAct As Transaction, ByRef BlRef As BlockReference)
            MyClass.pPnt3D = BlRef.Position
            MyClass.pRotation = BlRef.Rotation


            MyClass.pOffsetR = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_OffsetR).Replace(",", "."))
            MyClass.pOffsetL = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_OffsetL).Replace(",", "."))
            ' Direction is normalised to trimmed upper case, matching the ToUpper used when
            ' setAttsToBlock writes it.
            MyClass.pDirectionType = TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_RollType).Trim.ToUpper

            MyClass.pMinLen2DForward = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_MinLenForward).Replace(",", "."))
            MyClass.pMaxLen3DForward = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_MaxLenForward).Replace(",", "."))

            MyClass.pMinLen2DBackwards = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_MinLenBackwards).Replace(",", "."))
            MyClass.pMaxLen3DBackwards = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_MaxLenBackwards).Replace(",", "."))

            MyClass.pExtendAtBlock = Val(TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_ExtendAtBlock).Replace(",", "."))
            Dim tmpMatStr As String = TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_Material)

            ' A blank attribute resets the material to the default. When the lookup throws, the
            ' exception is swallowed and pMat keeps whatever it held before, which is the default
            ' on a new instance.
            If Not String.IsNullOrWhiteSpace(tmpMatStr) Then
                Try
                    MyClass.pMat = TORTERIO_CivilTools_Matten_Material.getMatByDisplayStr(tmpMatStr)
                Catch ex As Exception

                End Try

            Else
                MyClass.pMat = TORTERIO_CivilTools_Matten_Material.defaultMaterial

            End If

            If String.IsNullOrEmpty(MyClass.pDirectionType) Then
                MyClass.pDirectionType = DirectionTypeConverter.pArrDisplay(0)
            End If

        End Sub

        ''' <summary>
        ''' Mirror of getAttsFromBlock: numbers are written with a period decimal point, and the
        ''' material is written as MatDisplayStr, which getMatByDisplayStr reads back.
        ''' </summary>
        Public Sub setAttsToBlock(ByRef TrAct As Transaction, ByRef BlRef As BlockReference)
            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_OffsetR, MyClass.pOffsetR.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)
            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_OffsetL, MyClass.pOffsetL.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)

            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_RollType, MyClass.pDirectionType.ToUpper, False, "")

            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_MinLenForward, MyClass.pMinLen2DForward.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)
            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_MaxLenForward, MyClass.pMaxLen3DForward.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)

            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_MinLenBackwards, MyClass.pMinLen2DBackwards.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)
            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_MaxLenBackwards, MyClass.pMaxLen3DBackwards.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)

            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_ExtendAtBlock, MyClass.pExtendAtBlock.ToString.Replace(",", "."), True, My.MySettings.Default.DecSeparator)

            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_Material, MyClass.pMat.MatDisplayStr, False, "")

            ' False means an existing ROLL_ID is kept, so rewriting attributes does not renumber a
            ' block or advance the counter.
            setAttToBlock_ID(TrAct, BlRef, False)

        End Sub

        ''' <summary>
        ''' Writes the group and roll ID only when OverWrite is True or ROLL_ID is blank. It reads
        ''' its inputs from the shared pMattenUC text boxes and writes the advanced counter back to
        ''' them.
        ''' </summary>
        Public Shared Sub setAttToBlock_ID(ByRef TrAct As Transaction, ByRef BlRef As BlockReference, ByVal OverWrite As Boolean)
            If OverWrite = True _
        OrElse TORTERIO.ISHAT_AcadFunctions.ISHAT_getBlockAttValue(TrAct, BlRef, AttName_RollID).Trim.Length = 0 _
        Then

                Dim TmpGroupID As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.TXT_IDGroup.Text.Trim
                If String.IsNullOrEmpty(TmpGroupID) = False Then
                    TORTERIO.ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_RollGroup, TmpGroupID, False, "")
                End If

                ' Blank or non-numeric counter text gives 0, which skips the ID and leaves the
                ' counter unchanged; the group ID above is still written.
                Dim NextID As Integer = CInt(Val(TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.TXT_IDCounter_NextValue.Text))
                If NextID <> 0 Then
                    Dim IDFmtPre As String = ""
                    Dim IDFmtPost As String = ""
                    Dim IDFmt As String = NextID.ToString

                    Dim strRollIDFmt As String = TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.TXT_IDCounter_Format.Text

                    If Not String.IsNullOrEmpty(strRollIDFmt) Then

                        ' Split on "#" yields one more element than there are "#" characters, so
                        ' GetUpperBound equals the "#" count and sets the zero padding. For
                        ' "R-###-A" with counter 7, the parts are "R-", "", "", "-A", the count is
                        ' 3, and the ID is "R-007-A". Only the text before the first and after the
                        ' last "#" is kept.
                        If strRollIDFmt.Contains("#") Then
                            Dim arrFmt() As String = Split(strRollIDFmt, "#")
                            IDFmtPre = arrFmt(0)
                            IDFmtPost = arrFmt(arrFmt.GetUpperBound(0))
                            Dim NumCount As Integer = arrFmt.GetUpperBound(0)
                            IDFmt = Format(NextID, Space(NumCount).Replace(" ", "0"))

                        Else
                            ' A format without "#" is used whole as a prefix: "R-" with counter 7
                            ' gives "R-7".
                            IDFmtPre = strRollIDFmt

                        End If

                    End If

                    TORTERIO.ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_RollID, IDFmtPre & IDFmt & IDFmtPost, False, "")
                    ' The counter advances only after an ID has actually been written, so each
                    ' numbered block consumes one value.
                    TORTERIO_CivilTools_Load.CivilToolsCommands.pMattenUC.TXT_IDCounter_NextValue.Text = (NextID + 1).ToString

                End If
            End If


        End Sub

        ''' <summary>
        ''' Rounds to two decimals with at least one integer digit, then forces a period, so 3.456
        ''' becomes "3.46" and 0.5 becomes "0.50" in any culture.
        ''' </summary>
        Public Sub setAttsToBlock_ResultBorderLenC(ByRef TrAct As Transaction, ByVal NewVal As Double)
            Dim BlRef As BlockReference = TrAct.GetObject(MyClass.pBlRefID, OpenMode.ForRead)
            ISHAT_AcadFunctions.ISHAT_setBlockAttValue(TrAct, BlRef, AttName_RES_LENC, Format(NewVal, "#0.00").Replace(",", "."), True, My.MySettings.Default.DecSeparator)

        End Sub

    End Class
#End Region

End Class
