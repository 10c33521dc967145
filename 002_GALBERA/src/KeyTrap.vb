' Polls a list of virtual key codes on a background thread and raises KeyDown or KeyUp only when a
' key's reported state changes between passes, so these events fire on that thread rather than the
' caller's. Keys are added before StartSearch, each pass sleeps SleepTime milliseconds, and
' StopSearch clears the running flag. FindPressedKey works separately and spins over codes 1 to
' 255 until one of them reads nonzero.
Option Explicit On

Imports System.Threading
Imports System.Runtime.InteropServices

Class KeyTrap

    ''' <summary>
    ''' Pairs a key code with the last state seen for it, which lets SearchLoop detect transitions.
    ''' </summary>
    Private Class KeyState
        
        Private mnKey As Integer
        Public pbIsKeyPressed As Boolean = False

        Public Sub New(ByVal i_nKeyValue As Integer)

            mnKey = i_nKeyValue

        End Sub

        Public ReadOnly Property Key() As Integer
            Get
    
                Return mnKey
    
            End Get
        End Property

    End Class

    <System.Runtime.InteropServices.DllImport("coredll", SetLastError:=True)> _
    Private Shared Function GetAsyncKeyState(ByVal nVirtKey As Integer) As Short
        ' Leave function empty - DLLImport attribute forwards calls to
        ' GetAsyncKeyState in COREDLL.DLL'
    End Function

    Public Event KeyUp(ByVal i_nKey As Integer)
    Public Event KeyDown(ByVal i_nKey As Integer)

    Private moKeys As New ArrayList
    Private mnSleep As Integer

    Private moThread As Thread
    Private mbIsReading As Boolean = False

    Public Property SleepTime() As Integer
        Get
            Return mnSleep
        End Get
        Set(ByVal Value As Integer)
            mnSleep = Value
        End Set
    End Property

    Default Public ReadOnly Property KeyValue(ByVal i_nIndex As Integer) As Integer
        Get

            ' Out-of-range indexes yield 0 instead of throwing, and AddKey never stores 0.
            If i_nIndex >= 0 And i_nIndex < moKeys.Count Then

                Return CType(moKeys(i_nIndex), KeyState).Key

            Else

                Return 0

            End If

        End Get
    End Property

    Public Sub AddKey(ByVal i_nKey As Integer)

        ' Codes of zero or below are dropped silently; duplicates are kept and each one raises its
        ' own events.
        If i_nKey > 0 Then

            moKeys.Add(New KeyState(i_nKey))

        End If

    End Sub

    Public Sub ClearKeys()

        moKeys.Clear()

    End Sub

    Public Sub StartSearch()

        mbIsReading = True
        moThread = New Thread(AddressOf SearchLoop)
        moThread.Start()

    End Sub

    Public Sub StopSearch()

        mbIsReading = False
        If moThread IsNot Nothing Then

            ' Waits two poll intervals so the loop can see the cleared flag; the thread is not
            ' joined.
            Thread.Sleep(mnSleep * 2)
            moThread = Nothing

        End If

    End Sub

    Private Sub SearchLoop()

        Dim nKeyState As Integer
        Dim oKey As KeyState

        Do While mbIsReading

            For Each oKey In moKeys

                nKeyState = GetAsyncKeyState(oKey.Key)

                ' Any nonzero return counts as pressed, so a key held across passes raises nothing
                ' more until it reads 0.
                If oKey.pbIsKeyPressed And nKeyState = 0 Then

                    oKey.pbIsKeyPressed = False
                    RaiseEvent KeyUp(oKey.Key)

                ElseIf oKey.pbIsKeyPressed = False And nKeyState <> 0 Then

                    oKey.pbIsKeyPressed = True
                    RaiseEvent KeyDown(oKey.Key)

                End If

            Next

            ' Also ends the loop once StopSearch has dropped the thread reference.
            If moThread Is Nothing Then

                Exit Do

            Else

                Thread.Sleep(mnSleep)

            End If

        Loop

    End Sub

    Public Function FindPressedKey() As Integer
        '# Function waits for a keystroke and returns the value

        Dim nKeyState As Integer
        Dim nKey As Integer

        ' There is no timeout, so the caller stays blocked until some key reads nonzero.
        Do While True

            For nKey = 1 To 255

                nKeyState = GetAsyncKeyState(nKey)

                If nKeyState <> 0 Then

                    Return nKey

                End If

            Next nKey

        Loop

    End Function

End Class
