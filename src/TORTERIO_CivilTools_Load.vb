' Registers the AutoCAD and Civil commands of this plug-in and guards them with a licence check.
' When AutoCAD loads the assembly, Initialize runs the registration check once, stores the
' upper-cased customer name in a shared field and lists the commands on the command line. The
' command methods in CivilToolsCommands read that shared field to decide whether a restricted
' command may run. Most commands open a modal dialog or forward to helper modules. The Matten
' commands also need a palette set that ISHCT_MattenDlg must build first. A maintenance group of
' commands rewrites text inside Civil style objects and tags changed objects with encrypted XData,
' and a companion command reads those tags back into a report file.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports AcadLib = Autodesk.AutoCAD
Imports RegUpdate = TORTERIO.RegUpdate.Registration
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Net.NetworkInformation
Imports System.Reflection

''' <summary>
''' Outer holder for licence state that AutoCAD initialisation writes and every nested command class
''' reads; the nested classes reach the private shared fields directly.
''' </summary>
Public Class TORTERIO_CivilTools_Load
    ''' <summary>
    ''' Starts True so that Initialize runs the registration check. It holds False after a failed
    ''' check.
    ''' </summary>
    Private Shared isRegistered As Boolean = True
    ''' <summary>
    ''' Application name, id and major version are passed unchanged to both registration calls in
    ''' Initialize, so they must match what the registration component expects.
    ''' </summary>
    Private Shared pRegisteredAppName As String = "TORTERIO_CivilTools"
    Private Shared pRegisteredAppID As String = "5003"
    Private Shared pRegisteredAppFileVer As String = My.Application.Info.Version.Major.ToString()
    ''' <summary>
    ''' Upper-cased, trimmed customer name set in Initialize. It stays "" if Initialize never
    ''' reaches that point, and then every customer-gated command refuses to run.
    ''' </summary>
    Private Shared pCurrentRegisteredCompanyU As String = ""

    ''' <summary>
    ''' Initialisierungsvorgang beim Laden der Assemblies.
    ''' </summary>
    ''' <remarks>Wird automatisch durch AutoCAD ausgeführt</remarks>
    Public Class CivilToolsInitialize
        Implements Autodesk.AutoCAD.Runtime.IExtensionApplication


        ''' <summary>
        ''' Runs once when AutoCAD loads the assembly. It decides whether the plug-in is licensed,
        ''' fills pCurrentRegisteredCompanyU and prints the command list. On failure it shows a
        ''' message box and throws, so the exception leaves Initialize.
        ''' </summary>
        Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize

            ' The assembly file's last write time is formatted as an eight-digit year-month-day
            ' string and passed to the registration check.
            Dim fileAsmb As New IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            If (isRegistered) Then
                ' A host name matching the Like pattern short-circuits to True. Any other machine
                ' depends on the result of TORTERIO_isregistered with the fixed name, id and
                ' version fields.
                isRegistered = If(My.Computer.Name.ToUpper Like "xTORTERIO_LT_DEVHOST*", True, RegUpdate.Registration.TORTERIO_isregistered(pRegisteredAppName, pRegisteredAppID, pRegisteredAppFileVer, fileAsmb.LastWriteTime.ToString("yyyyMMdd"), False, False, "", False))
            End If

            If (isRegistered) Then
                If (My.Computer.Name.ToUpper Like "xTORTERIO_LT_DEVHOST*") Then
                    pCurrentRegisteredCompanyU = "TORTERIO_DEVHOST"
                Else
                    ' The customer name is normalised with Trim and ToUpper so the later exact and
                    ' Like comparisons against upper-case literals work regardless of stored case
                    ' or surrounding spaces.
                    pCurrentRegisteredCompanyU = RegUpdate.Registration.GetRegisteredCustomer(pRegisteredAppName, pRegisteredAppID, pRegisteredAppFileVer).Trim.ToUpper
                End If

                ' Printing is wrapped separately so a failure to reach the editor only shows a
                ' message box. It does not undo the registration result already stored.
                Try

                    Dim acaded As AcadLib.EditorInput.Editor = ISHAT_getActiveAcadDocED()
                    ISHAT_SendMessage(acaded, "-------------------------------------------------------------------------------", True)
                    ISHAT_SendMessage(acaded, vbCrLf & My.Application.Info.AssemblyName.ToString & " geladen. " & My.Application.Info.Copyright, True)
                    ISHAT_SendMessage(acaded, "-------------------------------------------------------------------------------", True)
                    ISHAT_SendMessage(acaded, "Verfügbare Befehle:", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcPlLabelCreate (Erzeugt Beschriftungen an Stützpunkten von Polylinien)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcPlBreak       (Brechen einer Polyline, jedoch beibehalten der Map3D Objektdaten)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcLabelCreate   (Erzeugt Höhenbeschriftungen entlang Achse)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcQpIntPos      (Liste aus Schnittpunkten Achse-Querprofillinien)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcQpLabelCreate (Erzeugt Höhenbeschriftungen an Querprofilen)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_AcPkLabelCreate (Erzeugt Höhenbeschriftungen an Profilkörpern)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_M3WithinPoly    (Ermittelt/Beschriftet Kubatur innerhalb Poly's)", True)
                    ISHAT_SendMessage(acaded, "  ISHCT_IntPntCreate    (Erzeugt Punkte an Kurven-Schnittpunkten/Dgm-Höhen)", True)
                    ' Same gate as the Matten commands: one fixed customer name or any name
                    ' matching the Like pattern. Only for those is the Matten dialog command
                    ' listed.
                    If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                        ISHAT_SendMessage(acaded, "  ISHCT_MattenDlg (Ausrollen von Matten auf DGM, Alpha Dev.-State, use at own risk!)", True)
                    End If
                    ISHAT_SendMessage(acaded, "-------------------------------------------------------------------------------", True)

                Catch ex As System.Exception
                    MsgBox("Error initializing ISHCT_Tools", MsgBoxStyle.Critical)
                End Try

            Else
                ' Records the failure before throwing, so the shared flag reflects the outcome
                ' even though Initialize does not complete.
                isRegistered = False
                MsgBox(" Fehler bei Aktivierung von '" & My.Application.Info.AssemblyName & "'!" & vbNewLine &
                       "Bitte kontaktieren Sie Ingenieur Studio ALSAVEX (hotline@alsavex.at).",
                       MsgBoxStyle.Critical, My.Application.Info.AssemblyName & " Fehler bei Aktivierung!")
                Throw New System.Exception("Fehler bei Registrierung der Lizenz")
            End If

            ' Second guard that throws whenever the flag ended up False after the branches above.
            If Not isRegistered Then
                '# Keine Registrierung = kein Arbeiten = ende
                Throw New System.Exception("Fehler bei Registrierung der Lizenz")
            End If
        End Sub

        ''' <summary>
        ''' Nothing is released on unload; the Matten palette set and controls live in shared fields
        ''' of CivilToolsCommands.
        ''' </summary>
        Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate

        End Sub

    End Class

    ''' <summary>
    ''' Holds every command entry point. Most commands are thin wrappers that open a dialog or call
    ''' a helper. Private helpers handle prompts, reflective text conversion, XData tagging and the
    ''' TripleDES encryption used for the tags.
    ''' </summary>
    Public Class CivilToolsCommands
        ''' <summary>
        ''' Every use strips each lowercase x before use. The resulting name is both the RegApp
        ''' table record and the XData application name, so the registration, writing and reading of
        ''' tags must all apply the same Replace.
        ''' </summary>
        Private Const RegAppTableName As String = "AxExCx_xDxIxSxPxRxExPxCxOxNxFxIxGx_xVxAxLxUxEx"
        ''' <summary>
        ''' Only pEKey2 is used by getLockProv2 in this class.
        ''' </summary>
        Private Const pEKey As String = "<ENCRYPTION_KEY>"
        Private Const pEKey2 As String = "<ENCRYPTION_KEY_2>"
        ''' <summary>
        ''' Once set to True by a failed palette build, it stays True for the rest of the AutoCAD
        ''' session. After that, every Matten command is refused until AutoCAD is restarted.
        ''' </summary>
        Private Shared pMattenUCInitFailed As Boolean = False
        ''' <summary>
        ''' Shared palette set that holds the two Matten controls. It is created once and then
        ''' reused and re-shown by ISHCT_MattenDlg.
        ''' </summary>
        Private Shared pMattenUCPalSet As AcadLib.Windows.PaletteSet = Nothing
        ''' <summary>
        ''' Friend so helper modules can reach the live control. The base block commands pass its
        ''' baseBlockSettingsCurrent to ISHCT_Matten2.
        ''' </summary>
        Friend Shared pMattenUC As UC_CT_Matten = Nothing
        Friend Shared pMattenSettingsUC As UC_CT_MattenGlobalSettings = Nothing
        ''' <summary>
        ''' One shared UTF-8 encoder turns strings into bytes for both key hashing and encryption,
        ''' so lockStr and unlockStr agree on byte layout.
        ''' </summary>
        Private Shared pUTF8Enc As New UTF8Encoding

        ''' <summary>
        ''' Session commands run in the application context, so any code that writes must lock the
        ''' document itself. Modal, NoPaperSpace and NoBlockEditor make AutoCAD refuse the command
        ''' in paper space and in the block editor.
        ''' </summary>
        <CommandMethod("ISHCT_AcLabelCreate", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcLabelCreate()
            ' Dialog wrapper pattern used by several commands: create the form, show it modally,
            ' report any exception to the command line or, if that fails too, in a message box,
            ' and always dispose the form in Finally.
            Dim frmAcLabel As F_Civil_AcLabelCreate = Nothing
            Try
                frmAcLabel = New F_Civil_AcLabelCreate
                frmAcLabel.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmAcLabel IsNot Nothing Then
                    ' The IsDisposed check avoids a second Dispose if the form already disposed
                    ' itself when it closed.
                    If Not frmAcLabel.IsDisposed Then frmAcLabel.Dispose()
                    frmAcLabel = Nothing
                End If
            End Try
        End Sub


        <CommandMethod("ISHCT_AcQpIntPos", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcQpIntPos()
            Dim frmQpIntPos As F_Civil_AcQpIntPnts = Nothing
            Try
                frmQpIntPos = New F_Civil_AcQpIntPnts
                frmQpIntPos.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmQpIntPos IsNot Nothing Then
                    If Not frmQpIntPos.IsDisposed Then frmQpIntPos.Dispose()
                    frmQpIntPos = Nothing
                End If
            End Try
        End Sub


        <CommandMethod("ISHCT_AcQpLabelCreate", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcQpLabelCreate()
            Dim frmAcLabel As F_Civil_AcQpLabelCreate = Nothing
            Try
                frmAcLabel = New F_Civil_AcQpLabelCreate
                frmAcLabel.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmAcLabel IsNot Nothing Then
                    If Not frmAcLabel.IsDisposed Then frmAcLabel.Dispose()
                    frmAcLabel = Nothing
                End If
            End Try
        End Sub


        <CommandMethod("ISHCT_AcPkLabelCreate", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcPkLabelCreate()
            Dim frmAcLabel As F_Civil_AcPkLabelCreate = Nothing
            Try
                frmAcLabel = New F_Civil_AcPkLabelCreate
                frmAcLabel.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmAcLabel IsNot Nothing Then
                    If Not frmAcLabel.IsDisposed Then frmAcLabel.Dispose()
                    frmAcLabel = Nothing
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Polyline labelling reuses the cross-section label form.
        ''' initializeAsPolyLabelCreateDialog must run before ShowDialog so the form is configured
        ''' for polylines when it appears.
        ''' </summary>
        <CommandMethod("ISHCT_AcPlLabelCreate", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                       CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcPlLabelCreate()
            Dim frmAcLabel As F_Civil_AcQpLabelCreate = Nothing
            Dim p1 As New Point2d(1, 1)
            Dim p2 As New Point2d(3, 3)
            Dim p2p1 As Vector2d = p2.GetVectorTo(p1)
            Dim d1 As Double = 0.5
            Dim p3 As Point2d = p2 + p2p1 * (p2p1.Length / d1)


            Try
                frmAcLabel = New F_Civil_AcQpLabelCreate
                frmAcLabel.initializeAsPolyLabelCreateDialog()
                frmAcLabel.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmAcLabel IsNot Nothing Then
                    If Not frmAcLabel.IsDisposed Then frmAcLabel.Dispose()
                    frmAcLabel = Nothing
                End If
            End Try
        End Sub


        <CommandMethod("ISHCT_M3WithinPoly", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_M3WithinPoly()
            Dim frmM3WithinPoly As F_AN_Civil_M3WithinPoly = Nothing
            Try
                frmM3WithinPoly = New F_AN_Civil_M3WithinPoly
                frmM3WithinPoly.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmM3WithinPoly IsNot Nothing Then
                    If Not frmM3WithinPoly.IsDisposed Then frmM3WithinPoly.Dispose()
                    frmM3WithinPoly = Nothing
                End If
            End Try
        End Sub


        <CommandMethod("ISHCT_IntPntCreate", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_IntPntCreate()
            Dim frmIntPnt As F_Civil_IntPntCreate = Nothing
            Try
                frmIntPnt = New F_Civil_IntPntCreate
                frmIntPnt.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmIntPnt IsNot Nothing Then
                    If Not frmIntPnt.IsDisposed Then frmIntPnt.Dispose()
                    frmIntPnt = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Errors reach this wrapper either as a non-empty string returned by ISHAT_breakPoly or as
        ''' an exception message. Both go to the same reporting path.
        ''' </summary>
        <CommandMethod("ISHCT_AcPlBreak", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                           CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcPlBreak()
            Dim strErrors As String = ""
            Try
                strErrors = ISHAT_breakPoly()
            Catch ex As System.Exception
                strErrors = ex.Message
            End Try

            ' An empty string from ISHAT_breakPoly means success, and nothing is printed.
            If Not String.IsNullOrEmpty(strErrors) Then
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & strErrors, True)
                Catch ex As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & strErrors, MsgBoxStyle.Critical)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Returns True only when initialisation has not failed and both the Matten control and the
        ''' palette set exist and are not disposed. pMattenSettingsUC is not checked. With
        ''' SendErrMessage True, the False case also prints a hint to the command line.
        ''' </summary>
        Private Shared Function pMattenUCInitialized(SendErrMessage As Boolean) As Boolean
            Dim iRes As Boolean = False
            If Not pMattenUCInitFailed AndAlso
               pMattenUC IsNot Nothing AndAlso Not pMattenUC.IsDisposed AndAlso
               pMattenUCPalSet IsNot Nothing AndAlso Not pMattenUCPalSet.IsDisposed Then
                iRes = True
            Else
                If SendErrMessage Then
                        ISHAT_SendMessage("UserInterface für Matten nicht gestartet/initialisiert", True)
                End If
            End If
            pMattenUCInitialized = iRes
        End Function
        ''' <summary>
        ''' Gated by the customer name. Calling this command is what builds or re-shows the palette
        ''' that all ISHCT_Matten_* commands require through pMattenUCInitialized.
        ''' </summary>
        <CommandMethod("ISHCT_MattenDlg",
                      CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                         CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Mattendlg()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                ISHCT_Matten_UCInit()
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If
        End Sub
        ''' <summary>
        ''' Builds the Matten palette on first use and re-shows it later. Each control is recreated
        ''' only if missing or disposed, so repeated calls keep the user's current state.
        ''' </summary>
        Private Shared Sub ISHCT_Matten_UCInit()
            ' After one failure this branch is skipped for good, and the method only prints a
            ' message.
            If Not pMattenUCInitFailed Then
                Try
                    If pMattenUC Is Nothing OrElse pMattenUC.IsDisposed Then pMattenUC = New UC_CT_Matten
                    If pMattenSettingsUC Is Nothing OrElse pMattenSettingsUC.IsDisposed Then pMattenSettingsUC = New UC_CT_MattenGlobalSettings
                    ' Binding is redone on every call, so a recreated pMattenUC always has its
                    ' globalSettings shown in the settings property grid.
                    pMattenSettingsUC.PG_AppGlobal.SelectedObject = pMattenUC.globalSettings

                    ' The palette set is rebuilt only when it is missing or disposed. The two
                    ' controls are added as "Matten" and "Settings", in that order, so Activate(0)
                    ' selects "Matten".
                    If (pMattenUCPalSet Is Nothing OrElse pMattenUCPalSet.IsDisposed) AndAlso
                       pMattenUC IsNot Nothing AndAlso pMattenSettingsUC IsNot Nothing Then
                        ' AutoCAD uses the fixed GUID to identify this palette set across
                        ' sessions, so changing it makes AutoCAD treat it as a new palette.
                        pMattenUCPalSet = New AcadLib.Windows.PaletteSet("TORTERIO_CivilTools_Matten", New Guid("119C4E5D-0405-485E-A4E9-CD7A5E5A74C2"))
                        pMattenUCPalSet.MinimumSize = New System.Drawing.Size(400, 600)
                        pMattenUCPalSet.Dock = AcadLib.Windows.DockSides.None
                        pMattenUCPalSet.Add("Matten", pMattenUC)

                        pMattenUCPalSet.Add("Settings", pMattenSettingsUC)
                    End If

                    ' Runs on every call, so an existing but hidden palette is docked right,
                    ' switched to the first tab and made visible again.
                    If pMattenUC IsNot Nothing AndAlso pMattenSettingsUC IsNot Nothing AndAlso pMattenUCPalSet IsNot Nothing Then
                        pMattenUCPalSet.Dock = AcadLib.Windows.DockSides.Right
                        pMattenUCPalSet.Activate(0)
                        pMattenUCPalSet.Visible = True
                    End If
                Catch ex As System.Exception
                    MsgBox("Fehler beim Start des UserInterfaces" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                    ' Any exception during construction or display sets the permanent failure
                    ' flag.
                    pMattenUCInitFailed = True
                End Try
            Else
                ISHAT_SendMessage("UserInterface für Matten kann nicht gestartet werden", True)
            End If
        End Sub

        ''' <summary>
        ''' UsePickSet lets these Matten commands see the selection made before the command started.
        ''' Each one checks the customer gate, then pMattenUCInitialized, and only then calls into
        ''' ISHCT_Matten2.
        ''' </summary>
        <CommandMethod("ISHCT_Matten_CreateBaseBlock", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBaseBlock()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then
                    ' Passes the base block settings currently held by the palette control, so the
                    ' palette must have been opened with ISHCT_MattenDlg first.
                    ISHCT_Matten2.InsertBaseBlockManually(pMattenUC.baseBlockSettingsCurrent, Nothing)
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If


        End Sub

        <CommandMethod("ISHCT_Matten_DeleteBaseBlockResults", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_DeleteBaseBlockResults()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then
                    ISHCT_Matten2.deleteBaseBlockResults()
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub

        <CommandMethod("ISHCT_Matten_CreateBaseBlockAsBreak", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBaseBlockAsBreak()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then
                    ISHCT_Matten2.createBaseBlockAsBreak()
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub


        <CommandMethod("ISHCT_Matten_CreateBaseBlock_AlongCurve", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBaseBlock_AlongCurve()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                ' This command and the next two call the same routine and differ only in the two
                ' Boolean flags: (True, False), (True, True) and (False, False).
                If pMattenUCInitialized(True) Then ISHCT_Matten2.createAutoBaseBlocks(True, False)
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub


        <CommandMethod("ISHCT_Matten_CreateBaseBlock_AlongCurveRotated", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBaseBlock_AlongCurveRotated()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then ISHCT_Matten2.createAutoBaseBlocks(True, True)
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub

        <CommandMethod("ISHCT_Matten_CreateBaseBlock_Parallel", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBaseBlock_Parallel()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then ISHCT_Matten2.createAutoBaseBlocks(False, False)
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub

        <CommandMethod("ISHCT_Matten_UpdateSlaveBlocks", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_UpdateSlaveBlocks()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then ISHCT_Matten2.UpdateSlaveBlocks()
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub


        <CommandMethod("ISHCT_Matten_CreatePolysByBlock", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreatePolysByBlock()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then ISHCT_Matten2.createPolysByBlock(Nothing)
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub


        <CommandMethod("ISHCT_Matten_ModifyPolysByBlock", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_ModifyPolysByBlock()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then
                    ISHCT_Matten2.modifyPolysByBlock()
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub

        <CommandMethod("ISHCT_Matten_CreateBahnenByBlock", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten_CreateBahnenByBlock()
            Dim errMsg As String = ""
            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                If pMattenUCInitialized(True) Then ISHCT_Matten2.createBahnenByBlock(Nothing, Nothing)
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & errMsg, MsgBoxStyle.Critical)
            End If

        End Sub

        ''' <summary>
        ''' Older Matten entry points that skip the palette check. Each calls an ISHCT_Matten
        ''' routine that reports problems as a returned string, and reports in the same way as
        ''' ISHCT_AcPlBreak.
        ''' </summary>
        <CommandMethod("ISHCT_Matten01", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten01()
            Dim strErrors As String = ""

            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                Try
                    strErrors = ISHCT_Matten.ISHCT_MattenAchse()
                Catch ex As System.Exception
                    strErrors = ex.Message
                End Try

                If Not String.IsNullOrEmpty(strErrors) Then
                    Try
                        ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & strErrors, True)
                    Catch ex As System.Exception
                        MsgBox("Unbekannter Fehler" & vbCrLf & strErrors, MsgBoxStyle.Critical)
                    End Try
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & strErrors, MsgBoxStyle.Critical)
            End If
        End Sub


        <CommandMethod("ISHCT_Matten02", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_Matten02()
            Dim strErrors As String = ""

            If pCurrentRegisteredCompanyU = "DALVITIX" OrElse pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                Try
                    strErrors = ISHCT_Matten.ISHCT_SetBlock()
                Catch ex As System.Exception
                    strErrors = ex.Message
                End Try

                If Not String.IsNullOrEmpty(strErrors) Then
                    Try
                        ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & strErrors, True)
                    Catch ex As System.Exception
                        MsgBox("Unbekannter Fehler" & vbCrLf & strErrors, MsgBoxStyle.Critical)
                    End Try
                End If
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & strErrors, MsgBoxStyle.Critical)
            End If
        End Sub

        <CommandMethod("ISHCT_AcQpFlatten", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_AcQpFlatten()
            Dim frmqpflatten As F_Civil_AcQplFlatten = Nothing
            Try
                frmqpflatten = New F_Civil_AcQplFlatten
                frmqpflatten.ShowDialog()

            Catch ex As System.Exception
                Try
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Catch ex2 As System.Exception
                    MsgBox("Unbekannter Fehler" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
            Finally
                If frmqpflatten IsNot Nothing Then
                    If Not frmqpflatten.IsDisposed Then frmqpflatten.Dispose()
                    frmqpflatten = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Prompts for an entity and, if it is a Civil corridor, exports its feature lines as COGO
        ''' points into point group "PG1" through a point code selector built from that corridor.
        ''' Nothing happens for other entities or a cancelled prompt.
        ''' </summary>
        <CommandMethod("ISHCT_test", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                       CommandFlags.NoPaperSpace)>
        Public Shared Sub test()
            Dim lock As DocumentLock = Nothing
            Dim Trx As Transaction = Nothing

            Try

                Dim acdoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim selResult As Autodesk.AutoCAD.EditorInput.PromptEntityResult = acdoc.Editor.GetEntity("Select corridor: ")

                'get corridor
                If selResult IsNot Nothing AndAlso selResult.Status = PromptStatus.OK Then

                    Trx = acdoc.Database.TransactionManager.StartTransaction

                    Dim oObj As DBObject
                    oObj = Trx.GetObject(selResult.ObjectId, OpenMode.ForRead)

                    Dim oCorridor As Autodesk.Civil.DatabaseServices.Corridor = TryCast(oObj, Autodesk.Civil.DatabaseServices.Corridor)
                    If oCorridor IsNot Nothing Then

                        ' The document is locked only once a corridor is confirmed, because a
                        ' Session command must hold the lock before the export changes the
                        ' drawing.
                        lock = acdoc.LockDocument

                        Dim oCorFeatLinSel As Autodesk.Civil.DatabaseServices.CorridorPointCodeSelector = New Autodesk.Civil.DatabaseServices.CorridorPointCodeSelector(oCorridor)

                        Dim IDList As ObjectId = oCorridor.ExportFeatureLinesAsCogoPoints("PG1", oCorFeatLinSel)

                        Dim oObj2 As DBObject = Trx.GetObject(IDList, OpenMode.ForRead)

                        ' After Commit the transaction is disposed and set to Nothing here, so the
                        ' Finally block does not dispose it a second time.
                        Trx.Commit()
                        Trx.Dispose()
                        Trx = Nothing

                        Debug.Print("")
                    End If
                End If

            Catch ex As System.Exception
                MsgBox("Err. " & ex.Message, MsgBoxStyle.ApplicationModal)
            Finally
                If Trx IsNot Nothing Then
                    Trx.Dispose()
                    Trx = Nothing
                End If
                If lock IsNot Nothing Then
                    lock.Dispose()
                    lock = Nothing
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Locks the document, collects the point styles and hands them to
        ''' ISHCT_PointStyleScaleSymbSize with a fixed factor of 0.5 in one transaction.
        ''' </summary>
        <CommandMethod("ISHCT_PointStyleScaleSymbSize", CommandFlags.Modal Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                      CommandFlags.NoPaperSpace)>
        Public Shared Sub ISHCT_PointStyleScaleSymbSize()
            Dim lock As DocumentLock = Nothing
            Dim Trx As Transaction = Nothing

            Try

                Dim acdoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

                ' The lock is taken before the transaction because this Session command writes to
                ' the drawing.
                lock = acdoc.LockDocument
                Trx = acdoc.Database.TransactionManager.StartTransaction

                'get PointStyles
                Dim PointStylesRes As Object = ISHCT_getPointStyles(Trx)
                ' Changes are committed only when the scaling helper reports success. Otherwise
                ' Dispose in Finally aborts the transaction and every partial change is discarded.
                If PointStylesRes IsNot Nothing Then
                    'do scaling
                    If ISHCT_CivilFunctions.ISHCT_PointStyleScaleSymbSize(Trx, PointStylesRes, 0.5) Then
                        'Save Changes
                        Trx.Commit()
                    Else
                        MsgBox("Err. while scaling PointStyle SymbolSizes", MsgBoxStyle.ApplicationModal)
                    End If
                Else
                    MsgBox("No Point Styles found", MsgBoxStyle.ApplicationModal)
                End If


            Catch ex As System.Exception
                MsgBox("Err. " & ex.Message, MsgBoxStyle.ApplicationModal)
            Finally
                If Trx IsNot Nothing Then
                    Trx.Dispose()
                    Trx = Nothing
                End If
                If lock IsNot Nothing Then
                    lock.Dispose()
                    lock = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Prompts on the active document's editor for a number, with zero and negative values
        ''' allowed or refused as requested. Any status other than OK, such as a cancel, is turned
        ''' into an exception so callers can stop with a single Try.
        ''' </summary>
        Private Shared Function getDouble(MsgText As String, AllowZero As Boolean, AllowNegative As Boolean,
                                      DefaultValue As Double, UseDefaultValue As Boolean) As Double
            Dim res As Double = 0.0
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim getDblOpts As New PromptDoubleOptions(MsgText)
            getDblOpts.AllowZero = AllowZero
            getDblOpts.AllowNegative = AllowNegative
            ' The default is applied only when UseDefaultValue is True. Otherwise DefaultValue is
            ' ignored and an empty reply is not accepted as a value.
            If UseDefaultValue Then
                getDblOpts.DefaultValue = DefaultValue
                getDblOpts.UseDefaultValue = True
            End If

            Dim getDlgres As PromptDoubleResult = ed.GetDouble(getDblOpts)
            If getDlgres.Status = PromptStatus.OK Then
                res = getDlgres.Value
            Else
                Throw New System.Exception("GetDouble ended in " & getDlgres.Status.ToString)
            End If

            Return res
        End Function

        ''' <summary>
        ''' String version of getDouble. AllowSpaces lets the reply contain spaces, so the space bar
        ''' does not end input. Non-OK results throw in the same way.
        ''' </summary>
        Private Shared Function getString(MsgText As String, DefaultValue As String, UseDefaultValue As Boolean) As String
            Dim res As String = ""
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim psOpt As New PromptStringOptions(MsgText)
            psOpt.AllowSpaces = True
            If UseDefaultValue Then
                psOpt.DefaultValue = DefaultValue
                psOpt.UseDefaultValue = True
            End If

            Dim getDlgres As PromptResult = ed.GetString(psOpt)
            If getDlgres.Status = PromptStatus.OK Then
                res = getDlgres.StringResult
            Else
                Throw New System.Exception("GetDouble ended in " & getDlgres.Status.ToString)
            End If

            Return res
        End Function

        ''' <summary>
        ''' Point prompt with no base point and no empty reply allowed. It returns the picked point
        ''' or throws on any non-OK status.
        ''' </summary>
        Private Shared Function getPoint(MsgText As String) As Point3d
            Dim res As Point3d = Point3d.Origin
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim gpOpt As New PromptPointOptions(MsgText)
            gpOpt.AllowNone = False
            gpOpt.UseBasePoint = False

            Dim getDlgres As PromptPointResult = ed.GetPoint(gpOpt)
            If getDlgres.Status = PromptStatus.OK Then
                res = getDlgres.Value
            Else
                Throw New System.Exception("GetDouble ended in " & getDlgres.Status.ToString)
            End If

            Return res
        End Function

        ''' <summary>
        ''' Developer test commands are gated only by the Like pattern on the customer name, and the
        ''' check runs before any document work.
        ''' </summary>
        <CommandMethod("ANTEST_ISHCT_GetTextPos", CommandFlags.Modal Or CommandFlags.UsePickSet Or CommandFlags.Session Or CommandFlags.NoBlockEditor Or
                   CommandFlags.NoPaperSpace)>
        Public Shared Sub ANTEST_ISHCT_GetTextPos()
            Dim strErrors As String = ""

            ' ANTEST commands are limited to customer names matching "TORTERIO_*". The Matten
            ' customer is not included.
            If pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                runGetTextPos()
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & strErrors, MsgBoxStyle.Critical)
            End If
        End Sub

        ''' <summary>What ANTEST_ISHCT_GetTextPos runs once the licence check has passed.</summary>
        Private Shared Sub runGetTextPos()
                ' Prompts for an object after locking and starting the transaction. A Civil COGO
                ' point has its label moved, and any other pick is committed unchanged.
                Dim acDoc As Document = ISHAT_getActiveAcadDoc()
                Dim aclock As DocumentLock = Nothing
                Dim actrx As Transaction = Nothing
                Try

                    aclock = acDoc.LockDocument
                    actrx = acDoc.Database.TransactionManager.StartTransaction

                    Dim selResult As PromptEntityResult = acDoc.Editor.GetEntity("Select object: ")

                    If selResult IsNot Nothing AndAlso selResult.Status = PromptStatus.OK Then
                        'select an Object
                        Dim oAcObj As DBObject = actrx.GetObject(selResult.ObjectId, OpenMode.ForRead)
                        Dim oObj As Autodesk.Civil.DatabaseServices.CogoPoint = TryCast(oAcObj, Autodesk.Civil.DatabaseServices.CogoPoint)
                        If (oObj IsNot Nothing) Then
                            ' The object was opened ForRead, so it is upgraded before its label
                            ' location is written.
                            If Not oObj.IsWriteEnabled Then oObj.UpgradeOpen()

                            ' Moves the label one drawing unit down and left and keeps Z. A label
                            ' at (10, 20, 5) ends up at (9, 19, 5).
                            oObj.LabelLocation = New Point3d(oObj.LabelLocation.X - 1,
                                                             oObj.LabelLocation.Y - 1,
                                                             oObj.LabelLocation.Z)

                            Debug.Print("")
                        Else

                        End If
                    Else

                    End If

                    ' Commit runs even when nothing was picked or changed; the label move is kept
                    ' only because of this Commit.
                    actrx.Commit()
                Catch ex As System.Exception
                    ISHAT_SendMessage("Unbekannter Fehler" & vbCrLf & ex.Message, True)
                Finally
                    If actrx IsNot Nothing Then
                        actrx.Dispose()
                        actrx = Nothing
                    End If
                    If aclock IsNot Nothing Then
                        aclock.Dispose()
                        aclock = Nothing
                    End If
                End Try

        End Sub


        ''' <summary>
        ''' This command and its FindModifications companion have no CommandFlags, so they take
        ''' AutoCAD's defaults.
        ''' </summary>
        <CommandMethod("ANTEST_ISHCT_DecCharToComma")>
        Public Shared Sub ANTEST_ISHCT_DecCharToComma()
            Dim strErrors As String = ""

            If pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                runDecCharToComma()
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & strErrors, MsgBoxStyle.Critical)
            End If
        End Sub

        ''' <summary>What ANTEST_ISHCT_DecCharToComma runs once the licence check has passed.</summary>
        Private Shared Sub runDecCharToComma()
                ' Walks every handle of the drawing in one transaction. Each Civil style object
                ' has known text tokens in its text properties rewritten by convertItem, every
                ' changed style is tagged with encrypted XData, and the count is reported at the
                ' end.
                Dim acDoc As Document = ISHAT_getActiveAcadDoc()
                Dim aclock As DocumentLock = Nothing
                Dim actrx As Transaction = Nothing
                Dim modCount As Int64 = 0
                Try

                    aclock = acDoc.LockDocument
                    actrx = acDoc.Database.TransactionManager.StartTransaction

                    ' The XData application name must exist in the RegApp table before
                    ' markStyleWithTORTERIO can attach XData with it, so it is registered first in
                    ' the same transaction.
                    createXDataApp(acDoc.Database, actrx)

                    ' handSeedLastPrev is declared but not read in this method.
                    Dim handSeedLastPrev As New SortedList(Of String, String)
                    Dim i As Int64 = 1
                    ' Handseed is the next handle the database would assign, so handles 1 to that
                    ' value cover every object the drawing can contain. Many numbers in between
                    ' map to nothing, and TryGetObjectId skips them.
                    Dim il As Int64 = acDoc.Database.Handseed.Value
                    While i <= il
                        Dim hhandle As New Autodesk.AutoCAD.DatabaseServices.Handle(i)
                        Dim haID As ObjectId = ObjectId.Null

                        If acDoc.Database.TryGetObjectId(hhandle, haID) Then
                            If haID.IsValid AndAlso Not haID.IsErased Then
                                Dim bSaveRequired As Boolean = False
                                ' The filter uses the DXF name of the object's runtime class,
                                ' upper-cased so the Like patterns below can be all upper case.
                                Dim haType As String = haID.ObjectClass.DxfName.ToUpper
                                If haType = "AECC_LABEL_TEXT_STYLE" Then
                                    Debug.Print("")
                                ElseIf haType Like "*PROFILEVIEW*" OrElse haType Like "*PROFILE_VIEW*" Then
                                    Debug.Print("")
                                ElseIf haType Like "AEC*TABLE*STYLE" Then
                                    Debug.Print("")
                                End If

                                ' Like pattern: any DXF name that starts with AEC and contains
                                ' STYLE is converted. AECC_LABEL_TEXT_STYLE, for example, matches.
                                If haType Like "AEC*STYLE*" Then
                                    Dim haLayObj As DBObject = actrx.GetObject(haID, OpenMode.ForWrite)

                                    ' convertItem returns how many text values it rewrote inside
                                    ' this style and its nested Civil objects. Zero means the
                                    ' style is left untouched and is not tagged.
                                    Dim convertCount As Integer = convertItem(haLayObj)
                                    If convertCount > 0 Then
                                        bSaveRequired = True
                                        modCount += convertCount
                                    End If
                                End If

                                'anpassen
                                If bSaveRequired Then
                                    ' Getting the same id again in the same transaction returns
                                    ' the object already open for write. The style itself is
                                    ' tagged even if only a nested item changed.
                                    Dim haLayObj As DBObject = actrx.GetObject(haID, OpenMode.ForWrite)
                                    markStyleWithTORTERIO(haLayObj)
                                End If
                            End If
                        End If

                        i += 1
                        ' The check runs after the increment, so progress is printed at i = 2000,
                        ' 4000 and so on. vbCr with no new line lets each progress line overwrite
                        ' the last.
                        If i Mod 2000 = 0 Then
                            ISHAT_SendMessage(vbCr & "Objects scanned: " & i.ToString & " / modified: " & modCount.ToString, False)
                        End If
                    End While

                    ' A single transaction covers the whole drawing. If anything throws before
                    ' Commit, Dispose in Finally aborts it and every change is discarded, so none
                    ' is counted.
                    actrx.Commit()
                Catch ex As System.Exception
                    ISHAT_SendMessage("Unbekannter Fehler, keine Objekte geändert" & vbCrLf & ex.Message, True)
                    modCount = 0
                Finally
                    If actrx IsNot Nothing Then
                        actrx.Dispose()
                        actrx = Nothing
                    End If
                    If aclock IsNot Nothing Then
                        aclock.Dispose()
                        aclock = Nothing
                    End If
                End Try

                ' The message box appears on success and on failure. After a failure it reports
                ' zero.
                MsgBox("Objects modified: " & modCount.ToString &
                       vbNewLine & vbNewLine &
                       "Please save and close the dwg-file and open it again to update the display", MsgBoxStyle.ApplicationModal)
        End Sub


        ''' <summary>
        ''' Read-only report of which objects carry the tags written by DecCharToComma. The only
        ''' change it can commit is the RegApp record that createXDataApp adds if it is missing.
        ''' </summary>
        <CommandMethod("ANTEST_ISHCT_DecCharToComma_FindModifications")>
        Public Shared Sub ANTEST_ISHCT_DecCharToComma_FindModifications()
            Dim strErrors As String = ""

            If pCurrentRegisteredCompanyU Like "TORTERIO_*" Then
                runDecCharToComma_FindModifications()
            Else
                MsgBox("Nicht registriertes Command" & vbCrLf & strErrors, MsgBoxStyle.Critical)
            End If
        End Sub

        ''' <summary>What ANTEST_ISHCT_DecCharToComma_FindModifications runs once the licence check has passed.</summary>
        Private Shared Sub runDecCharToComma_FindModifications()
                Dim acDoc As Document = ISHAT_getActiveAcadDoc()
                Dim aclock As DocumentLock = Nothing
                Dim actrx As Transaction = Nothing
                Dim scanCount As Int64 = 0
                Dim modCount As Int64 = 0
                ' Keys are "name|||DXF type|||decrypted user|||" and values count how often that
                ' key occurs. The SortedList keeps the report in key order.
                Dim dctList As New SortedList(Of String, Integer)
                Try

                    aclock = acDoc.LockDocument
                    actrx = acDoc.Database.TransactionManager.StartTransaction

                    createXDataApp(acDoc.Database, actrx)

                    Dim il As Int64 = acDoc.Database.Handseed.Value

                    ' This loop starts at handle 0 and includes the Handseed value. scanCount
                    ' counts every handle number tried, not only live objects.
                    For i = 0 To il
                        Dim hhandle As New Autodesk.AutoCAD.DatabaseServices.Handle(i)
                        Dim haID As ObjectId = ObjectId.Null

                        If acDoc.Database.TryGetObjectId(hhandle, haID) Then
                            If haID.IsValid AndAlso Not haID.IsErased Then
                                Dim bHandEnty As Boolean = False
                                Dim haType As String = haID.ObjectClass.DxfName.ToUpper

                                ' Only AEC-prefixed DXF classes are opened at all, which keeps the
                                ' scan cheap on large drawings.
                                If haType Like "AEC*" Then
                                    Dim haLayObj As DBObject = actrx.GetObject(haID, OpenMode.ForRead)
                                    ' Only Civil objects that carry some XData can hold a mark.
                                    ' Others (AEC base objects among them) are skipped without
                                    ' reading.
                                    If haLayObj.XData Is Nothing OrElse TypeOf haLayObj IsNot Autodesk.Civil.DatabaseServices.DBObject Then

                                    Else
                                        ' The cast cannot fail here because the TypeOf test above
                                        ' has already excluded other types.
                                        Dim aName As String = CType(haLayObj, Autodesk.Civil.DatabaseServices.DBObject).Name

                                        ' Reads only the XData of the tag application, using the
                                        ' same x-stripped name that createXDataApp and
                                        ' markStyleWithTORTERIO use.
                                        Dim erb As ResultBuffer = haLayObj.GetXDataForApplication(RegAppTableName.Replace("x", ""))
                                        ' Yields the decrypted user and domain string, or "" when
                                        ' the object has no tag or the value does not decrypt.
                                        Dim torteRioMod = markStyleWithTORTERIO_READ(erb)
                                        If Not String.IsNullOrEmpty(torteRioMod) Then
                                            Dim torteRioModAsString As String = aName & "|||" & haType & "|||" & torteRioMod & "|||"
                                            If dctList.ContainsKey(torteRioModAsString) Then
                                                dctList(torteRioModAsString) += 1
                                            Else
                                                dctList.Add(torteRioModAsString, 1)
                                            End If
                                            modCount += 1
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Progress is printed every 100000 handle numbers.
                        scanCount += 1
                        If scanCount Mod 100000 = 0 Then
                            ISHAT_SendMessage(vbCr & "Objects scanned: " & scanCount.ToString, False)
                        End If
                    Next

                    actrx.Commit()
                Catch ex As System.Exception
                    ISHAT_SendMessage("Unbekannter Fehler, Suche unvollständig" & vbCrLf & ex.Message, True)
                Finally
                    If actrx IsNot Nothing Then
                        actrx.Dispose()
                        actrx = Nothing
                    End If
                    If aclock IsNot Nothing Then
                        aclock.Dispose()
                        aclock = Nothing
                    End If
                End Try

                ' The report goes to a new file with a GUID name in the user's temp folder, so
                ' earlier reports are never overwritten. Its path is shown in the final message.
                Dim resFile = System.IO.Path.GetTempPath() & Guid.NewGuid.ToString & ".txt"
                Dim resContent As String = ""
                For Each itm As KeyValuePair(Of String, Integer) In dctList
                    ' The count is padded with 12 spaces and cut to the last 10 characters, which
                    ' right-aligns it. A count of 7 becomes nine spaces and "7", followed by "..."
                    ' and the key.
                    resContent &= Strings.Right(Space(12) & itm.Value.ToString, 10) & "..." & itm.Key & vbNewLine
                Next
                ' Writes even after a failed scan. In that case the file holds the partial results
                ' gathered so far.
                IO.File.WriteAllText(resFile, resContent)

                MsgBox("Objects scanned: " & scanCount.ToString & " / Modifications found: " & modCount.ToString & vbNewLine & "Result: " & resFile, MsgBoxStyle.ApplicationModal)
        End Sub

        ''' <summary>
        ''' Swaps fixed two-letter tokens that sit after a "|" and before another "|" or a ")": AP
        ''' becomes AC and GC becomes GP. "x|AP|y" gives "x|AC|y" and "|GC)" gives "|GP)".
        ''' ConvertedText is assigned only when at least one swap occurred; otherwise the caller's
        ''' value stays unchanged.
        ''' </summary>
        Private Shared Function convertItemText(ByRef SourceText As String, ByRef ConvertedText As String) As Boolean
            Dim succ As Boolean = False
            Dim resText As String = SourceText

            ' Chr(124) is "|" and Chr(41) is ")". Tokens are replaced only with these neighbours,
            ' so a plain "AP" inside other text is left alone.
            If resText.Contains(Chr(124) & "AP" & Chr(124)) Then
                resText = resText.Replace(Chr(124) & "AP" & Chr(124), Chr(124) & "AC" & Chr(124))
                succ = True
            End If
            If resText.Contains(Chr(124) & "AP" & Chr(41)) Then
                resText = resText.Replace(Chr(124) & "AP" & Chr(41), Chr(124) & "AC" & Chr(41))
                succ = True
            End If
            If resText.Contains(Chr(124) & "GC" & Chr(124)) Then
                resText = resText.Replace(Chr(124) & "GC" & Chr(124), Chr(124) & "GP" & Chr(124))
                succ = True
            End If
            If resText.Contains(Chr(124) & "GC" & Chr(41)) Then
                resText = resText.Replace(Chr(124) & "GC" & Chr(41), Chr(124) & "GP" & Chr(41))
                succ = True
            End If

            If succ Then
                ConvertedText = resText
            End If

            Return succ
        End Function

        ''' <summary>
        ''' Recursively walks a Civil object by reflection and returns how many text values it
        ''' rewrote. PropertyMText values are converted directly. Properties whose type is a Civil
        ''' type are followed, including enumerables and indexed properties. Properties named Text,
        ''' LabelText or ContentString are converted as strings. Nothing is converted for Nothing or
        ''' for types outside the Civil namespace.
        ''' </summary>
        Private Shared Function convertItem(ByRef Obj As Object) As Integer
            Dim resModCounter As Integer = 0
            If Obj IsNot Nothing Then
                ' Matching uses the upper-cased full type name, so any namespace ending in
                ' .CIVIL.PROPERTYMTEXT is handled here.
                If Obj.GetType().FullName.ToUpper Like "*.CIVIL.PROPERTYMTEXT" Then
                    'Text must be extracted and then saved
                    Dim objPMText As Autodesk.Civil.PropertyMText = CType(Obj, Autodesk.Civil.PropertyMText)
                    Dim objPMTextStr As String = objPMText.Value
                    Dim objPMTextResStr As String = objPMTextStr
                    If convertItemText(objPMTextStr, objPMTextResStr) Then
                        objPMText.Value = objPMTextResStr
                        resModCounter += 1

                        markStyleWithTORTERIO(TryCast(Obj, DBObject))
                    End If
                ElseIf Obj.GetType().FullName.ToUpper Like "*COLUMNSTYLECOLLECTION_XXX" Then
                    Debug.Print("")
                ElseIf Obj.GetType().FullName.ToUpper Like "AUTODESK.CIVIL.*" Then
                    'SEARCH in object
                    Dim pis() As System.Reflection.PropertyInfo = Obj.GetType().GetProperties()

                    ' Every public property is inspected. Read failures on a single property are
                    ' swallowed so one unreadable property does not stop the walk of the rest.
                    For i As Integer = 0 To pis.Length - 1
                        Dim pi As System.Reflection.PropertyInfo = pis(i)
                        ' The Like test on the property's type name decides whether to recurse.
                        ' Nested styles, components and collections in Civil namespaces are
                        ' followed.
                        If pi.PropertyType.FullName.ToUpper Like "*.CIVIL.*" Then
                            'convert
                            Try
                                ' A property getter that needs an index throws
                                ' TargetParameterCountException here, which sends the property to
                                ' the indexed loop below.
                                Dim aObj As System.Object = pi.GetValue(Obj)

                                ' Collections are walked element by element, and each element is
                                ' converted recursively.
                                If TypeOf (aObj) Is IEnumerable Then
                                    'enum
                                    For Each eObj As Object In CType(aObj, IEnumerable)
                                        resModCounter += convertItem(eObj)
                                    Next
                                Else
                                    resModCounter += convertItem(aObj)
                                End If
                            Catch ex_tpce As System.Reflection.TargetParameterCountException
                                ' Indexed property: tries indices 0, 1, 2 and so on until the
                                ' getter returns Nothing or throws, which is taken as the end of
                                ' the collection.
                                Dim cntr As Integer = 0
                                While True
                                    Try
                                        Dim aObj As System.Object = pi.GetValue(Obj, {cntr})
                                        If aObj IsNot Nothing Then
                                            resModCounter += convertItem(aObj)
                                        Else
                                            Exit While 'end of collection
                                        End If
                                        cntr += 1
                                    Catch ex3 As System.Exception
                                        Exit While 'End of collection or other issue - nevermind
                                    End Try
                                End While
                            Catch ex2 As System.Exception
                                'nevermind
                            End Try
                        ElseIf pi.Name.ToUpper = "TEXT" OrElse pi.Name.ToUpper = "LABELTEXT" OrElse pi.Name.ToUpper = "CONTENTSTRING" Then
                            ' Text-like properties are read as strings and written back through
                            ' the same PropertyInfo only when convertItemText changed them.
                            ' Read-only properties throw on SetValue and are skipped silently.
                            Try
                                'traditionally string
                                Dim aText As System.String = pi.GetValue(Obj)
                                Dim aTextRes As String = aText
                                If convertItemText(aText, aTextRes) Then
                                    pi.SetValue(Obj, aTextRes)
                                    resModCounter += 1

                                    ' Marks the owning object only if it is a DBObject. TryCast
                                    ' gives Nothing otherwise, and markStyleWithTORTERIO ignores
                                    ' Nothing.
                                    markStyleWithTORTERIO(TryCast(Obj, DBObject))
                                End If
                            Catch ex As System.Exception
                                'nevermind
                            End Try
                        ElseIf pi.Name.ToUpper Like "*COLUMN*X" Then
                            ' This branch only hits a Debug.Print and changes nothing.
                            Debug.Print("")
                        End If
                    Next
                End If
            End If

            Return resModCounter
        End Function


        ''' <summary>
        ''' Writes the three-value tag to the object. It upgrades the object to write if needed, and
        ''' Nothing is ignored. Customer and user are encrypted with lockStr; if building any of
        ''' them throws, the remaining values stay "".
        ''' </summary>
        Private Shared Sub markStyleWithTORTERIO(ByRef DbObj As DBObject)
            If DbObj IsNot Nothing Then
                If Not DbObj.IsWriteEnabled Then DbObj.UpgradeOpen()

                Dim regAppName As String = ""
                Dim regAppCustomer As String = ""
                Dim regAppUser As String = ""
                Try
                    regAppName = RegAppTableName.Replace("x", "")
                    regAppCustomer = lockStr("IngenieurStudioALSAVEX")
                    ' The user value joins the Windows account name and the machine's DNS domain
                    ' name with "|||". This is the string that the FindModifications report later
                    ' decrypts and shows.
                    regAppUser = lockStr(System.Security.Principal.WindowsIdentity.GetCurrent().Name & "|||" & IPGlobalProperties.GetIPGlobalProperties().DomainName)
                Catch ex2 As System.Exception
                End Try

                ' XData layout that markStyleWithTORTERIO_READ depends on: application name
                ' (1001), encrypted customer (1000), encrypted user (1000). Do not reorder these
                ' or insert values in front of them. A 1000 string holds at most 255 characters. A
                ' UTF-8 plaintext of 183 bytes pads to 184 cipher bytes, which becomes 248 Base64
                ' characters, so longer user or domain names can exceed that limit.
                Dim TVList() As TypedValue = {New TypedValue(DxfCode.ExtendedDataRegAppName, regAppName),
                                              New TypedValue(DxfCode.ExtendedDataAsciiString, regAppCustomer),
                                              New TypedValue(DxfCode.ExtendedDataAsciiString, regAppUser)}
                DbObj.XData = New ResultBuffer(TVList)
            End If
        End Sub

        ''' <summary>
        ''' Decrypts the third XData value. The result is whatever lockStr encrypted for the user
        ''' field, or "" when it cannot be read.
        ''' </summary>
        Private Shared Function markStyleWithTORTERIO_READ(ByRef ResBuf As ResultBuffer) As String
            Dim resStr As String = ""
            If ResBuf IsNot Nothing AndAlso ResBuf.AsArray().Length >= 3 Then
                ' Index 2 is the third value written by markStyleWithTORTERIO: [0] is the app
                ' name, [1] the customer and [2] the user. Any buffer with fewer than three values
                ' yields "", and so does a value that will not decrypt.
                resStr = unlockStr(ResBuf.AsArray()(2).Value.ToString)
            End If
            Return resStr
        End Function

        ''' <summary>
        ''' Adds the XData application name to the RegApp table if it is missing. AutoCAD rejects
        ''' XData whose application name is not registered, so this must run before any tagging.
        ''' </summary>
        Private Shared Sub createXDataApp(ByRef AcadDocDB As Database, ByRef TrAct As Transaction)
            'Workers
            Dim appsTab As RegAppTable = TrAct.GetObject(AcadDocDB.RegAppTableId, OpenMode.ForRead, False)
            ' The table is upgraded to write only when a record must be added, so an existing
            ' registration leaves the table untouched.
            If Not appsTab.Has(RegAppTableName.Replace("x", "")) Then
                If Not appsTab.IsWriteEnabled Then
                    appsTab.UpgradeOpen()
                End If

                Dim appTabRec As RegAppTableRecord = New RegAppTableRecord()
                appTabRec.Name = RegAppTableName.Replace("x", "")
                appsTab.Add(appTabRec)
                ' Registers the new record with the transaction so it is committed or aborted
                ' together with the other changes.
                TrAct.TransactionManager.AddNewlyCreatedDBObject(appTabRec, True)
            End If
        End Sub



        ''' <summary>
        ''' Encrypts a string with the shared TripleDES settings and returns Base64. Null or empty
        ''' input, and any encryption error, give "". A 20-byte UTF-8 input pads to 24 cipher bytes
        ''' and yields 32 Base64 characters.
        ''' </summary>
        Private Shared Function lockStr(Str As String) As String
            Dim ret As String = ""
            If Not String.IsNullOrEmpty(Str) Then
                Dim tdes As TripleDESCryptoServiceProvider = getLockProv2()
                Try
                    Dim oICryptoTransform As ICryptoTransform = tdes.CreateEncryptor()
                    Dim encBytes() As Byte = pUTF8Enc.GetBytes(Str)
                    ' TransformFinalBlock applies PKCS7 padding, so the output is always a whole
                    ' number of 8-byte blocks and always longer than the input.
                    Dim resBytes() As Byte = oICryptoTransform.TransformFinalBlock(encBytes, 0, encBytes.Length)
                    ret = Convert.ToBase64String(resBytes)
                Catch ex As System.Exception
                Finally
                    If tdes IsNot Nothing Then
                        ' Clear releases the provider and wipes its key material from memory. A
                        ' fresh provider is built on every call, so none is shared between calls.
                        tdes.Clear()
                    End If
                End Try
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Reverses lockStr: Base64 decode, TripleDES decrypt, then UTF-8 decode. Empty input,
        ''' invalid Base64, wrong padding or any other failure returns "" instead of throwing.
        ''' </summary>
        Private Shared Function unlockStr(Str As String) As String
            Dim ret As String = ""
            If Not String.IsNullOrEmpty(Str) Then
                Dim tdes As TripleDESCryptoServiceProvider = getLockProv2()
                Try
                    Dim oICryptoTransform As ICryptoTransform = tdes.CreateDecryptor()
                    Dim decBytes() As Byte = Convert.FromBase64String(Str)
                    Dim resBytes() As Byte = oICryptoTransform.TransformFinalBlock(decBytes, 0, decBytes.Length)
                    ret = pUTF8Enc.GetString(resBytes)
                Catch ex As System.Exception
                Finally
                    If tdes IsNot Nothing Then
                        tdes.Clear()
                    End If
                End Try
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Builds the cipher used by lockStr and unlockStr. The key comes from hashing pEKey2, so
        ''' any change to that constant makes every existing tag unreadable.
        ''' </summary>
        Private Shared Function getLockProv2() As TripleDESCryptoServiceProvider
            Dim MD5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
            ' MD5 gives 16 bytes, which TripleDES accepts as a two-part key.
            Dim md5Bytes() As Byte = MD5.ComputeHash(pUTF8Enc.GetBytes(pEKey2))
            MD5.Clear()

            Dim tdes As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider()
            tdes.Key = md5Bytes
            ' ECB needs no IV, so the same key alone decrypts any stored value. Identical
            ' plaintexts always produce identical ciphertexts.
            tdes.Mode = CipherMode.ECB
            tdes.Padding = PaddingMode.PKCS7

            Return tdes
        End Function
    End Class
End Class
