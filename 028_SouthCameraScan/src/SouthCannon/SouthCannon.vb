Namespace SouthCannon
''' <summary>
''' The document camera the capture controls host: the Canon camera control of 008 with the
''' connect and disconnect pair the controls call.
''' </summary>
Public Class SouthCannon
    Inherits AxCANONOCXLib.AxCanonOcx

    ''' <summary>
    ''' Connects the camera (once) and starts its preview. False when the control or the camera
    ''' is not there.
    ''' </summary>
    Public Function ConnectSouthCamera() As Boolean
        Try
            If Not IsConnected() AndAlso Not ConnectToCamera() Then Return False
            Return VideoOn()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops the preview; bDispose also releases the camera.
    ''' </summary>
    Public Sub DisConnectSouthCamera(ByVal bDispose As Boolean)
        Try
            VideoOff()
            If bDispose Then DisconnectCamera()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
