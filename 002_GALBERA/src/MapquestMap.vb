Option Explicit On

Imports System.Net
Imports System.Threading

Public Class MapquestMap

    Public Event MapUpdatePing()
    Public Event MapRetrieveStart()
    Public Event MapLoaded(ByVal sMapLoc As String)
    Public Event MapLoadError(ByVal sError As String)
    Public Event MapRetrieveStop()

    Private mbolIsLoading As Boolean = False
    Private pstrOpeningAddress As String = ""
    Private moThread As Thread
    Private mowr As WebRequest
    Private mbolAbort As Boolean = False
    Private moThreadPing As Thread

    Public Sub Abort()

        mbolAbort = True
        If mowr IsNot Nothing Then
            Try
                mowr.Abort()
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Coordinates are rounded to four decimal places before being put into the request.
    ''' </summary>
    Public Function RequestNewMapASync(ByVal i_dblLong As Double, ByVal i_dblLat As Double, ByVal i_nZoom As Integer) As Boolean

        Return RequestNewMapASync(CStr(Math.Round(i_dblLong, 4)), CStr(Math.Round(i_dblLat, 4)), CStr(i_nZoom))

    End Function

    Public Function RequestNewMapASync(ByVal i_sLong As String, ByVal i_sLat As String, ByVal i_sZoom As String) As Boolean

        ' Only one request runs at a time; False means one is already loading and nothing was
        ' started.
        If mbolIsLoading Then

            Return False

        Else

            mbolIsLoading = True

            mbolAbort = False

            pstrOpeningAddress = "http://www.mapquest.com/maps/map.adp?searchtype=address&formtype=address&latlongtype=decimal&latitude=" & _
                                        i_sLat & "&longitude=" & i_sLong & "&zoom=" & i_sZoom

            '#--Start map ping thread
            moThreadPing = New Thread(AddressOf ExecuteMapPing)
            moThreadPing.Start()

            '#--Start Map retrieval thread
            moThread = New Thread(AddressOf ExecuteGetMap)
            moThread.Start()

            Return True

        End If

    End Function

    Private Sub ExecuteMapPing()

        '#--Flag started
        RaiseEvent MapRetrieveStart()

        '#--keep update pings up during the map download
        Do While mbolIsLoading And Not mbolAbort

            Threading.Thread.Sleep(1000)
            RaiseEvent MapUpdatePing()

        Loop

        '#--Flag stopped
        RaiseEvent MapRetrieveStop()

        moThreadPing = Nothing

    End Sub

    Private Sub ExecuteGetMap()

        'Save yourself from yourself and name the map something different, so you won't accidentally delete the wrong file.

        Dim sMapLoc As String = "\map.gif"
        Dim nPos As Integer
        Dim nEndPos As Integer
        Dim swrStreamReader As IO.StreamReader
        Dim sSearchData As String
        Dim sMapAddress As String
        Dim sbrStreamMapReader As IO.BinaryReader
        Dim sbwStreamMapWriter As IO.BinaryWriter
        Dim nIterator As Integer

        Try

            '#--Find a name for the file.
            sMapLoc = "\map_" & Format(Now, "yyyyMMddhhmmss") & ".gif"

            nIterator = 0
            ' A numeric suffix is added until the name is unused, so a map is never written over
            ' an existing file.
            Do While IO.File.Exists(sMapLoc)

                nIterator += 1
                sMapLoc = "\map_" & Format(Now, "yyyyMMddhhmmss") & "_" & nIterator & ".gif"

            Loop

            '#--Open and follow re-direct
            mowr = WebRequest.Create(pstrOpeningAddress)
            Dim owrReply As WebResponse = mowr.GetResponse()

            If mbolAbort Then owrReply.Close() : GoTo ExitSub

            '#--Loads the data in to the stream reader for retrieval in a string
            swrStreamReader = New IO.StreamReader(owrReply.GetResponseStream())

            '#--Puts the mapquest site information string into memory
            sSearchData = swrStreamReader.ReadToEnd()
            swrStreamReader.Close()
            owrReply.Close()

            '#--Finds the url we want out of the string
            nPos = InStr(sSearchData, "http://map.web.mapquest.com", CompareMethod.Binary)

            If nPos <= 0 Then

                ' The error events carry the intended file path.
                RaiseEvent MapLoadError("Could not find map:" & sMapLoc)
                GoTo ExitSub

            End If

            nEndPos = InStr(nPos, sSearchData, """", CompareMethod.Binary)
            sMapAddress = sSearchData.Substring(nPos - 1, nEndPos - nPos)

            '#--Retrieve binary data of the map
            '#--create new WebRequest of this map.gif
            mowr = WebRequest.Create(sMapAddress)
            Dim owrReplyMapBinary As WebResponse = mowr.GetResponse()

            If mbolAbort Then owrReplyMapBinary.Close() : GoTo ExitSub

            '#--Loads the data in to the binary reader
            sbrStreamMapReader = New IO.BinaryReader(owrReplyMapBinary.GetResponseStream())

            '#--Streams the map.gif file from the webpage and stores it locally
            ' get the file size to read in the stream
            sbwStreamMapWriter = New IO.BinaryWriter(IO.File.Create(sMapLoc))
            ' Reads exactly ContentLength bytes; a response without a length reports -1, which
            ' makes ReadBytes throw and lands in the Catch.
            sbwStreamMapWriter.Write(sbrStreamMapReader.ReadBytes(CInt(owrReplyMapBinary.ContentLength)))
            sbwStreamMapWriter.Flush()
            sbwStreamMapWriter.Close()
            sbrStreamMapReader.Close()
            owrReplyMapBinary.Close()

            RaiseEvent MapLoaded(sMapLoc)

        Catch ex As Exception

            ' Closing the readers closes their responses, and closing the writer releases the map
            ' file.
            If swrStreamReader IsNot Nothing Then swrStreamReader.Close()
            If sbrStreamMapReader IsNot Nothing Then sbrStreamMapReader.Close()
            If sbwStreamMapWriter IsNot Nothing Then sbwStreamMapWriter.Close()
            RaiseEvent MapLoadError(sMapLoc)

        End Try

' Reached on success, error and abort alike, clearing the loading flag so a new request can start.
ExitSub:

        mowr = Nothing
        moThread = Nothing
        mbolIsLoading = False

    End Sub

End Class
