' Measures elapsed milliseconds with the high-resolution performance counter. The constructor
' turns the counter frequency into ticks per millisecond and then calls Reset, which records a
' start count. Elapsed-time queries read a fresh count and compare it with that start. Every
' failed counter call throws ApplicationException.
Option Explicit On

Public Class FreqTimer

    Private m_frequency As Long
    Private m_start As Long
    Declare Function QueryPerformanceCounter Lib "coredll.dll" (ByRef perfCounter As Long) As Integer
    Declare Function QueryPerformanceFrequency Lib "coredll.dll" (ByRef frequency As Long) As Integer

    Sub New()

        If QueryPerformanceFrequency(m_frequency) = 0 Then

            Throw New ApplicationException

        End If

        ' From here on m_frequency holds ticks per millisecond; for example, 3,686,400 ticks per
        ' second becomes 3686.
        m_frequency = m_frequency / 1000

        Reset()

    End Sub

    Public Sub Reset()

        If QueryPerformanceCounter(m_start) = 0 Then

            Throw New ApplicationException

        End If

    End Sub

    Public Function GetElapseTime() As Long

        Dim nEnd As Long = 0

        If QueryPerformanceCounter(nEnd) = 0 Then

            Throw New ApplicationException

        End If

        GetElapseTime = (nEnd - m_start) / m_frequency

    End Function

    Public Function HasTimeElapsed(ByVal i_nMilliSecs As Long) As Boolean

        Dim nEnd As Long = 0

        If QueryPerformanceCounter(nEnd) = 0 Then

            Throw New ApplicationException

        End If

        ' Compares in ticks rather than dividing, so 5 ms at 3686 ticks per millisecond is reached
        ' after 18430 ticks.
        HasTimeElapsed = i_nMilliSecs * m_frequency <= nEnd - m_start

    End Function

    Public Sub SleepNoInterupts(ByVal i_nMilliSecs As Long)

        Me.Reset()

        Do Until Me.HasTimeElapsed(i_nMilliSecs)
        Loop

    End Sub

    Public Shared Sub SleepNoInteruptsStatic(ByVal i_nMilliSecs As Long)

        Dim oTimer As New FreqTimer

        oTimer.Reset()
        Application.DoEvents()
        Do Until oTimer.HasTimeElapsed(i_nMilliSecs)
        Loop

    End Sub

End Class
