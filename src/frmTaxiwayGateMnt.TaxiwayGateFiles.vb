' Backs up and restores an airport's taxiway paths and gates as XML files. Each restore method
' checks the import path, writes a backup of the airport's current data (taxiway paths through
' SaveTaxiwayPaths, gates through SaveTaxiwayGates), records the backup path in
' gLoadAirportBackupFilePath, and then calls the matching load method. The load methods find the
' airport in mBaseDb by upper-cased ICAO code, deserialize the file, set an undo point and add the
' new entities to the airport. Errors are written to Trace and reported by returning False.
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Friend gEntities As P2ADataModelContainer

#Region "File Save/Restore Airport Data"

    ''' <summary>
    ''' Backs up the current Taxiway Paths and restores them from the specified file
    ''' </summary>
    ''' <remarks></remarks>
    Private Function RestoreTaxiwayPaths(sIcao As String, ImportFile As String) As Boolean
        ' Stays False unless the load runs and succeeds; the early-abort branch returns directly
        ' instead.
        Dim lResult As Boolean

        ' Rejects an empty path, a path failing the extension test, or a file that does not exist,
        ' before anything is backed up.
        If String.IsNullOrEmpty(ImportFile) OrElse (Path.GetExtension(ImportFile) <> "" OrElse Not File.Exists(ImportFile)) Then
            MsgBox("" & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
            lResult = False
        Else
            Try
                ' Falls back to the executable's folder when no data directory has been set, so
                ' the backup path below always has a base.
                If String.IsNullOrEmpty(gDataDirectory) Then
                    gDataDirectory = Path.GetDirectoryName(Application.ExecutablePath) & ""
                End If

                'Save the current Taxiway Paths to a backup file first
                Dim lBackupFile As String = gDataDirectory & "" & sIcao & ""
                ' Creates the backup folder on first use, since the save would fail on a missing
                ' directory.
                If Not Directory.Exists(Path.GetDirectoryName(lBackupFile)) Then
                    Dim lDirInfo As DirectoryInfo = Directory.CreateDirectory(Path.GetDirectoryName(lBackupFile))
                End If

                ' If the user picked the backup file itself as the import, GetNewFileName is asked
                ' for another name from the same folder, name and extension, so the backup write
                ' does not overwrite the file that is about to be read.
                If ImportFile = lBackupFile Then
                    lBackupFile = GetNewFileName(Path.GetDirectoryName(lBackupFile), Path.GetFileNameWithoutExtension(lBackupFile), Path.GetExtension(lBackupFile))
                End If

                ' A failed backup lets the user choose: No aborts the restore, Yes imports without
                ' a usable backup.
                If Not SaveTaxiwayPaths(sIcao, lBackupFile) Then
                    If MsgBox("", MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
                        Return False
                    End If
                End If

                ' Set before loading, and even when the backup failed, so later code sees the path
                ' of the attempted backup.
                gLoadAirportBackupFilePath = lBackupFile
                lResult = LoadTaxiwayPaths(sIcao, ImportFile)
            Catch e As Exception
                Trace.WriteLine("" & ImportFile)
                Trace.WriteLine(e.ToString)
                lResult = False
            End Try
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Reads Taxiway Paths from the specified file and adds them to the Airport
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LoadTaxiwayPaths(sIcao As String, ImportFile As String) As Boolean
        ' Same checks as the restore method, because this method can also be called on its own.
        If String.IsNullOrEmpty(ImportFile) OrElse (Path.GetExtension(ImportFile) <> "" OrElse Not File.Exists(ImportFile)) Then
            MsgBox("" & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
            Return False
        End If

        Try
            Dim lCurrentAirport As Airport
            ' Eager-loads the airport's taxi paths and their points; FirstOrDefault gives Nothing
            ' when the upper-cased ICAO code has no match.
            lCurrentAirport = (From c As Airport In mBaseDb.Airports.Include("TaxiPaths").Include("TaxiPaths.TaxiPoints") Where c.ICAO_Code = sIcao.ToUpper Select c).FirstOrDefault

            If lCurrentAirport Is Nothing Then
                Dim lImportAirportButtonClicked As MsgBoxResult = MsgBox("Airport record could not be found in the database." & vbCrLf & vbCrLf & "Unable to IMPORT saved Airport File " & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
                Return False
            End If

            'Open Taxiway Path Save File
            '*********************************************************
            Dim pathSerializer As XmlSerializer = New XmlSerializer(GetType(List(Of SerializablePath)))

            Dim lNewSerializablePathsList As List(Of SerializablePath) = Nothing
            Dim lNewTaxiPathsList As New List(Of TaxiPath)

            Dim lTaxiPointsToBeReplaced As List(Of TaxiPoint)
            Dim lTaxipointsForInsertion As List(Of TaxiPoint)

            'Read From the File
            Using PathReader As FileStream = File.OpenRead(ImportFile)
                ' Deserialize returns Object, so this assignment depends on late binding with
                ' Option Strict Off.
                lNewSerializablePathsList = pathSerializer.Deserialize(PathReader)
                PathReader.Close()
            End Using

            'Set Airport to UndoPoint
            SetUndoPoint(sIcao)

            ' The undo point is set only after the file has parsed, so a bad file leaves both the
            ' undo state and the airport unchanged.
            For Each lNewSerializablePath As SerializablePath In lNewSerializablePathsList 'TaxiPath
                ' The new path starts with its own point objects from the file; the loop below
                ' decides which of them survive.
                Dim lNewTaxiPath As New TaxiPath(lNewSerializablePath)
                lTaxiPointsToBeReplaced = New List(Of TaxiPoint)
                lTaxipointsForInsertion = New List(Of TaxiPoint)

                'First determine if new path uses existing TaxiPoints or if there is one or more new TaxiPoint(s)
                For Each lNewTaxiPoint As TaxiPoint In lNewTaxiPath.TaxiPoints    'Add a TaxiPoint
                    ' Matches a point within 50 units of ×10000 (0.005) on both X and Y. Example:
                    ' existing X 1.2345 gives 12295..12395, and a file X of 1.2390 gives 12390,
                    ' which falls inside. The search list is taken fresh for every point, so it
                    ' also includes points added earlier in this import.
                    Dim lTaxiPointToReplaceWith As TaxiPoint = lCurrentAirport.TaxiPoints.ToList.Find(Function(ap) (ap.X * 10000 - 50 <= lNewTaxiPoint.X * 10000 AndAlso
                                                                                            lNewTaxiPoint.X * 10000 <= ap.X * 10000 + 50) AndAlso
                                                                                  (ap.Y * 10000 - 50 <= lNewTaxiPoint.Y * 10000 AndAlso
                                                                                  lNewTaxiPoint.Y * 10000 <= ap.Y * 10000 + 50))
                    ' An unmatched point becomes a new airport point and keeps its place in the
                    ' path order.
                    If lTaxiPointToReplaceWith Is Nothing Then

                        'Matching Taxipoint does not exist, so add it to the Airport
                        lCurrentAirport.TaxiPoints.Add(lNewTaxiPoint)
                        lTaxipointsForInsertion.Add(lNewTaxiPoint)
                    Else
                        'Matching Taxipoint exists, so remember to replace it with the existing one
                        lTaxiPointsToBeReplaced.Add(lNewTaxiPoint)
                        ' Matched points take the place of the file points, keeping the path's
                        ' point order.
                        lTaxipointsForInsertion.Add(lTaxiPointToReplaceWith)
                    End If
                Next

                'Now Delete/replace waypoints and fix added waypoints
                If lTaxiPointsToBeReplaced.Count > 0 Then
                    'One or more points are existing Taxipoints, so purge the list and rebuild it in order.
                    lNewTaxiPath.TaxiPoints.Clear()
                Else
                    ' With no matches the path already holds exactly its own points, so the
                    ' insertion list is emptied and the loop below adds nothing, which avoids
                    ' duplicates.
                    lTaxipointsForInsertion.Clear()
                End If

                ' Add the existing Taxipoints to the new taxipath
                For Each lTaxiPoint As TaxiPoint In lTaxipointsForInsertion
                    'Add replacement TaxiPoint
                    lNewTaxiPath.TaxiPoints.Add(lTaxiPoint)
                Next

                ' The path is only attached to the tracked airport; this method does not save the
                ' context.
                lCurrentAirport.TaxiPaths.Add(lNewTaxiPath)
            Next

            ' True means the file was read and merged, not that anything was persisted.
            Return True
        Catch e As Exception
            Trace.WriteLine("Error Loading Airport data from file " & ImportFile)
            Trace.WriteLine(e.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Responsible for Connecting to Database and Saving Taxiway Gates
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SaveTaxiwayGates(sIcao As String, ImportFile As String) As Boolean
        ' Assigning to the function name sets a default return value; every branch below returns
        ' explicitly anyway.
        SaveTaxiwayGates = True

        'Open Gate File
        '*********************************************************
        Dim gateSerializer As XmlSerializer

        Dim lGateDataFile As StreamWriter = Nothing
        Dim lGates As List(Of Gate)

        ' There is no File.Exists test here, because this method creates or overwrites the file.
        If String.IsNullOrEmpty(ImportFile) OrElse Path.GetExtension(ImportFile) <> "" Then
            Dim lSaveButtonClicked As MsgBoxResult = MsgBox("" & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
            Return False
        End If

        Try

            ' Compares sIcao exactly as passed in, while the load methods upper-case it.
            lGates = (From g As Gate In mBaseDb.Gates Where g.Airport.ICAO_Code = sIcao Select g).ToList

            ' False means overwrite: an existing file at this path is replaced, not appended to.
            lGateDataFile = New StreamWriter(ImportFile, False)

            gateSerializer = New XmlSerializer(GetType(List(Of SerializableGate)))

            Dim lSerializableGates As New List(Of SerializableGate)

            ' Each gate is wrapped in a SerializableGate, because the serializer is built for that
            ' type rather than the entity.
            For Each lGate As Gate In lGates
                Dim lSerializableGate As New SerializableGate(lGate)
                lSerializableGates.Add(lSerializableGate)
            Next
            gateSerializer.Serialize(lGateDataFile, lSerializableGates)
            ' Flush before Close makes sure the XML is fully written before the method reports
            ' success.
            lGateDataFile.Flush()
            lGateDataFile.Close()

            Return True

        Catch ex As Exception
            ' Closes the writer on failure so the file handle is released; the file may still hold
            ' partial XML.
            If lGateDataFile IsNot Nothing Then
                lGateDataFile.Close()
            End If
            Trace.WriteLine("Error Loading Airport data from file " & ImportFile)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Backs up the current Taxiway Gates and restores them from the specified file
    ''' </summary>
    ''' <remarks></remarks>
    Private Function RestoreTaxiwayGates(sIcao As String, ImportFile As String) As Boolean
        Dim lResult As Boolean

        ' Checks the import path before any backup is made, as the path restore does.
        If String.IsNullOrEmpty(ImportFile) OrElse (Path.GetExtension(ImportFile) <> "" OrElse Not File.Exists(ImportFile)) Then
            Dim lImportButtonClicked As MsgBoxResult = MsgBox("" & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
            lResult = False
        Else
            Try
                ' Uses the executable's folder when the data directory is unset.
                If String.IsNullOrEmpty(gDataDirectory) Then
                    gDataDirectory = Path.GetDirectoryName(Application.ExecutablePath) & ""
                End If

                'Save the current Taxiway Gates to a backup file first
                Dim lBackupFile As String = gDataDirectory & "" & sIcao & ""
                If Not Directory.Exists(Path.GetDirectoryName(lBackupFile)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(lBackupFile))
                End If

                ' Keeps the backup from overwriting the file chosen for import when both resolve
                ' to the same path.
                If ImportFile = lBackupFile Then
                    lBackupFile = GetNewFileName(Path.GetDirectoryName(lBackupFile), Path.GetFileNameWithoutExtension(lBackupFile), Path.GetExtension(lBackupFile))
                End If

                ' If the gate backup fails, No stops the restore; Yes continues without a backup.
                If Not SaveTaxiwayGates(sIcao, lBackupFile) Then
                    If MsgBox("", MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
                        Return False
                    End If
                End If

                ' Records the backup location before the load, whatever the outcome of the save.
                gLoadAirportBackupFilePath = lBackupFile
                lResult = LoadTaxiwayGates(sIcao, ImportFile)
            Catch e As Exception
                Trace.WriteLine("" & ImportFile)
                Trace.WriteLine(e.ToString)
                lResult = False
            End Try
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Reads Taxiway Gates from the specified file and adds them to the Airport
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LoadTaxiwayGates(sIcao As String, ImportFile As String) As Boolean
        ' Validates the file again, since this method is reachable without going through the
        ' restore method.
        If String.IsNullOrEmpty(ImportFile) OrElse (Path.GetExtension(ImportFile) <> "" OrElse Not File.Exists(ImportFile)) Then
            Dim lImportButtonClicked As MsgBoxResult = MsgBox("" & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
            Return False
        End If

        Try
            Dim lCurrentAirport As Airport
            ' Eager-loads the airport's Gates collection so the additions below are tracked
            ' against it.
            lCurrentAirport = (From c As Airport In mBaseDb.Airports.Include("Gates") Where c.ICAO_Code = sIcao.ToUpper Select c).FirstOrDefault

            If lCurrentAirport Is Nothing Then
                MsgBox("Airport record could not be found in the database." & vbCrLf & vbCrLf & "Unable to IMPORT saved Airport File " & ImportFile, MsgBoxStyle.MsgBoxSetForeground)
                Return False
            End If

            'Open Taxiway Gate Save File
            '*********************************************************
            Dim gateSerializer As XmlSerializer = New XmlSerializer(GetType(List(Of SerializableGate)))
            Dim lSerializableGatesList As List(Of SerializableGate) = Nothing
            Dim lNewGatesList As New List(Of Gate)

            'Read From the File
            Using GateReader As FileStream = File.OpenRead(ImportFile)
                ' The result is late-bound from Object into the typed list.
                lSerializableGatesList = gateSerializer.Deserialize(GateReader)
                GateReader.Close()
            End Using

            'Set Airport to UndoPoint
            SetGateUndoPoint(sIcao)

            ' The gate undo point is set only after the file has parsed; a deserialization error
            ' skips it.
            For Each lSerializableGate As SerializableGate In lSerializableGatesList 'Gate
                ' Every gate from the file is added as a new entity; the airport's existing gates
                ' are neither matched nor removed.
                Dim lNewGate As New Gate(lSerializableGate)
                lCurrentAirport.Gates.Add(lNewGate)
            Next

            ' The gates are added to the context but not saved by this method.
            Return True
        Catch e As Exception
            Trace.WriteLine("Error Loading Airport data from file " & ImportFile)
            Trace.WriteLine(e.ToString)
            Return False
        End Try

    End Function

#End Region

End Class
