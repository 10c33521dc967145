Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Module GeneralLib

    Public Enum Platform
        PocketPC2000
        PocketPC2002
        PocketPC2003
        WinCE3
        WinCE4
        WinCE5
        Unknown
    End Enum

    Private Const SW_MINIMIZE As Integer = 6
    Private Const SW_RESTORE As Integer = 9
    Private Const SW_SHOW As Integer = 5

    Private Const SPI_GETPLATFORMTYPE As Integer = 257

    Private Const ERROR_ALREADY_EXISTS As Integer = 183

    Public Declare Function hhpConnect Lib "hhpImgrSdk" (ByVal connectType As Int32, ByVal pStruct As IntPtr) As Int32
    Private Declare Function FindWindow Lib "CoreDll" (ByVal className As String, ByVal WindowsName As String) As IntPtr
    Private Declare Function ShowWindow Lib "CoreDll" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Function SetForegroundWindow Lib "CoreDll" (ByVal hwnd As IntPtr) As Boolean
    Private Declare Sub SwitchToThisWindow Lib "CoreDll" (ByVal hwnd As IntPtr, ByVal fAltTab As Boolean)
    Private Declare Function SystemParametersInfo Lib "CoreDll" (ByVal uiAction As Integer, ByVal uiParam As Integer, ByVal pvParam As String, ByVal fWinIni As Integer) As Integer

    Public Declare Function CreateMutex Lib "CoreDll" (ByRef lpMutexAttributes As Integer, ByVal bInitiaOwner As Integer, ByVal lpName As String) As Integer
    Public Declare Function GetLastError Lib "CoreDll" () As Integer

    ''' <summary>
    ''' PocketPC results and Unknown both count as not WinCE.
    ''' </summary>
    Public Function IsWinCE() As Boolean

        Select Case GetOSPlatform()

            Case Platform.WinCE3, Platform.WinCE4, Platform.WinCE5
                Return True

            Case Else
                Return False

        End Select

    End Function

    Public Function GetOSPlatform() As Platform
        'As far as I can tell, Windows 98/NT/2000 Platform ID won't retreive any additional information about
        'the machine. Just 'Windows'.  WinCE will return the version of the compact framework
        'on the device, and the version is not similar to the WinCE version.

        ' 3 (Version 1.0)
        ' 4 (Version 3.5)
        ' 5 (5.0)
        ' 6 (Version 5.1- Pocket pc 2003/Pocket pc 4.0)

        'Since we really cant detect down to the .NetCF version, best move is to detect
        'the type of machine and assume a specific .NetCF version is installed, as you cant
        'have have two machines of the same type with different .PNETCF versions installed.
        'Best way to do this is unfortunanatly add in platform names manually to the code to compare.
        'I have included PocketPC 2000/2002/2003, WinCE 3.0/4.0/5.0, and BOHICA machines.
        'BOHICA is special, so I saved it for later.

        'PocketPC = 4 (PPC2002 or PPC2003)
        'WinCE = 4 (PPC2002 or PPC2003)

        'WinCE = 3 (PPC 2000, or PPC2002)
        'WinCE = 5 (PPC2003)

        'BOHICA = 5 (PPC2003)

        Dim sName As String = "                                   "
        Dim oCurrentPlatform As Platform
        Dim sPlatform As String = ""
        Dim oOSVersion As OperatingSystem = Environment.OSVersion
        Dim nResult As Integer
        Dim nChar As Char

        '#Get Platform name#
        '   First I get the current platform string into the variable 'sPlatform'.  
        '   It is possible to skip this step, and remove the compare checks I have for 
        '   platform names further into the function, with a change to the case statements.

        nResult = SystemParametersInfo(SPI_GETPLATFORMTYPE, sName.Length, sName, 0)

        ' With no name, sPlatform stays empty and the Case Else branch picks the platform from the
        ' major version alone.
        If nResult = 0 Then

            'no platform name

        Else
            For Each nChar In sName

                If nChar = Char.MinValue Then Exit For
                If Asc(nChar) = 0 Then Exit For
                sPlatform = sPlatform & nChar

            Next

        End If

        '#Retrieve CurrentPlatform#
        Select Case sPlatform
            Case "PocketPC"

                Select Case oOSVersion.Version.Major

                    'PocketPC
                    Case 3
                        Return Platform.PocketPC2002

                    Case 4
                        Return Platform.PocketPC2003

                End Select

            Case "WinCE"

                Select Case oOSVersion.Version.Major

                    'WinCE
                    Case 3
                        Return Platform.WinCE3

                    Case 4
                        Return Platform.WinCE4

                End Select

            Case "PXA255"

                Select Case oOSVersion.Version.Major

                    'PXA255
                    Case 3
                        Return Platform.WinCE3
                    Case 4
                        Return Platform.WinCE4

                End Select

            Case "BOHICA"
                'Boy, does this ever make me feel all gooey!

                Select Case oOSVersion.Version.Major
                    Case 5
                        Return Platform.WinCE5
                End Select

            ' Any unlisted name: major 3 is taken as PocketPC2000 and major 5 as WinCE5.
            Case Else
                Select Case oOSVersion.Version.Major

                    Case 3
                        Return Platform.PocketPC2000

                    Case 5
                        Return Platform.WinCE5

                End Select

        End Select
        ' Reached whenever a listed name has a major version without a case, e.g. "BOHICA" on
        ' major 4.
        Return Platform.Unknown

    End Function

    Public Function AppVersionNumber() As String

        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

    End Function

    Public Function AppVersionNumber(ByVal i_nNumberPlaces As Integer) As String

        Dim sFullVersion As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        Dim aryVersion() As String
        Dim nIndex As Integer
        Dim sVersion As String

        Dim sSplitter(0) As Char
        sSplitter(0) = "."c
        aryVersion = sFullVersion.Split(sSplitter)

        sVersion = aryVersion(0)

        For nIndex = 1 To i_nNumberPlaces - 1

            sVersion = sVersion & "." & aryVersion(nIndex)

        Next nIndex

        Return sVersion

    End Function

    Public Function AppPath() As String
        Dim sPath As String

        sPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase)

        ' A trailing backslash is guaranteed so callers can append a file name directly.
        If Not (sPath.EndsWith("\")) Then
            sPath = sPath & "\"
        End If

        Return (sPath)
    End Function

    Public Function AppIsAlreadyRunning(ByVal i_sUniqID As String) As Boolean

        'A Mutex is a lock that can only be held by one process. A Mutex is either locked or unlocked 
        'and migrated back and forth by two system calls: WaitOne and ReleaseMutex. 

        Dim nOK As Integer = CreateMutex(Nothing, 1, i_sUniqID)

        ' Must be read immediately after CreateMutex, before any other native call can overwrite
        ' the last error.
        If GetLastError() = ERROR_ALREADY_EXISTS Then

            'App is already running

            Return True

        End If

        Return False

    End Function

    Public Function GetFormHandle(ByVal i_oForm As Form) As IntPtr

        Dim hwnd As IntPtr
        Dim oldText As String = i_oForm.Text

        ' FindWindow searches by caption, so the form briefly gets a caption unlikely to match any
        ' other window; the old caption is put back before returning.
        i_oForm.Text = "tmp![MinimizeForm]abc123"
        hwnd = FindWindow(Nothing, i_oForm.Text)

        i_oForm.Text = oldText
        ' A zero handle means no window was found; callers check for that before using it.
        Return hwnd

    End Function

    Public Sub FormMinimize(ByVal i_oForm As Form)

        Dim hwnd As IntPtr = GetFormHandle(i_oForm)

        If hwnd.ToInt32 <> 0 Then

            ShowWindow(hwnd, 0)

        End If

    End Sub

    Public Sub FormRestore(ByVal i_oForm As Form)

        Dim hwnd As IntPtr = GetFormHandle(i_oForm)

        If hwnd.ToInt32 <> 0 Then

            ShowWindow(hwnd, SW_RESTORE)

        End If

    End Sub

    Public Sub FormToTop(ByVal i_oForm As Form)

        Dim hwnd As IntPtr = GetFormHandle(i_oForm)

        If hwnd.ToInt32 <> 0 Then

            SetForegroundWindow(hwnd)

        End If

    End Sub

    ''' <summary>
    ''' Names are matched case-insensitively.
    ''' </summary>
    Public Function TranslateColor(ByVal i_sColorName As String) As Color

        Dim oColor As Color
        Dim sColorName As String = i_sColorName.ToLower

        Select Case sColorName

            Case "white"
                Return Color.White

            Case "yellow"
                Return Color.Yellow

            Case "red"
                Return Color.Red

            Case "blue"
                Return Color.Blue

            Case "black"
                Return Color.Black

            Case "green"
                Return Color.Green

            Case "orange"
                Return Color.Orange

            Case Else

                ' Six characters are read as RRGGBB hex, e.g. "ff8000" gives (255, 128, 0). Six
                ' non-hex characters make CInt throw. Any other length, including "#ff8000", gives
                ' Silver.
                If sColorName.Length = 6 Then

                    oColor = Color.FromArgb(CInt("&h" & sColorName.Substring(0, 2)), CInt("&h" & sColorName.Substring(2, 2)), CInt("&h" & sColorName.Substring(4, 2)))

                    Return oColor

                Else

                    Return Color.Silver

                End If

        End Select

    End Function

    ''' <summary>
    ''' &amp;H70 through &amp;H87 map to 1 through 24 and &amp;HF0 through &amp;HF5 to 25 through
    ''' 30; any other value gives -1.
    ''' </summary>
    Public Function ConvertSystemKeyToFKey(ByVal i_nKeyValue As Integer) As Integer

        If i_nKeyValue >= &H70 And i_nKeyValue <= &H87 Then
            Return (i_nKeyValue - &H70) + 1

        ElseIf i_nKeyValue >= &HF0 And i_nKeyValue <= &HF5 Then
            Return (i_nKeyValue - &HF0) + 25

        Else
            Return -1

        End If

    End Function  'Converts a system value to the FKeys value

    ''' <summary>
    ''' Inverse of ConvertSystemKeyToFKey for 1 through 30; any other value falls back to &amp;H70,
    ''' the same result as 1.
    ''' </summary>
    Public Function ConvertSystemKeyFromFKey(ByVal i_nKeyValue As Integer) As Integer

        If i_nKeyValue >= 1 And i_nKeyValue <= 24 Then
            Return (i_nKeyValue - 1 + &H70)

        ElseIf i_nKeyValue >= 25 And i_nKeyValue <= 30 Then
            Return (i_nKeyValue - 25 + &HF0)

        Else
            Return &H70

        End If

    End Function  'Converts a FKey value to a system value

    ''' <summary>
    ''' Reads from the current position to the end, one byte per character through Chr. The base
    ''' stream must report Position and Length. An empty remainder gives Nothing, not "".
    ''' </summary>
    Public Function ReadToEndBinaryReader(ByVal i_oFile As IO.BinaryReader) As String
        'Just like stream reader but works for binary reading

        Dim nByte As Integer
        Dim sFileBuffer As String = ""

        Do While i_oFile.BaseStream.Position <> i_oFile.BaseStream.Length

            nByte = i_oFile.ReadByte
            sFileBuffer = sFileBuffer & Chr(nByte)

        Loop

        If sFileBuffer = "" Then

            Return Nothing

        Else

            Return sFileBuffer

        End If

    End Function

    ''' <summary>
    ''' Looks for the variable name, captures the length of the field to replace, and places the value in, with an optional filler character
    ''' </summary>
    Public Function ReplaceVariable(ByVal i_sFile As String, _
                                    ByVal i_sVariable As String, _
                                    ByVal i_sValue As String, _
                                    ByVal i_cFiller As Char) As String

        Dim sFile As String = i_sFile
        Dim sValue As String
        Dim nLen As Integer
        Dim sLen As String
        Dim nFieldLoc As Integer
        Dim nEndLoc As Integer
        Dim sModHead As String
        Dim sModFoot As String

        ' InStr positions are 1-based while Substring indexes are 0-based; the offsets below
        ' convert between them.
        nFieldLoc = InStr(1, sFile, "[!" & i_sVariable, CompareMethod.Binary)

        Do While nFieldLoc > 0

            sValue = i_sValue

            nEndLoc = InStr(nFieldLoc, sFile, "]", CompareMethod.Binary)

            If nEndLoc > 0 Then

                nLen = nEndLoc - (nFieldLoc + ("[!" & i_sVariable).Length)

                If nLen > 0 Then

                    sLen = sFile.Substring(nFieldLoc + ("[!" & i_sVariable).Length - 1, nLen)
                    If IsNumeric(sLen) Then

                        nLen = CInt(sLen)

                        ' The value is only padded on the left, never cut when longer than the
                        ' field.
                        If nLen - sValue.Length > 0 Then
                            sValue = New String(i_cFiller, nLen - sValue.Length) & sValue
                        End If

                    End If

                End If

                ' The whole placeholder from "[!" through "]" is replaced, e.g. "A[!X]B":
                ' nFieldLoc 2, nEndLoc 5, head "A", foot "B".
                sModHead = sFile.Substring(0, nFieldLoc - 1)
                sModFoot = sFile.Substring(nEndLoc)

                sFile = sModHead & sValue & sModFoot

                nFieldLoc = InStr(nFieldLoc + sValue.Length, sFile, "[!" & i_sVariable, CompareMethod.Binary)

            Else

                ' A placeholder without a closing "]" ends the scan, leaving it and the rest of
                ' the text unchanged.
                Exit Do

            End If

        Loop

        Return sFile

    End Function


End Module
