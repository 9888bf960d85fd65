Option Strict On
Option Explicit On

Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.11.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "Properties"
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property DecPlacesCoords() As Integer
            Get
                Return CType(Me("DecPlacesCoords"),Integer)
            End Get
            Set
                Me("DecPlacesCoords") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property DecPlacesHeight() As Integer
            Get
                Return CType(Me("DecPlacesHeight"),Integer)
            End Get
            Set
                Me("DecPlacesHeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(",")>  _
        Public Property DecSeparator() As String
            Get
                Return CType(Me("DecSeparator"),String)
            End Get
            Set
                Me("DecSeparator") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(";")>  _
        Public Property AsciiExportFieldSep() As String
            Get
                Return CType(Me("AsciiExportFieldSep"),String)
            End Get
            Set
                Me("AsciiExportFieldSep") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property AsciiExportLastFileName() As String
            Get
                Return CType(Me("AsciiExportLastFileName"),String)
            End Get
            Set
                Me("AsciiExportLastFileName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AnRegelmaessigenAbstaenden_CHK() As Boolean
            Get
                Return CType(Me("AnRegelmaessigenAbstaenden_CHK"),Boolean)
            End Get
            Set
                Me("AnRegelmaessigenAbstaenden_CHK") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5,0")>  _
        Public Property AnRegelmaessigenAbstaenden_DIST() As String
            Get
                Return CType(Me("AnRegelmaessigenAbstaenden_DIST"),String)
            End Get
            Set
                Me("AnRegelmaessigenAbstaenden_DIST") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AnKnickpunkten_CHK() As Boolean
            Get
                Return CType(Me("AnKnickpunkten_CHK"),Boolean)
            End Get
            Set
                Me("AnKnickpunkten_CHK") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AnSchnittpunktenMitBruchkanten_CHK() As Boolean
            Get
                Return CType(Me("AnSchnittpunktenMitBruchkanten_CHK"),Boolean)
            End Get
            Set
                Me("AnSchnittpunktenMitBruchkanten_CHK") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_BlockName() As String
            Get
                Return CType(Me("LastSel_BlockName"),String)
            End Get
            Set
                Me("LastSel_BlockName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property AttHoehe_DecPlaces() As String
            Get
                Return CType(Me("AttHoehe_DecPlaces"),String)
            End Get
            Set
                Me("AttHoehe_DecPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property AttDistAlignment_DecPlaces() As String
            Get
                Return CType(Me("AttDistAlignment_DecPlaces"),String)
            End Get
            Set
                Me("AttDistAlignment_DecPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property AttDistOnPoly_DecPlaces() As String
            Get
                Return CType(Me("AttDistOnPoly_DecPlaces"),String)
            End Get
            Set
                Me("AttDistOnPoly_DecPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttHoehe() As String
            Get
                Return CType(Me("LastSel_AttHoehe"),String)
            End Get
            Set
                Me("LastSel_AttHoehe") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttDistToAlignment() As String
            Get
                Return CType(Me("LastSel_AttDistToAlignment"),String)
            End Get
            Set
                Me("LastSel_AttDistToAlignment") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttSideToAlignment() As String
            Get
                Return CType(Me("LastSel_AttSideToAlignment"),String)
            End Get
            Set
                Me("LastSel_AttSideToAlignment") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property AttStationierung_DecPlaces() As String
            Get
                Return CType(Me("AttStationierung_DecPlaces"),String)
            End Get
            Set
                Me("AttStationierung_DecPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttStationierung() As String
            Get
                Return CType(Me("LastSel_AttStationierung"),String)
            End Get
            Set
                Me("LastSel_AttStationierung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SS-NNN")>  _
        Public Property AttPointNumberFormat() As String
            Get
                Return CType(Me("AttPointNumberFormat"),String)
            End Get
            Set
                Me("AttPointNumberFormat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttPointNumber() As String
            Get
                Return CType(Me("LastSel_AttPointNumber"),String)
            End Get
            Set
                Me("LastSel_AttPointNumber") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttDistOnPoly() As String
            Get
                Return CType(Me("LastSel_AttDistOnPoly"),String)
            End Get
            Set
                Me("LastSel_AttDistOnPoly") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AnVertizesVonPolylinen_CHK() As Boolean
            Get
                Return CType(Me("AnVertizesVonPolylinen_CHK"),Boolean)
            End Get
            Set
                Me("AnVertizesVonPolylinen_CHK") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttHoehe1() As String
            Get
                Return CType(Me("LastSel_AttHoehe1"),String)
            End Get
            Set
                Me("LastSel_AttHoehe1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttHoehe2() As String
            Get
                Return CType(Me("LastSel_AttHoehe2"),String)
            End Get
            Set
                Me("LastSel_AttHoehe2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttHoeheDiff() As String
            Get
                Return CType(Me("LastSel_AttHoeheDiff"),String)
            End Get
            Set
                Me("LastSel_AttHoeheDiff") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property LastSel_LabelOnAlignmentPI() As Boolean
            Get
                Return CType(Me("LastSel_LabelOnAlignmentPI"),Boolean)
            End Get
            Set
                Me("LastSel_LabelOnAlignmentPI") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property LastSel_LabelOnAlignmentInterval() As Boolean
            Get
                Return CType(Me("LastSel_LabelOnAlignmentInterval"),Boolean)
            End Get
            Set
                Me("LastSel_LabelOnAlignmentInterval") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property LastSel_LabelDeleteAuto() As Boolean
            Get
                Return CType(Me("LastSel_LabelDeleteAuto"),Boolean)
            End Get
            Set
                Me("LastSel_LabelDeleteAuto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_DataSourceHoehe1() As String
            Get
                Return CType(Me("LastSel_DataSourceHoehe1"),String)
            End Get
            Set
                Me("LastSel_DataSourceHoehe1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_DataSourceHoehe2() As String
            Get
                Return CType(Me("LastSel_DataSourceHoehe2"),String)
            End Get
            Set
                Me("LastSel_DataSourceHoehe2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttQPLineID() As String
            Get
                Return CType(Me("LastSel_AttQPLineID"),String)
            End Get
            Set
                Me("LastSel_AttQPLineID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttPkCode() As String
            Get
                Return CType(Me("LastSel_AttPkCode"),String)
            End Get
            Set
                Me("LastSel_AttPkCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property LastSel_LabelOnCorrdorInterval() As Boolean
            Get
                Return CType(Me("LastSel_LabelOnCorrdorInterval"),Boolean)
            End Get
            Set
                Me("LastSel_LabelOnCorrdorInterval") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property LastSel_LabelOnCorridorAtSection() As Boolean
            Get
                Return CType(Me("LastSel_LabelOnCorridorAtSection"),Boolean)
            End Get
            Set
                Me("LastSel_LabelOnCorridorAtSection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_AttBreaklineName() As String
            Get
                Return CType(Me("LastSel_AttBreaklineName"),String)
            End Get
            Set
                Me("LastSel_AttBreaklineName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0,0")>  _
        Public Property LastSel_IntervalStart() As String
            Get
                Return CType(Me("LastSel_IntervalStart"),String)
            End Get
            Set
                Me("LastSel_IntervalStart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property LastSel_IntervalStartUse() As Boolean
            Get
                Return CType(Me("LastSel_IntervalStartUse"),Boolean)
            End Get
            Set
                Me("LastSel_IntervalStartUse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastSel_CorridorCodesToLabel() As String
            Get
                Return CType(Me("LastSel_CorridorCodesToLabel"),String)
            End Get
            Set
                Me("LastSel_CorridorCodesToLabel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DIR")>  _
        Public Property Matten_BaseBlockProps_Blockname() As String
            Get
                Return CType(Me("Matten_BaseBlockProps_Blockname"),String)
            End Get
            Set
                Me("Matten_BaseBlockProps_Blockname") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockProps_Mattenbreite() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_Mattenbreite"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_Mattenbreite") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>  _
        Public Property Matten_BaseBlockProps_MattenUeberlappung() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MattenUeberlappung"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MattenUeberlappung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("$STARTBLOCK")>  _
        Public Property Matten_BaseBlockProps_BlockLayerSuffix() As String
            Get
                Return CType(Me("Matten_BaseBlockProps_BlockLayerSuffix"),String)
            End Get
            Set
                Me("Matten_BaseBlockProps_BlockLayerSuffix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_BaseBlockProps_BlockScale() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_BlockScale"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_BlockScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property Matten_BaseBlockProps_MaxLen3DForward() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MaxLen3DForward"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MaxLen3DForward") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Matten_BaseBlockProps_MaxLen_DestPLineLayer() As String
            Get
                Return CType(Me("Matten_BaseBlockProps_MaxLen_DestPLineLayer"),String)
            End Get
            Set
                Me("Matten_BaseBlockProps_MaxLen_DestPLineLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property Matten_BaseBlockProps_MaxLen_DehnungProzent() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MaxLen_DehnungProzent"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MaxLen_DehnungProzent") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>  _
        Public Property Matten_BaseBlockProps_DehnungSegLen() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungSegLen"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungSegLen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property Matten_BaseBlockProps_NumberToTheRight() As Integer
            Get
                Return CType(Me("Matten_BaseBlockProps_NumberToTheRight"),Integer)
            End Get
            Set
                Me("Matten_BaseBlockProps_NumberToTheRight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property Matten_BaseBlockProps_NumberToTheLeft() As Integer
            Get
                Return CType(Me("Matten_BaseBlockProps_NumberToTheLeft"),Integer)
            End Get
            Set
                Me("Matten_BaseBlockProps_NumberToTheLeft") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Matten_MaxLen_StopAt_NewStartBlock() As Boolean
            Get
                Return CType(Me("Matten_MaxLen_StopAt_NewStartBlock"),Boolean)
            End Get
            Set
                Me("Matten_MaxLen_StopAt_NewStartBlock") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A4() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A4"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A3() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A3"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A2() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A2"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_DehungLabelCreate() As Boolean
            Get
                Return CType(Me("Matten_DehungLabelCreate"),Boolean)
            End Get
            Set
                Me("Matten_DehungLabelCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Matten_DehungFaerbungCreate() As Boolean
            Get
                Return CType(Me("Matten_DehungFaerbungCreate"),Boolean)
            End Get
            Set
                Me("Matten_DehungFaerbungCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.25")>  _
        Public Property Matten_BaseBlockProps_BlockScale2() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_BlockScale2"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_BlockScale2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_Dehung3DFaceCreate() As Boolean
            Get
                Return CType(Me("Matten_Dehung3DFaceCreate"),Boolean)
            End Get
            Set
                Me("Matten_Dehung3DFaceCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A1() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A1"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TORTERIO_MattenRes_")>  _
        Public Property Matten_DestBlockNamePrefix() As String
            Get
                Return CType(Me("Matten_DestBlockNamePrefix"),String)
            End Get
            Set
                Me("Matten_DestBlockNamePrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_CrossSectionLinesCreate() As Boolean
            Get
                Return CType(Me("Matten_CrossSectionLinesCreate"),Boolean)
            End Get
            Set
                Me("Matten_CrossSectionLinesCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TORTERIO_MattenOvl_")>  _
        Public Property Matten_OverlappingWarningLayernamePrefix() As String
            Get
                Return CType(Me("Matten_OverlappingWarningLayernamePrefix"),String)
            End Get
            Set
                Me("Matten_OverlappingWarningLayernamePrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>  _
        Public Property Matten_BaseBlockProps_DehnungSegWidth() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungSegWidth"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungSegWidth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_LengthSectionLinesCreate() As Boolean
            Get
                Return CType(Me("Matten_LengthSectionLinesCreate"),Boolean)
            End Get
            Set
                Me("Matten_LengthSectionLinesCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Matten_LengthSectionDehungFaerbungCreate() As Boolean
            Get
                Return CType(Me("Matten_LengthSectionDehungFaerbungCreate"),Boolean)
            End Get
            Set
                Me("Matten_LengthSectionDehungFaerbungCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("GE ... Gerade in Blockrichtung")>  _
        Public Property Matten_BaseBlockDefaults_DirectionType() As String
            Get
                Return CType(Me("Matten_BaseBlockDefaults_DirectionType"),String)
            End Get
            Set
                Me("Matten_BaseBlockDefaults_DirectionType") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockDefaults_OffsetR() As Double
            Get
                Return CType(Me("Matten_BaseBlockDefaults_OffsetR"),Double)
            End Get
            Set
                Me("Matten_BaseBlockDefaults_OffsetR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockDefaults_OffsetL() As Double
            Get
                Return CType(Me("Matten_BaseBlockDefaults_OffsetL"),Double)
            End Get
            Set
                Me("Matten_BaseBlockDefaults_OffsetL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("__AL_AL_STAR_D$_____$")>  _
        Public Property Matten_Proj_LayerGlobalPrefix() As String
            Get
                Return CType(Me("Matten_Proj_LayerGlobalPrefix"),String)
            End Get
            Set
                Me("Matten_Proj_LayerGlobalPrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("$ROLLENDE$")>  _
        Public Property Matten_Proj_LayerGlobalSuffix_RollEnd() As String
            Get
                Return CType(Me("Matten_Proj_LayerGlobalSuffix_RollEnd"),String)
            End Get
            Set
                Me("Matten_Proj_LayerGlobalSuffix_RollEnd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockProps_MinLen2DForward() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MinLen2DForward"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MinLen2DForward") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("$CENTER2D$")>  _
        Public Property Matten_Proj_LayerGlobalSuffix_Centerline2D() As String
            Get
                Return CType(Me("Matten_Proj_LayerGlobalSuffix_Centerline2D"),String)
            End Get
            Set
                Me("Matten_Proj_LayerGlobalSuffix_Centerline2D") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("$ROLLRESULT$")>  _
        Public Property Matten_Proj_LayerGlobalSuffix_RollResult() As String
            Get
                Return CType(Me("Matten_Proj_LayerGlobalSuffix_RollResult"),String)
            End Get
            Set
                Me("Matten_Proj_LayerGlobalSuffix_RollResult") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_Workflow_01_CreatePolyFromBlockAuto() As Boolean
            Get
                Return CType(Me("Matten_Workflow_01_CreatePolyFromBlockAuto"),Boolean)
            End Get
            Set
                Me("Matten_Workflow_01_CreatePolyFromBlockAuto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_Workflow_02_CreateBahnFromPolyAuto() As Boolean
            Get
                Return CType(Me("Matten_Workflow_02_CreateBahnFromPolyAuto"),Boolean)
            End Get
            Set
                Me("Matten_Workflow_02_CreateBahnFromPolyAuto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250,0,0")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A4_FARBE() As Global.Autodesk.AutoCAD.Colors.Color
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A4_FARBE"),Global.Autodesk.AutoCAD.Colors.Color)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A4_FARBE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250,170,60")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A3_FARBE() As Global.Autodesk.AutoCAD.Colors.Color
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A3_FARBE"),Global.Autodesk.AutoCAD.Colors.Color)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A3_FARBE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250,210,95")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A2_FARBE() As Global.Autodesk.AutoCAD.Colors.Color
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A2_FARBE"),Global.Autodesk.AutoCAD.Colors.Color)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A2_FARBE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250,250,125")>  _
        Public Property Matten_BaseBlockProps_DehnungProzent_A1_FARBE() As Global.Autodesk.AutoCAD.Colors.Color
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungProzent_A1_FARBE"),Global.Autodesk.AutoCAD.Colors.Color)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungProzent_A1_FARBE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property Matten_BaseBlockProps_MaxLen3DBackwards() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MaxLen3DBackwards"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MaxLen3DBackwards") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Matten_BaseBlockProps_MinLen2DBackwards() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_MinLen2DBackwards"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_MinLen2DBackwards") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Matten_BaseBlockProps_ExtendAtBlock() As Double
            Get
                Return CType(Me("Matten_BaseBlockProps_ExtendAtBlock"),Double)
            End Get
            Set
                Me("Matten_BaseBlockProps_ExtendAtBlock") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_DehnungLabelCreate2() As Boolean
            Get
                Return CType(Me("Matten_DehnungLabelCreate2"),Boolean)
            End Get
            Set
                Me("Matten_DehnungLabelCreate2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_BaseBlockProps_DehnungSegmentsCumulated() As Integer
            Get
                Return CType(Me("Matten_BaseBlockProps_DehnungSegmentsCumulated"),Integer)
            End Get
            Set
                Me("Matten_BaseBlockProps_DehnungSegmentsCumulated") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_IDNextValue() As Integer
            Get
                Return CType(Me("Matten_IDNextValue"),Integer)
            End Get
            Set
                Me("Matten_IDNextValue") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("###")>  _
        Public Property Matten_IDFormat() As String
            Get
                Return CType(Me("Matten_IDFormat"),String)
            End Get
            Set
                Me("Matten_IDFormat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Matten_IDGroup() As String
            Get
                Return CType(Me("Matten_IDGroup"),String)
            End Get
            Set
                Me("Matten_IDGroup") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_DehnungMath2() As Boolean
            Get
                Return CType(Me("Matten_DehnungMath2"),Boolean)
            End Get
            Set
                Me("Matten_DehnungMath2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Matten_BaseBlockProps_UseTangentialDirection() As Boolean
            Get
                Return CType(Me("Matten_BaseBlockProps_UseTangentialDirection"),Boolean)
            End Get
            Set
                Me("Matten_BaseBlockProps_UseTangentialDirection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MatDef01.csv")>  _
        Public Property Matten_MaterialFileName() As String
            Get
                Return CType(Me("Matten_MaterialFileName"),String)
            End Get
            Set
                Me("Matten_MaterialFileName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_MaterialDefaultID() As Integer
            Get
                Return CType(Me("Matten_MaterialDefaultID"),Integer)
            End Get
            Set
                Me("Matten_MaterialDefaultID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Matten_DisplayElevAdd() As Double
            Get
                Return CType(Me("Matten_DisplayElevAdd"),Double)
            End Get
            Set
                Me("Matten_DisplayElevAdd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CUT")>  _
        Public Property Matten_CutBlockProps_Blockname() As String
            Get
                Return CType(Me("Matten_CutBlockProps_Blockname"),String)
            End Get
            Set
                Me("Matten_CutBlockProps_Blockname") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property Matten_CutBlockProps_LengthRoll() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_LengthRoll"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_LengthRoll") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>  _
        Public Property Matten_CutBlockProps_LengthOverlap() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_LengthOverlap"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_LengthOverlap") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Matten_CutBlockProps_LengthReserveStart() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_LengthReserveStart"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_LengthReserveStart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Matten_CutBlockProps_LengthReserveEnd() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_LengthReserveEnd"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_LengthReserveEnd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property Matten_CutBlockProps_LengthMinReuse() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_LengthMinReuse"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_LengthMinReuse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Matten_CutBlockProps_BlockLayername() As String
            Get
                Return CType(Me("Matten_CutBlockProps_BlockLayername"),String)
            End Get
            Set
                Me("Matten_CutBlockProps_BlockLayername") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("$CUTBLOCK")>  _
        Public Property Matten_CutBlockProps_BlockLayerSuffix() As String
            Get
                Return CType(Me("Matten_CutBlockProps_BlockLayerSuffix"),String)
            End Get
            Set
                Me("Matten_CutBlockProps_BlockLayerSuffix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Matten_CutBlockProps_BlockScale() As Double
            Get
                Return CType(Me("Matten_CutBlockProps_BlockScale"),Double)
            End Get
            Set
                Me("Matten_CutBlockProps_BlockScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DIR2")>  _
        Public Property Matten_CutResultBlockProps_Blockname() As String
            Get
                Return CType(Me("Matten_CutResultBlockProps_Blockname"),String)
            End Get
            Set
                Me("Matten_CutResultBlockProps_Blockname") = value
            End Set
        End Property
#End Region
    End Class
End Namespace
