' Writes the form's current flight plan to every simulator or add-on format whose checkbox is
' ticked, then closes the form. The export click first requires a plan with both airports set and
' a non-empty base name, and it copies that name into the plan. It then handles each ticked format
' on its own, in a fixed order: the format's configured folder must exist, a path is built from
' the folder and base name, the extension is added if it is missing, and the matching export
' method on the plan is called. A missing folder shows a message and the handler moves on to the
' next format. Only the X-Plane 11 write is wrapped in Try, so an exception from any other export
' method leaves the handler before the later formats are written and before the form closes.
Imports System.IO

Partial Public Class frmFPExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each format block below uses the same pattern of folder check, name building and writer
    ''' call, so a new format can be added as one more block in this chain.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim fp As FltPlan = Me.FlightPlan
        ' OrElse stops at the first true test, so the airport properties are never read on a
        ' Nothing plan. A plan that is missing either airport is refused in the same way as no
        ' plan: nothing is written and the form stays open.
        If fp Is Nothing OrElse fp.DestinationAirport Is Nothing OrElse fp.DepartureAirport Is Nothing Then
            Dim result = MsgBox("No Active Flight Plan Selected. Select a plan to export", MsgBoxStyle.MsgBoxSetForeground, "Flight Plan Export")
            Exit Sub
        End If
        ' Only a zero length is refused here, so a name made only of spaces passes and is used as
        ' the file name.
        If txtBaseFileName.Text.Length = 0 Then
            MsgBox("Saved Flight Plan Name Required. " & _
                   "Please enter a name to save a flight plan (i.e. KLAX-KENV ILS27).", MsgBoxStyle.MsgBoxSetForeground, "Flight Plan Name")
            Exit Sub
        End If
        Dim BaseName As String = txtBaseFileName.Text
        ' The name is stored on the plan before any writer runs, so every format sees it. The
        ' change remains even when no box is ticked or every folder is missing.
        fp.Name = BaseName
        If chkFSXExport.Checked = True Then
            If Directory.Exists(gFSXFltPlanPath) = True Then
                Dim FName As String = ""
                ' With overwriting off, GetNewFileName gets the folder, base name and extension,
                ' and its result may already end in the extension. With overwriting on, the path
                ' is joined directly, and nothing here checks for an existing file. For example,
                ' folder C:\Plans and name KLAX-KENV give C:\Plans\KLAX-KENV, and then .PLN is
                ' added.
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gFSXFltPlanPath, BaseName, ".PLN")
                Else
                    FName = gFSXFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The EndsWith test avoids a doubled extension when GetNewFileName already
                ' returned one, or when the typed name ends in .PLN. The test is case-sensitive,
                ' so a name ending in lowercase .pln still gets .PLN added. The FSX box uses the
                ' same writer and False flag as the P3D block.
                fp.ExportToP3DFile(FName & IIf(FName.EndsWith(".PLN") = True, "", ".PLN"), False)
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' This block is the same as the FSX block but uses the P3D folder, so ticking both boxes
        ' writes the same content to two folders.
        If chkP3DExport.Checked = True Then
            If Directory.Exists(gP3DFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gP3DFltPlanPath, BaseName, ".PLN")
                Else
                    FName = gP3DFltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExportToP3DFile(FName & IIf(FName.EndsWith(".PLN") = True, "", ".PLN"), False)
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' MSFS has its own writer, which takes only the path and no flag.
        If chkMSFSExport.Checked = True Then
            If Directory.Exists(gMSFSFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gMSFSFltPlanPath, BaseName, ".PLN")
                Else
                    FName = gMSFSFltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExportToMSFSFile(FName & IIf(FName.EndsWith(".PLN") = True, "", ".PLN"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' X-Plane 10, X-Plane 11, xFMC and Flt1 all use .fms. If their folders are configured the
        ' same and overwriting is on, they build identical paths, and the block that runs later
        ' targets the same file.
        If chkXP10Export.Checked = True Then
            If Directory.Exists(gXPlane10FltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gXPlane10FltPlanPath, BaseName, ".fms")
                Else
                    FName = gXPlane10FltPlanPath & String.Concat("\", BaseName)
                End If
                FName = FName.Replace(".fms", ".fms")
                fp.ExportToXPlaneFMSFile(FName & IIf(FName.EndsWith(".fms") = True, "", ".fms"))
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        If chkXP11Export.Checked = True Then
            If Directory.Exists(gXPlane11FltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gXPlane11FltPlanPath, BaseName, ".fms")
                Else
                    FName = gXPlane11FltPlanPath & String.Concat("\", BaseName)
                End If
                FName = FName.Replace(".fms", ".fms")
                ' A format that cannot be written shows why, and the formats after it are still written.
                Try
                    fp.ExportToXPlane11FMSFile(FName & IIf(FName.EndsWith(".fms") = True, "", ".fms"))
                Catch ex As Exception
                    ' The exception's message is shown to the user, and then the handler continues
                    ' with the Aerosoft and later blocks.
                    MsgBox("X-Plane 11 Flight Plan Not Written: " & ex.Message, MsgBoxStyle.MsgBoxSetForeground, "Export")
                End Try
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        'Aerosoft Airbus Route File
        If chkAerosoftExport.Checked = True Then
            If Directory.Exists(gAerosoftFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gAerosoftFltPlanPath, BaseName, ".flp")
                Else
                    FName = gAerosoftFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The Aerosoft and FlightFactor blocks both use .flp but have separate folders and
                ' writers.
                fp.ExportToAerosoftAirbus_FLP(FName & IIf(FName.EndsWith(".flp") = True, "", ".flp"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        'FlightFactor Airbus Route File
        If chkFltFactorExport.Checked = True Then
            If Directory.Exists(gFlightFactorFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gFlightFactorFltPlanPath, BaseName, ".flp")
                Else
                    FName = gFlightFactorFltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExportToFlightFactor_FLP(FName & IIf(FName.EndsWith(".flp") = True, "", ".flp"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' Garmin GFP File
        If Me.chkGTNExport.Checked = True Then
            If Directory.Exists(gGTNFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gGTNFltPlanPath, BaseName, ".gfp")
                Else
                    FName = gGTNFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The second argument is the inverse of the exclude checkbox, so ticking exclude
                ' passes False and leaving it clear passes True.
                fp.ExportToGTN_GFP(FName & IIf(FName.EndsWith(".gfp") = True, "", ".gfp"), Not Me.chkGTNExcludeLatLon.Checked)
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' Universal FMC File
        If Me.chkUFMCExport.Checked = True Then
            If Directory.Exists(gUFMCFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gUFMCFltPlanPath, BaseName, ".ufmc")
                Else
                    FName = gUFMCFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The Universal FMC extension .ufmc has five characters after the dot. The
                ' EndsWith check covers it the same way as the three-letter extensions.
                fp.ExportToUFMCFormat(FName & IIf(FName.EndsWith(".ufmc") = True, "", ".ufmc"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' XFMC
        If Me.chkxFMCExport.Checked = True Then
            If Directory.Exists(gxFMCFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gxFMCFltPlanPath, BaseName, ".fms")
                Else
                    FName = gxFMCFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The xFMC writer receives a full file path in the same way as the other writers.
                fp.ExportToXFMCString(FName & IIf(FName.EndsWith(".fms") = True, "", ".fms"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If

        If Me.chkTextLineExport.Checked = True Then
            If Directory.Exists(gTextLineFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gTextLineFltPlanPath, BaseName, ".txt")
                Else
                    FName = gTextLineFltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExportToTextString(FName & IIf(FName.EndsWith(".txt") = True, "", ".txt"))
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If

        If Me.chkTFDiExport.Checked = True Then
            If Directory.Exists(gTFDiFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    ' TFDi uses a lowercase .pln extension, so its EndsWith test and
                    ' GetNewFileName call differ in case from the PLN blocks.
                    FName = GetNewFileName(gTFDiFltPlanPath, BaseName, ".pln")
                Else
                    FName = gTFDiFltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExporttoTFDiFile(FName & IIf(FName.EndsWith(".pln") = True, "", ".pln"))
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        ' PMDG 73 Default Route File Path
        If Me.chkPMDGExport.Checked = True Then
            If Directory.Exists(gPMDGFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gPMDGFltPlanPath, BaseName, ".rte")
                Else
                    FName = gPMDGFltPlanPath & String.Concat("\", BaseName)
                End If
                ' The PMDG route file uses .rte and the same folder, name and extension pattern.
                fp.ExportToPMDG_Rte_File(FName & IIf(FName.EndsWith(".rte") = True, "", ".rte"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        If Me.chkFFA320Export.Checked = True Then
            If Directory.Exists(gFFA320FltPlanPath) = True Then
                ' Both FFA320 blocks ignore the typed base name, GetNewFileName and the overwrite
                ' setting. Each always writes A320_South_Pole.coRte in its own folder, so repeated
                ' exports target the same path.
                Dim FName As String = gFFA320FltPlanPath & "\A320_South_Pole"
                fp.ExportToFFA320_CoRte_File(FName & ".coRte")
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        If Me.chkFFA320NavExport.Checked = True Then
            If Directory.Exists(gFFA320NAVFltPlanPath) = True Then
                Dim FName As String = gFFA320NAVFltPlanPath & "\A320_South_Pole"
                ' The NAV variant uses the same fixed file name as the block above but has its own
                ' folder setting and writer.
                fp.ExportToFFA320NAV_CoRte_File(FName & ".coRte")
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        'NAS or FS9 Export Format
        If chkFS9Export.Checked = True Then
            If Directory.Exists(gFS9FltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gFS9FltPlanPath, BaseName, ".PLN")
                Else
                    FName = gFS9FltPlanPath & String.Concat("\", BaseName)
                End If
                ' FS9 shares the .PLN extension with FSX, P3D and MSFS but calls its own writer.
                fp.ExportToFS9File(FName & IIf(FName.EndsWith(".PLN") = True, "", ".PLN"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        If chkFlt1Export.Checked = True Then
            If Directory.Exists(gFlt1FltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(gFlt1FltPlanPath, BaseName, ".fms")
                Else
                    FName = gFlt1FltPlanPath & String.Concat("\", BaseName)
                End If
                fp.ExportToFlt1File(FName & IIf(FName.EndsWith(".fms") = True, "", ".fms"))
            Else
                MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If
        If chkiFlyRoute.Checked = True Then
            If Directory.Exists(giFlyFltPlanPath) = True Then
                Dim FName As String = ""
                If gOverwriteExistingExportFiles = False Then
                    FName = GetNewFileName(giFlyFltPlanPath, BaseName, ".route")
                Else
                    FName = giFlyFltPlanPath & String.Concat("\", BaseName)
                End If
                ' iFly uses the six-letter .route extension. The pattern is unchanged, and this is
                ' the last format written before the form closes.
                fp.ExportToiFly_ROUTE(FName & IIf(FName.EndsWith(".route") = True, "", ".route"))
            Else
                Dim result = MsgBox("Flight Plan Path Not Found. Please Check Configuration Settings.", MsgBoxStyle.MsgBoxSetForeground, "Export Path")
            End If
        End If

        ' The form is reached here after every ticked format has been tried, including ones whose
        ' folder was missing. Only the two validation exits above keep it open.
        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing here skips export entirely, so the plan's Name is left unchanged.
        Me.Close()
    End Sub
End Class
