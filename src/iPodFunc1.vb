' Reads the track and playlist database of iPod-style players that are mounted as removable drives
' D through Z, and copies their media files to a local folder. Drive scanning finds each drive
' that holds the database file. The parsers work on the database bytes held in an array:
' FindHead_Word locates four-byte record markers, and ReadiTunesDBByteFromMemo decodes
' little-endian numbers and UTF-16 text at fixed offsets from each marker. Track records fill
' iPodFileDB entries, and playlist records fill iPodPlayList entries whose item lists hold track
' IDs. CopyiPodFile then copies a track; when its trial flag is set, it checks and raises a copy
' counter kept in the HKLM registry.
Imports Scripting
Imports Microsoft.Win32

Module iPodFunc1
    ''' <summary>
    ''' One detected player: the drive letter without a colon, the volume label, and the version
    ''' value that ScaniPod reads from the database header.
    ''' </summary>
    Public Structure iPodDev
        Dim DriveLetter As String
        Dim DevName As String
        Dim iTuneVer As Single
        Dim DevType As String
    End Structure

    ''' <summary>
    ''' One track record filled by getiPodFileDetail. Text fields come from the record's child
    ''' entries, and numeric fields come from fixed offsets in the record itself.
    ''' </summary>
    Public Structure iPodFileDB
        Dim iPodStoreFileName As String
        Dim MediaFilename As String
        Dim MediaFiletype As String
        Dim Album As String
        Dim Artist As String
        Dim Genre As String
        Dim Composer As String
        Dim MediaFilesize As Long
        Dim FileVisible As Boolean
        Dim MediaFileLength As Long
        Dim MediaFileVolume As Integer
        Dim MediaFileID As Long
        Dim mhitPosition As Long
        Dim AVflag As Integer
    End Structure

    ''' <summary>
    ''' One playlist filled by GetiPodPlayList. PlayListItemIndex holds the member track IDs as
    ''' decimal numbers, each followed by a space.
    ''' </summary>
    Public Structure iPodPlayList
        Dim PlayListName As String
        Dim PlayListItemCount As Long
        Dim PlayListType As Integer
        Dim PlayListItemIndex As String
        Dim PodcastPlayListFlag As Integer
        Dim PodcastGroupName As String
    End Structure
    ''' <summary>
    ''' Appended to a single drive letter, so "E" gives E:\iPod_Control\iTunes\itunesdb.
    ''' </summary>
    Public Const iTunesDBPath As String = ":\iPod_Control\iTunes\itunesdb"

    ''' <summary>
    ''' HKLM key path and value name under which GetTrialNum and PutTrialNum keep the trial copy
    ''' count; trial copies are refused once the count reaches TrialLimitNumber.
    ''' </summary>
    Public Const TrialRegKeyStr As String = "SOFTWARE\\MICR0S0FT\\system\\windows"
    Public Const TrialSubKey As String = "x86NTdllpatch032"
    Public Const TrialLimitNumber As Integer = 20

    Public Function GetiPodNumber() As Integer
        Dim FSO As New FileSystemObject, ipodCount As Integer, i As Integer, DR As Drive

        ipodCount = 0
        ' Asc("C") + i for i = 1 to 23 gives D through Z, so drive C is never probed.
        For i = 1 To 23
            If FSO.FileExists(Chr(Asc("C") + i) + iTunesDBPath) = True Then
                DR = FSO.GetDrive(Chr(Asc("C") + i))
                If DR.DriveType = DriveTypeConst.Removable Then
                    ipodCount = ipodCount + 1
                End If
            End If
            ' Lets the form process pending messages between drive probes.
            System.Windows.Forms.Application.DoEvents()
        Next i
        GetiPodNumber = ipodCount
    End Function

    ''' <summary>
    ''' Replaces each of the nine characters that Windows forbids in file names with a space and
    ''' then trims. For example, "AC/DC: Live?" becomes "AC DC  Live".
    ''' </summary>
    Public Function DoSpecialChar(ByVal Dostring As String) As String


        Dim chsArray(8) As String, chs As String, i As Integer
        '"\", "/", ":", "*", "?", """", "<", ">", "|"
        chs = Dostring
        chsArray(0) = "\"
        chsArray(1) = "/"
        chsArray(2) = ":"
        chsArray(3) = "*"
        chsArray(4) = "?"
        chsArray(5) = """"
        chsArray(6) = "<"
        chsArray(7) = ">"
        chsArray(8) = "|"
        For i = 0 To 8
            chs = Replace(chs, chsArray(i), " ")
        Next
        DoSpecialChar = Trim(chs)
    End Function

    ''' <summary>
    ''' Fills iPodDevArray from index 0 in drive-letter order, using the same test as GetiPodNumber.
    ''' The caller must size the array to at least that count, or the write raises an index error.
    ''' </summary>
    Public Sub ScaniPod(ByRef iPodDevArray() As iPodDev)
        Dim FSO As New FileSystemObject, DR As Drive, i As Integer, tempArray() As Byte
        ReDim tempArray(3)
        Dim ub As Integer = UBound(iPodDevArray), tempUB As Integer = 0

        For i = 1 To 23
            If FSO.FileExists(Chr(Asc("C") + i) + iTunesDBPath) = True Then
                DR = FSO.GetDrive(Chr(Asc("C") + i))
                If DR.DriveType = DriveTypeConst.Removable Then
                    iPodDevArray(tempUB).DriveLetter = Chr(Asc("C") + i)
                    iPodDevArray(tempUB).DevName = DR.VolumeName
                    ' VB file positions start at 1, so position 17 is the byte at zero-based
                    ' offset 16. FileGet reads as many bytes as tempArray holds, which is four
                    ' here.
                    ReadByteFromiTuneDB(Chr(Asc("C") + i) + iTunesDBPath, 17, 4, tempArray)
                    iPodDevArray(tempUB).iTuneVer = ChangeByteToVal(tempArray)
                    tempUB += 1
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Opens the file in binary mode, seeks to offset and fills byteArray completely, so the array
    ''' length sets how many bytes are read. Errors are suppressed, and the result is True when any
    ''' step raised one.
    ''' </summary>
    Public Function ReadByteFromiTuneDB(ByVal byteFileName As String, ByVal offset As Long, ByVal bytelength As Long, ByRef byteArray() As Byte) As Boolean
        Err.Number = 0 ' NO ERROR
        On Error Resume Next
        Dim filenumber As Integer

        filenumber = FreeFile()
        FileOpen(filenumber, byteFileName, OpenMode.Binary, OpenAccess.Read)
        Seek(filenumber, offset)
        FileGet(filenumber, byteArray)
        FileClose(filenumber)

        ReadByteFromiTuneDB = (Err.Number <> 0)
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Errors such as reading past the array end are not raised to the caller.
    ''' </summary>
    Public Function ReadiTunesDBByteFromMemo(ByVal iTuneDBMemoArray() As Byte, ByVal TypeFlag As Integer, ByVal offset As Long, ByVal byteLength As Long) As String
        '-----------------------------------------------------
        '-----------TypeFlag--------------------------------------------
        '1 =  A ~ B ~ C ~ D ==> DCBA                               -->HEX 
        '2 =  A ~ B ~ C ~ D ==> BADC                               -->STRING()
        '-------------------------------------------------------------------------------
        Dim i As Integer, singleByte As Byte
        Dim StrTempString As String = "", StrTempString2 As String = ""

        On Error Resume Next
        Select Case TypeFlag
            Case 1
                For i = 0 To byteLength - 1
                    singleByte = iTuneDBMemoArray(offset + i)
                    ' Each later byte goes in front, so bytes 10 02 00 00 give "00000210". The
                    ' final conversion turns that into " 528" with Str's leading sign space, so
                    ' callers wrap the result in Val, CInt or Trim.
                    StrTempString = Right("0" & Hex(singleByte), 2) & StrTempString
                Next
            Case 2
                ' Each byte pair is one UTF-16 little-endian code unit: bytes 41 00 become "0041"
                ' and then "A". byteLength counts bytes, not characters.
                For i = 0 To byteLength - 1 Step 2
                    singleByte = iTuneDBMemoArray(offset + i)
                    StrTempString2 = Right("0" & Hex(singleByte), 2) & StrTempString2
                    singleByte = iTuneDBMemoArray(offset + i + 1)
                    StrTempString2 = Right("0" & Hex(singleByte), 2) & StrTempString2
                    StrTempString = StrTempString & ChrW(CInt("&H" & StrTempString2))
                    StrTempString2 = ""
                Next
        End Select
        If TypeFlag = 1 Then
            ReadiTunesDBByteFromMemo = Str(CDbl("&H" & StrTempString))
        Else
            ReadiTunesDBByteFromMemo = StrTempString
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Decodes the whole array as UTF-16 little-endian text, two bytes per character. The array
    ''' needs an even element count, because byteArray(i + 1) is read for every pair.
    ''' </summary>
    Public Function ChangeByteToString(ByRef byteArray() As Byte) As String
        Dim i As Integer, singleByte As Byte, ArrayString As String = "", ResultString As String = ""

        For i = 0 To UBound(byteArray) Step 2
            singleByte = byteArray(i)
            ArrayString = Right(("0" & Hex(singleByte)), 2) & ArrayString
            singleByte = byteArray(i + 1)
            ArrayString = Right(("0" & Hex(singleByte)), 2) & ArrayString
            ResultString = ResultString & ChrW(CInt("&H" & ArrayString))
            ArrayString = ""
        Next
        ChangeByteToString = ResultString
    End Function


    ''' <summary>
    ''' Reads the whole array as one little-endian number: {&amp;H34, &amp;H12} gives "1234" and
    ''' then 4660.
    ''' </summary>
    Public Function ChangeByteToInteger(ByRef byteArray() As Byte) As Integer
        Dim i As Integer, ArrayString As String = ""

        For i = UBound(byteArray) To 0 Step -1
            ArrayString = ArrayString & Right(("0" & Hex(byteArray(i))), 2)
        Next
        ChangeByteToInteger = CInt("&H" & ArrayString)
    End Function


    ''' <summary>
    ''' Same little-endian decoding as ChangeByteToInteger, converted to Long, so four bytes fit.
    ''' </summary>
    Public Function ChangeByteToLong(ByRef byteArray() As Byte) As Long
        Dim i As Integer, ArrayString As String = ""

        For i = UBound(byteArray) To 0 Step -1
            ArrayString = ArrayString & Right(("0" & Hex(byteArray(i))), 2)
        Next
        ChangeByteToLong = CLng("&H" & ArrayString)
    End Function

    ''' <summary>
    ''' Same little-endian decoding converted to Double; ScaniPod uses it for the four-byte version
    ''' value.
    ''' </summary>
    Public Function ChangeByteToVal(ByRef byteArray() As Byte) As Double
        Dim i As Integer, ArrayString As String = ""

        For i = UBound(byteArray) To 0 Step -1
            ArrayString = ArrayString & Right(("0" & Hex(byteArray(i))), 2)
        Next
        ChangeByteToVal = CDbl("&H" & ArrayString)
    End Function

    ''' <summary>
    ''' Scans linearly from Start_pos for the first place where the four bytes appear in order and
    ''' returns its index. It returns 0 when no match is found or when the array has fewer than 11
    ''' elements. Callers chain calls by passing a previous match plus an offset.
    ''' </summary>
    Public Function FindHead_Word(ByVal H_word1 As Byte, ByVal H_word2 As Byte, ByVal H_word3 As Byte, ByVal H_word4 As Byte, ByVal Start_pos As Long, ByRef AlldataArray() As Byte) As Long
        Dim upb As Long, i As Long

        upb = UBound(AlldataArray)
        If upb < 10 Then
            FindHead_Word = 0
            Exit Function
        End If

        FindHead_Word = 0
        For i = Start_pos To upb - 3
            If AlldataArray(i) = H_word1 AndAlso AlldataArray(i + 1) = H_word2 And AlldataArray(i + 2) = H_word3 And AlldataArray(i + 3) = H_word4 Then
                FindHead_Word = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Finds the track-list header, reads the track count stored 8 bytes after it, and locates that
    ''' many track markers one after another. It then hands each marker position to
    ''' getiPodFileDetail to fill iPodFileList. The array is replaced by one sized to the count.
    ''' </summary>
    Public Function GetAllMediaFileFromiPod(ByRef iPodFileList() As iPodFileDB, ByRef iPodiTuneDBMemo() As Byte) As Boolean
        Dim fail As Boolean, i As Integer
        Dim numberOfFile As Long, Filehead() As Long

        ReDim iPodFileList(0)
        Dim tempArray(0) As Byte
        Dim mhltPos As Long
        mhltPos = FindHead_Word(&H6D, &H68, &H6C, &H74, 1, iPodiTuneDBMemo)
        numberOfFile = CLng(Val(ReadiTunesDBByteFromMemo(iPodiTuneDBMemo, 1, mhltPos + 8, 4)))
        If numberOfFile <= 0 Then
            fail = False
        End If
        ' The result stays True unless an error is raised while the records are located and
        ' decoded.
        fail = True

        On Error Resume Next
        Err.Number = 0

        ' With a count of 0, both arrays become empty, so the write to Filehead(0) raises; the
        ' error is suppressed but makes the result False.
        ReDim Filehead(numberOfFile - 1)
        ReDim iPodFileList(numberOfFile - 1)

        Filehead(0) = FindHead_Word(&H6D, &H68, &H69, &H74, mhltPos, iPodiTuneDBMemo)
        For i = 1 To numberOfFile - 1
            ' Each search starts one byte past the previous marker, so records are found in file
            ' order and none is matched twice.
            Filehead(i) = FindHead_Word(&H6D, &H68, &H69, &H74, Filehead(i - 1) + 1, iPodiTuneDBMemo)
        Next
        For i = 0 To numberOfFile - 1
            Call getiPodFileDetail(iPodFileList(i), Filehead(i), iPodiTuneDBMemo)
        Next

        If Err.Number <> 0 Then
            fail = False
        End If
        GetAllMediaFileFromiPod = fail
        On Error GoTo 0
    End Function


    ''' <summary>
    ''' Reads fixed little-endian fields at offsets from the record start: size at +36, ID at +16,
    ''' volume at +64, length at +40, visibility at +20 and child count at +12. It then walks that
    ''' many child entries for the text fields.
    ''' </summary>
    Public Function getiPodFileDetail(ByRef FileArr As iPodFileDB, ByVal mhit_pos As Long, ByRef arr() As Byte) As Integer
        Dim sublengthInt As Integer, j As Integer, dataStartTagPos As Long
        FileArr.MediaFilesize = CLng(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 36, 4)))
        FileArr.MediaFileID = CLng(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 16, 4)))
        FileArr.MediaFileVolume = CInt(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 64, 4)))
        FileArr.MediaFileLength = CLng(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 40, 4)))
        ' Only a stored value of exactly 1 counts as visible; 0 or any other value gives False.
        If Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 20, 4)) = 1 Then
            FileArr.FileVisible = True
        Else
            FileArr.FileVisible = False
        End If

        ' A single byte, unlike the four-byte fields above.
        FileArr.AVflag = CInt(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 177, 1)))

        Dim subNumberInt As Integer = CInt(Val(ReadiTunesDBByteFromMemo(arr, 1, mhit_pos + 12, 4)))
        dataStartTagPos = mhit_pos
        For j = 1 To subNumberInt
            ' mhod tag has 7 main kind
            dataStartTagPos = FindHead_Word(&H6D, &H68, &H6F, &H64, dataStartTagPos + 1, arr)
            ' The child's kind sits 12 bytes into it; kinds other than 1 to 6 and 12 are passed
            ' over.
            Select Case CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 12, 4))
                Case 1
                    ' Each text child stores its byte length at +28 and its UTF-16 text from +40.
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.MediaFilename = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.MediaFilename = DoSpecialChar(FileArr.MediaFilename)
                Case 2
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.iPodStoreFileName = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    ' The stored path uses colons as separators, which become backslashes. It
                    ' skips DoSpecialChar, which would blank those backslashes.
                    FileArr.iPodStoreFileName = Replace(FileArr.iPodStoreFileName, ":", "\")
                Case 3
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.Album = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.Album = DoSpecialChar(FileArr.Album)
                Case 4
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.Artist = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.Artist = DoSpecialChar(FileArr.Artist)
                Case 5
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.Genre = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.Genre = DoSpecialChar(FileArr.Genre)
                Case 6
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.MediaFiletype = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.MediaFiletype = DoSpecialChar(FileArr.MediaFiletype)
                Case 12
                    sublengthInt = CInt(ReadiTunesDBByteFromMemo(arr, 1, dataStartTagPos + 28, 4))
                    FileArr.Composer = ReadiTunesDBByteFromMemo(arr, 2, dataStartTagPos + 40, sublengthInt)
                    FileArr.Composer = DoSpecialChar(FileArr.Composer)
            End Select
        Next
    End Function

    Public Function GetFileDetailFromiPodArray(ByRef inputArray() As iPodFileDB, ByRef OutputArray() As iPodFileDB, ByVal SeekType As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Reads the playlist-list header, then for each playlist its name, type, podcast flag and
    ''' member track IDs into OutputArray, and returns the playlist count. It returns 0 when the
    ''' header is missing or the count is 1 or less; in that case, OutputArray is left as passed in.
    ''' </summary>
    Public Function GetiPodPlayList(ByRef inputArray() As Byte, ByRef OutputArray() As iPodPlayList) As Integer
        Dim mhlp_pos As Long, i As Integer, j As Long, nameLength As Long
        Dim mhyp_pos As Long, mhod_pos As Long, mhip_pos As Long

        mhlp_pos = FindHead_Word(&H6D, &H68, &H6C, &H70, 1, inputArray)
        If mhlp_pos = 0 Then
            GetiPodPlayList = 0
            Return 0
        End If

        Dim PlayListNumber As Long = CLng(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhlp_pos + 8, 4)))
        If PlayListNumber > 1 Then
            ReDim OutputArray(PlayListNumber - 1)
        Else
            GetiPodPlayList = 0
            Return 0
        End If
        Dim tempMemLocation As Integer = CInt(mhlp_pos)
        For i = 1 To PlayListNumber
            mhyp_pos = FindHead_Word(&H6D, &H68, &H79, &H70, tempMemLocation, inputArray)
            ' The name is taken from the first child entry after the playlist header, with its
            ' length at +28 and text at +40.
            mhod_pos = FindHead_Word(&H6D, &H68, &H6F, &H64, mhyp_pos, inputArray)
            nameLength = CLng(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhod_pos + 28, 4)))
            OutputArray(i - 1).PlayListName = ReadiTunesDBByteFromMemo(inputArray, 2, mhod_pos + 40, nameLength)
            OutputArray(i - 1).PlayListType = CInt(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhyp_pos + 20, 1)))
            OutputArray(i - 1).PodcastPlayListFlag = CInt(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhyp_pos + 42, 1)))

            If OutputArray(i - 1).PodcastPlayListFlag = 1 Then
                ' The stored count is halved for podcast playlists because their items are read in
                ' pairs. CLng rounds half to even, so 5 gives 2.
                OutputArray(i - 1).PlayListItemCount = CLng(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhyp_pos + 16, 4)) / 2)
            Else
                OutputArray(i - 1).PlayListItemCount = CLng(Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhyp_pos + 16, 4)))
            End If


            mhip_pos = mhyp_pos
            For j = 0 To OutputArray(i - 1).PlayListItemCount - 1
                ' Searching from 4 bytes past the last item skips the marker just used, so each
                ' pass finds the next item.
                mhip_pos = FindHead_Word(&H6D, &H68, &H69, &H70, mhip_pos + 4, inputArray)
                ' Podcast items come in pairs; each item of the pair adds its ID only when its
                ' two-byte field at +16 is 0.
                If OutputArray(i - 1).PodcastPlayListFlag = 1 Then
                    If (Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhip_pos + 16, 2))) = 0 Then
                        ' Trim$ drops Str's leading space, and each ID is followed by a space, so
                        ' IDs 12 and 40 give "12 40 ".
                        OutputArray(i - 1).PlayListItemIndex = OutputArray(i - 1).PlayListItemIndex + Trim$(CStr(CLng(ReadiTunesDBByteFromMemo(inputArray, 1, mhip_pos + 24, 4)))) + " "
                    End If

                    mhip_pos = FindHead_Word(&H6D, &H68, &H69, &H70, mhip_pos + 4, inputArray)
                    If (Val(ReadiTunesDBByteFromMemo(inputArray, 1, mhip_pos + 16, 2))) = 0 Then
                        OutputArray(i - 1).PlayListItemIndex = OutputArray(i - 1).PlayListItemIndex + Trim$(CStr(CLng(ReadiTunesDBByteFromMemo(inputArray, 1, mhip_pos + 24, 4)))) + " "
                    End If
                Else
                    OutputArray(i - 1).PlayListItemIndex = OutputArray(i - 1).PlayListItemIndex + Trim$(CStr(CLng(ReadiTunesDBByteFromMemo(inputArray, 1, mhip_pos + 24, 4)))) + " "
                End If
            Next
            ' The next playlist search starts past this header so that the same playlist is not
            ' found again.
            tempMemLocation = CInt(mhyp_pos + 4)
        Next
        GetiPodPlayList = PlayListNumber
    End Function

    ''' <summary>
    ''' Copies iPodDiskV + iPodDiskFileName to DePath + DeDiskFileName, with the source's extension
    ''' added. CopyRule settles what happens when that target exists: 1 skips, 0 overwrites, and 2
    ''' picks a new name with a random numeric suffix.
    ''' </summary>
    Public Function CopyiPodFile(ByVal iPodDiskV As String, ByVal iPodDiskFileName As String, ByVal DePath As String, _
                                    ByVal DeDiskFileName As String, ByVal CopyRule As Integer, ByVal TryVersion As Boolean) As String

        Dim FSO As New FileSystemObject, OneFileType As String
        Dim NewFileName As String, i As Integer

        ' Seeds Rnd so that the suffixes differ between runs.
        Randomize()
        ' Returns the destination path chosen, or "" when the copy is skipped, refused by the
        ' trial limit or fails.
        CopyiPodFile = ""
        On Error Resume Next
        Err.Number = 0

        ' The extension comes from the source, so a source "\Music\F00\ABCD.mp3" gives "mp3". If
        ' the source has no extension, the target name ends with a bare dot.
        OneFileType = FSO.GetExtensionName(iPodDiskFileName)
        If FSO.FileExists(DePath + DeDiskFileName + "." + OneFileType) = True Then
            Select Case CopyRule
                Case 1
                    CopyiPodFile = ""
                Case 0
                    If Not TryVersion Then
                        FSO.CopyFile(iPodDiskV + iPodDiskFileName, DePath + DeDiskFileName + "." + OneFileType, True)
                        CopyiPodFile = DePath + DeDiskFileName + "." + OneFileType
                    Else
                        ' Trial copies are allowed only while the stored count is below 20.
                        If GetTrialNum(TrialRegKeyStr, TrialSubKey) < TrialLimitNumber Then
                            FSO.CopyFile(iPodDiskV + iPodDiskFileName, DePath + DeDiskFileName + "." + OneFileType, True)
                            CopyiPodFile = DePath + DeDiskFileName + "." + OneFileType
                        Else
                            CopyiPodFile = ""
                        End If
                    End If
                    If Err.Number <> 0 Then
                        CopyiPodFile = ""
                    End If
                Case 2
                    ' Int(10000 * Rnd() + 1) lies in 1 to 10000; Rnd() = 0.4 gives the suffix
                    ' "_4001".
                    NewFileName = DePath + DeDiskFileName + "_" + Trim(Str(CInt(Int((10000 * Rnd()) + 1)))) + "." + OneFileType

                    ' Draws again until the name is free.
                    While FSO.FileExists(NewFileName)
                        NewFileName = DePath + DeDiskFileName + "_" + Trim(Str(CInt(Int((10000 * Rnd()) + 1)))) + "." + OneFileType
                    End While
                    If Not TryVersion Then
                        FSO.CopyFile(iPodDiskV + iPodDiskFileName, NewFileName, True)
                        CopyiPodFile = NewFileName
                    Else
                        If GetTrialNum(TrialRegKeyStr, TrialSubKey) < TrialLimitNumber Then
                            FSO.CopyFile(iPodDiskV + iPodDiskFileName, NewFileName, True)
                            CopyiPodFile = NewFileName
                        Else
                            CopyiPodFile = ""
                        End If
                    End If
                    If Err.Number <> 0 Then
                        CopyiPodFile = ""
                    End If
                    ' The trial counter rises after each trial attempt in this branch, including
                    ' refused or failed ones.
                    If TryVersion Then
                        i = GetTrialNum(TrialRegKeyStr, TrialSubKey) + 1
                        PutTrialNum(TrialRegKeyStr, TrialSubKey, i)
                    End If
            End Select
        Else
            If Not TryVersion Then
                FSO.CopyFile(iPodDiskV + iPodDiskFileName, DePath + DeDiskFileName + "." + OneFileType, True)
                CopyiPodFile = DePath + DeDiskFileName + "." + OneFileType
            Else
                If GetTrialNum(TrialRegKeyStr, TrialSubKey) < TrialLimitNumber Then
                    FSO.CopyFile(iPodDiskV + iPodDiskFileName, DePath + DeDiskFileName + "." + OneFileType, True)
                    CopyiPodFile = DePath + DeDiskFileName + "." + OneFileType
                Else
                    CopyiPodFile = ""
                End If
            End If
            If Err.Number <> 0 Then
                CopyiPodFile = ""
            End If

            ' Same counting as in the rename branch: each trial attempt raises the stored count by
            ' one.
            If TryVersion Then
                i = GetTrialNum(TrialRegKeyStr, TrialSubKey) + 1
                PutTrialNum(TrialRegKeyStr, TrialSubKey, i)
            End If
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Copies only the first 524288 bytes (512 KiB) of SFileName into DFileName, or the whole file
    ''' if it is smaller. A 200000-byte source is copied in full. It returns True when no step
    ''' raised an error.
    ''' </summary>
    Public Function AnioTryCopy(ByVal SFileName As String, ByVal DFileName As String) As Boolean
        Dim tempFSO As New FileSystemObject, StartSize As Long, FileLen As Long, i As Integer, j As Integer
        Dim arr() As Byte

        On Error Resume Next
        Err.Number = 0
        StartSize = 524288
        FileLen = CLng(tempFSO.GetFile(SFileName).Size)

        If FileLen < StartSize Then
            StartSize = FileLen
        End If

        i = FreeFile()
        FileOpen(i, SFileName, OpenMode.Binary, OpenAccess.Read)
        j = FreeFile()

        FileOpen(j, DFileName, OpenMode.Binary, OpenAccess.Write)
        ' ReDim takes the upper bound, so StartSize - 1 gives an array of exactly StartSize bytes,
        ' and FileGet and FilePut move that many.
        ReDim arr(StartSize - 1)
        FileGet(i, arr)
        FilePut(j, arr)
        FileClose(i)
        FileClose(j)
        If Err.Number = 0 Then
            AnioTryCopy = True
        Else
            AnioTryCopy = False
        End If
    End Function

    ''' <summary>
    ''' Adds MediaFilesize over every entry; the array must have at least one element for UBound to
    ''' succeed.
    ''' </summary>
    Public Function GetTotalSize(ByRef arr() As iPodFileDB) As Long
        Dim tempNumber As Long, i As Long
        For i = 0 To UBound(arr)
            tempNumber = tempNumber + arr(i).MediaFilesize
        Next
        GetTotalSize = tempNumber
    End Function

    ''' <summary>
    ''' Opens the HKLM key read-only. A missing key or value gives 0, so counting starts from zero.
    ''' </summary>
    Public Function GetTrialNum(ByVal strKey As String, ByVal RegSubitem As String) As Integer
        Dim myKey As RegistryKey
        myKey = Registry.LocalMachine.OpenSubKey(strKey, False)
        If myKey Is Nothing Then
            GetTrialNum = 0
        Else
            GetTrialNum = CInt(myKey.GetValue(RegSubitem, CInt(0)))
        End If
        If Not myKey Is Nothing Then
            myKey.Close()
        End If
    End Function

    ''' <summary>
    ''' Opens the key for writing or creates it, and stores trialNum as the named value. It returns
    ''' False when the key cannot be opened or created, or when any step raises, for example without
    ''' rights to write HKLM.
    ''' </summary>
    Public Function PutTrialNum(ByVal strkey As String, ByVal RegSubitem As String, ByVal trialNum As Integer) As Boolean
        Dim myRegKey As RegistryKey

        On Error Resume Next
        Err.Number = 0
        myRegKey = Registry.LocalMachine.OpenSubKey(strkey, True)
        If myRegKey Is Nothing Then
            myRegKey = Registry.LocalMachine.CreateSubKey(strkey)
        End If
        If myRegKey Is Nothing Then
            PutTrialNum = False
        Else
            myRegKey.SetValue(RegSubitem, trialNum)
            myRegKey.Close()
            PutTrialNum = True
        End If
        If Err.Number <> 0 Then
            PutTrialNum = False
        End If
        On Error GoTo 0
    End Function

End Module
