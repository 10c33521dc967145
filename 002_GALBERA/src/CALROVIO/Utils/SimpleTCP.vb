Option Explicit On

Imports System.Net.Sockets
Imports System.IO

Namespace Global.CALROVIO.Utils

    ''' <summary>
    ''' A TCP client that sends text lines to one server.
    ''' </summary>
    Public Class SimpleTCP

        Public Enum eSimpleTCPState
            SimpleTCPState_Disconnected
            SimpleTCPState_Connected
        End Enum

        Private moClient As TcpClient
        Private moWriter As StreamWriter
        Private meState As eSimpleTCPState = eSimpleTCPState.SimpleTCPState_Disconnected

        Public ReadOnly Property State() As eSimpleTCPState
            Get
                Return meState
            End Get
        End Property

        ''' <summary>
        ''' False when the connection fails; o_sMessage then says why.
        ''' </summary>
        Public Function Connect(ByVal i_sIP As String, ByVal i_nPort As Integer, ByRef o_sMessage As String) As Boolean
            Try
                moClient = New TcpClient()
                moClient.Connect(i_sIP, i_nPort)
                moWriter = New StreamWriter(moClient.GetStream())
                moWriter.AutoFlush = True
                meState = eSimpleTCPState.SimpleTCPState_Connected
                o_sMessage = ""
                Return True
            Catch ex As Exception
                Disconnect()
                o_sMessage = "Could not connect to " & i_sIP & ":" & i_nPort & ":" & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A failed write disconnects and is thrown on, so the next Send follows a new Connect.
        ''' </summary>
        Public Sub Send(ByVal i_sText As String)
            Try
                moWriter.Write(i_sText & vbCrLf)
            Catch
                Disconnect()
                Throw
            End Try
        End Sub

        Public Sub Disconnect()
            meState = eSimpleTCPState.SimpleTCPState_Disconnected
            If moWriter IsNot Nothing Then moWriter.Dispose()
            moWriter = Nothing
            If moClient IsNot Nothing Then moClient.Close()
            moClient = Nothing
        End Sub

    End Class

End Namespace
