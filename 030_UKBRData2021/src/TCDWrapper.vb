' Wraps a TCD construction database, opened read-only, so constructions can be looked up by folder
' and copied onto TBD constructions. The public constructor validates the path and opens the file,
' releasing the COM object if opening fails. Dispose closes and releases the document, so each
' instance should be disposed when finished. GetConstructionsFromTCDFolder needs the open
' document; the shared copy method works on any pair of construction objects and needs no
' instance.
Imports TCD
Imports System.Collections.Concurrent

Public Class TCDWrapper : Implements IDisposable

    ''' <summary>
    ''' Set by either constructor and reset to Nothing by Dispose; GetConstructionsFromTCDFolder
    ''' reads it, so it must still be open at that point.
    ''' </summary>
    Private _tcd As TCD.Document = Nothing

    ''' <summary>
    ''' Copies header fields, then each material layer, from a TCD construction onto an existing TBD
    ''' construction, adding one material through tbdCon.AddMaterial per source layer. Both
    ''' arguments must be non-null.
    ''' </summary>
    Public Shared Sub CopyConstructionDataFromTCDToTBD(ByVal tcdCon As TCD.Construction, ByRef tbdCon As TBD.Construction)

        If tcdCon Is Nothing Then
            Throw New ArgumentNullException("tcdCon")
        End If
        If tbdCon Is Nothing Then
            Throw New ArgumentNullException("tbdCon")
        End If
        tbdCon.name = tcdCon.name
        tbdCon.description = tcdCon.description
        tbdCon.type = tcdCon.type
        tbdCon.additionalHeatTransfer = tcdCon.additionalHeatTransfer
        tbdCon.FFactor = tcdCon.FFactor

        'loop through materials and add to new construction
        Dim matIndex As Integer = 1
        Dim tcdMat As TCD.material = Nothing
        ' Indexing starts at 1, and the loop relies on the indexed accessor returning Nothing past
        ' the last layer; a construction with no layers copies none.
        Do While Not tcdCon.materials(matIndex) Is Nothing
            Dim tmpMat = tbdCon.AddMaterial
            tcdMat = tcdCon.materials(matIndex)
            tmpMat.name = tcdMat.name
            tmpMat.description = tcdMat.description
            tmpMat.type = tcdMat.type
            tmpMat.width = tcdMat.width
            tmpMat.conductivity = tcdMat.conductivity
            tmpMat.convectionCoefficient = tcdMat.convectionCoefficient
            tmpMat.density = tcdMat.density
            tmpMat.externalEmissivity = tcdMat.externalEmissivity
            tmpMat.externalLightReflectance = tcdMat.externalLightReflectance
            tmpMat.externalSolarReflectance = tcdMat.externalSolarReflectance
            tmpMat.internalEmissivity = tcdMat.internalEmissivity
            tmpMat.internalLightReflectance = tcdMat.internalLightReflectance
            tmpMat.internalSolarReflectance = tcdMat.internalSolarReflectance
            ' In VB, CInt(True) is -1, so Math.Abs maps True to 1 and False to 0.
            tmpMat.isBlind = Math.Abs(CInt(tcdMat.isBlind))
            tmpMat.lightTransmittance = tcdMat.lightTransmittance
            tmpMat.solarTransmittance = tcdMat.solarTransmittance
            tmpMat.specificHeat = tcdMat.specificHeat
            tmpMat.vapourDiffusionFactor = tcdMat.vapourDiffusionFactor

            'assign thickness
            tbdCon.materialWidth(matIndex) = tcdCon.materialWidth(matIndex)
            matIndex += 1
        Loop

    End Sub

    ''' <summary>
    ''' Searches only the root's direct child folders named folderName; several same-named folders
    ''' are all scanned, and a later match with the same construction name overwrites an earlier
    ''' one. Names not in constructionNames are ignored.
    ''' </summary>
    Public Function GetConstructionsFromTCDFolder(ByVal folderName As String, ByVal constructionNames As IEnumerable(Of String)) As Concurrent.ConcurrentDictionary(Of String, TCD.Construction)

        If constructionNames Is Nothing Then
            Throw New ArgumentNullException("constructionNames")
        End If
        If folderName Is Nothing Then
            Throw New ArgumentNullException("folderName")
        End If

        Dim cons As New Concurrent.ConcurrentDictionary(Of String, TCD.Construction)

        Dim rootFolder As TCD.ConstructionFolder = _tcd.constructionRoot
        Dim folderIndex, consIndex As Integer
        Dim foundFolder As TCD.ConstructionFolder
        Dim foundCon As TCD.Construction
        folderIndex = 1
        Do While Not rootFolder.childFolders(folderIndex) Is Nothing
            foundFolder = rootFolder.childFolders(folderIndex)
            If foundFolder.name = folderName Then
                consIndex = 1
                Do While Not foundFolder.constructions(consIndex) Is Nothing
                    foundCon = foundFolder.constructions(consIndex)
                    If constructionNames.Contains(foundCon.name) Then
                        cons(foundCon.name) = foundCon
                    End If
                    consIndex += 1
                Loop
            End If
            folderIndex += 1
        Loop

        'add in any missing constructions (if specific ones required)
        If cons.Count <> 0 AndAlso cons.Count <> constructionNames.Count Then
            For Each construction In constructionNames
                If Not cons.ContainsKey(construction) Then
                    cons(construction) = Nothing
                End If
            Next
        End If

        ' Returns Nothing rather than an empty dictionary when nothing matched, so callers must
        ' test for Nothing before using the result.
        If cons.Count = 0 Then
            Return Nothing 'no point in returning an empty dictionary!
        Else
            Return cons
        End If

    End Function

    ''' <summary>
    ''' Checks run in order: a non-null path, then that the file exists, then that the path ends in
    ''' .tcd. After that the file is opened read-only, and a False result from openReadOnly is
    ''' turned into an exception.
    ''' </summary>
    Public Sub New(ByVal tcdFilepath As String)

        If tcdFilepath Is Nothing Then
            Throw New ArgumentNullException("tcdFilepath")
        End If
        If Not IO.File.Exists(tcdFilepath) Then
            Throw New IO.FileNotFoundException("")
        End If
        If tcdFilepath.Length < 4 OrElse tcdFilepath.Substring(tcdFilepath.Length - 4) <> ".tcd" Then
            Throw New IO.FileFormatException("")
        End If

        Try
            _tcd = New TCD.Document()
            If Not _tcd.openReadOnly(tcdFilepath) Then
                Throw New System.Exception("The TCD file could not be opened, is it already open?")
            End If
        Catch ex As Exception
            ' On any failure the partly created COM document is released and the field reset
            ' before rethrowing, so a failed constructor leaves no document held.
            If Not _tcd Is Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(_tcd)
                _tcd = Nothing
            End If
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Accepts an already-opened document without checks; the instance then owns it, and Dispose
    ''' will close it.
    ''' </summary>
    Protected Sub New(ByVal tcd As TCD.Document)
        _tcd = tcd
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After the first call the field is Nothing, so later calls do nothing.
        If Not _tcd Is Nothing Then
            _tcd.close()
            EDSL.Controls.FileAccess.ClearCOMObject(_tcd)
            _tcd = Nothing
        End If
    End Sub

End Class
